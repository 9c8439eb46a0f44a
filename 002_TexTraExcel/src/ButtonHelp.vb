' A button that shows a help icon instead of text and, when clicked, passes a help key or its
' owning form to open_ヘルプ. URLKey may hold several comma-separated keys. In that case, a context
' menu at the cursor lists one item for each key whose get_help_item_name result is not blank.
' Each item stores its key in Tag so that open_help can pass it on.
Imports System.ComponentModel

Public Class ButtonHelp
    Inherits Button

    <Description("URLを取得ためのキーを指定します。指定が無い場合はフォームのClass名を使用します。")>
    Public Property URLKey As String

    Private Sub ButtonHelp_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        Text = ""
        Image = My.Resources.ヘルプ

        Name = "ButtonHelp"
        ' The image is reloaded from the resource before scaling, so each layout pass scales the
        ' original. This fits the icon to the button minus 8 pixels, e.g. a 32x32 button gets a
        ' 24x24 icon.
        Image = New Bitmap(Image, Width - 8, Height - 8)
    End Sub

    Private Sub ButtonHelp_Click(sender As Object, e As EventArgs) Handles Me.Click
        If Not String.IsNullOrWhiteSpace(_URLKey) Then
            ' A value without commas yields a single key, which goes straight to open_ヘルプ without
            ' a menu.
            Dim keys = Split(_URLKey, ",").ToList
            If keys.Count > 1 Then
                ' 複数ある場合は選択して表示
                Dim m = New ContextMenuStrip
                For Each key In keys
                    Dim item_name = get_help_item_name(key)
                    If Not String.IsNullOrWhiteSpace(item_name) Then
                        With m.Items.Add(item_name)
                            .Tag = key
                            AddHandler .Click, AddressOf open_help
                        End With
                    End If
                Next
                ' If no key produced a name, a Nothing string is passed instead of showing an
                ' empty menu.
                If m.Items.Count = 0 Then
                    open_ヘルプ(CStr(Nothing))
                Else
                    m.Show(Cursor.Position)
                End If
            Else
                open_ヘルプ(keys(0))
            End If
        Else
            ' Without URLKey, this walks up Parent until a Form is found and passes that form.
            Dim c As Control = Me
            While Not TypeOf c Is Form
                c = c.Parent
            End While
            open_ヘルプ(c)
        End If
    End Sub

    Private Sub open_help(sender As Object, e As EventArgs)
        open_ヘルプ(sender.tag)
    End Sub

    ''' <summary>
    ''' The designer persists Text only when it is not empty.
    ''' </summary>
    Private Function ShouldSerializeText() As Boolean
        Return Not Me.Text.Equals("")
    End Function
End Class
