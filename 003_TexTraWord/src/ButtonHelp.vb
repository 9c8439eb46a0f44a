' A button meant for a TableLayoutPanel that, on every layout pass, forces itself to 28 by 28
' pixels with a shrunken help icon and no text, then opens help when clicked. URLKey decides what
' the click passes to open_ヘルプ. A comma list with several keys becomes a context menu whose items
' carry their key in Tag and route through open_help. A single key is passed directly. A blank key
' passes the containing Form instead.
Imports System.ComponentModel

Public Class ButtonHelp
    Inherits Button
    <Description("URLを取得するためのキーを指定します。指定が無い場合はフォームのClass名を使用します。")> _
    Public Property URLKey As String
    Private Sub ButtonHelp_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        'TableLayoutPanelに追加することを想定（カレントのサイズに合わせる）

        '初期動作・TableLayoutPanelへ追加時の動作
        Me.Size = New Size(28, 28)
        Me.Text = ""
        Me.Image = My.Resources.ヘルプ
        Me.Name = "ButtonHelp"

        ' The icon just loaded from resources is redrawn at Width-8 by Height-8, so at 28 by 28 it
        ' becomes 20 by 20, leaving a 4 pixel margin on each side.
        Me.Image = New Bitmap(MyBase.Image, Me.Width - 8, Me.Height - 8)

    End Sub
    Private Sub ButtonHelp_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim keys As List(Of String)
        Dim item_name As String
        If Not String.IsNullOrWhiteSpace(_URLKey) Then
            ' For example, "a,b" gives two keys and opens the menu, while "a" gives one key and
            ' goes straight to open_ヘルプ.
            keys = Split(_URLKey, ",").ToList        'open_ヘルプメソッド呼び出しのための引数取得
            If keys.Count > 1 Then
                'URLが複数ヘルプファイルのオープンをサブメニューに表示
                Dim mnu As New ContextMenuStrip
                For Each arg As String In keys
                    item_name = get_help_item_name(arg)
                    If Not String.IsNullOrWhiteSpace(item_name) Then
                        With mnu.Items.Add(item_name)
                            .Tag = arg
                            AddHandler .Click, AddressOf open_help
                        End With
                    End If
                Next
                ' The menu is empty only when get_help_item_name returned blank text for every
                ' key.
                If mnu.Items.Count = 0 Then
                    'メニュー項目が作成できない場合直接open_ヘルプ呼出し
                    open_ヘルプ()
                    Exit Sub
                End If

                mnu.Show(Cursor.Position)

                Exit Sub
            Else
                'open_ヘルプメソッドのキー指定
                open_ヘルプ(keys(0))

                Exit Sub
            End If
        Else
            'フォームsender名を取得（キーが未指定の時のデフォルト引数として利用）
            Dim form As Control = Me
            ' The button must sit inside a Form; if no ancestor is a Form, Parent eventually
            ' becomes Nothing and reading its Parent throws.
            Do While Not TypeOf form Is Form
                form = form.Parent
            Loop

            open_ヘルプ(form)
        End If
    End Sub
    Private Sub open_help(sender As Object, e As System.EventArgs)
        ' Sender is the menu item that was clicked, and its Tag holds the key stored when the menu
        ' was built.
        open_ヘルプ(sender.tag)
    End Sub
    ''' <summary>
    ''' The designer saves Text only when it is not empty, and Layout clears it anyway.
    ''' </summary>
    Private Function ShouldSerializeText() As Boolean
        Return Not Me.Text.Equals("")
    End Function
End Class
