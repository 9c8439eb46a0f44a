''' <summary>
''' A form imitating MsgBox with a "don't show again" check box. The constructor stores the title,
''' button style and icon. The Shown handler maps the style to a bit mask (1 Yes, 2 No, 4 OK, 8
''' Cancel); for example, OkCancel gives 12, so only OK and Cancel are visible, and any unlisted
''' style gives 11. It then sizes the message box, check box, button panel and form from the text's
''' measured character positions. A button click stores its MsgBoxResult and the check box state,
''' then closes; closing any other way leaves result as Cancel.
''' </summary>
Public Class FormDialogDontShowMessageAgain

    Public Sub New(title As String, message As String, Optional button_style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional icon As MessageBoxIcon = MessageBoxIcon.None)
        Me.InitializeComponent()
        Me.RichTextBoxMessage.Text = message
        Me._title = title
        Me._button_style = button_style
        Me._msgbox_icon = icon
    End Sub

    Public Property title As String
    Public Property result As MsgBoxResult = MsgBoxResult.Cancel
    Public Property button_style As MsgBoxStyle = MsgBoxStyle.OkOnly
    Public Property dont_show_this_message_again As Boolean
    Public Property msgbox_icon As MessageBoxIcon = MessageBoxIcon.None

    ''' <summary>
    ''' MsgBox風のフォーム表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormDialogDontShowMessageAgain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' ボタン
        Dim buttons As Integer
        Select Case Me.button_style
            Case MsgBoxStyle.YesNo
                buttons = 3     ' Yes + No
            Case MsgBoxStyle.OkCancel
                buttons = 12    ' OK + Cancel
            Case MsgBoxStyle.OkOnly
                buttons = 4     ' OK
            Case Else
                buttons = 11    ' Yes + No + Cancel
        End Select
        Me.Text = Me._title
        Me.ButtonYes.Visible = (buttons And 1) = 1
        Me.ButtonNo.Visible = (buttons And 2) = 2
        Me.ButtonOK.Visible = (buttons And 4) = 4
        Me.ButtonCancel.Visible = (buttons And 8) = 8

        ' ボタンの位置をセンタリングするとともに、
        ' 無駄にスペースが空かないようにボタンの幅を調整する
        With Me.FlowLayoutPanelButton
            .Width = Me.LabelSpacer.Left - Me.ButtonYes.Margin.Right     ' フォームサイズを変えることでフォームの中央に配置ると、適当にサイズ変更していた時に変な感じになるので
            .Left = (Me.Width - .Width) / 2
        End With

        ' アイコン
        With Me.PictureBoxIcon
            Select Case Me._msgbox_icon
                Case MessageBoxIcon.Information
                    .Image = SystemIcons.Information.ToBitmap
                Case MessageBoxIcon.Exclamation
                    .Image = SystemIcons.Exclamation.ToBitmap
                Case MessageBoxIcon.Error
                    .Image = SystemIcons.Error.ToBitmap
                Case MessageBoxIcon.None
                    With Me.RichTextBoxMessage
                        .Width += Me.RichTextBoxMessage.Left - Me.PictureBoxIcon.Left
                    End With
                    .Visible = False
            End Select
        End With

        Me.CheckBoxDontShowAgain.Left = Me.RichTextBoxMessage.Left

        ' メッセージ
        inhibit_rtf_paste(Me.RichTextBoxMessage)    ' ペースト禁止

        With Me.RichTextBoxMessage
            .Height = .GetPositionFromCharIndex(.TextLength - 1).Y + .Font.Size + 20
            Me.CheckBoxDontShowAgain.Top = .Bottom + 3

            ' ボタン
            Me.FlowLayoutPanelButton.Top = Me.CheckBoxDontShowAgain.Bottom - 2

            ' フォーム
            Me.Height = Me.FlowLayoutPanelButton.Bottom + 45

            ' メッセージの最大の文字位置を取得（RichTextBoxの幅を調整するため）
            Dim max As Integer = 0
            For li As Integer = 0 To .TextLength - 1
                Dim c = .GetPositionFromCharIndex(li).X
                If max < c Then
                    max = c
                End If
            Next

            .Width = max + .Font.Size + 5

            ' フォーム
            Me.Width = .Right + 28    ' ボーダー&スクロールバー&アイコン余白;

            .Left = (Me.Width + Me.PictureBoxIcon.Right - .Width) / 2    '真ん中に配置

        End With

    End Sub

    Private Sub ButtonYes_Click(sender As Object, e As EventArgs) Handles ButtonYes.Click, ButtonOK.Click, ButtonNo.Click, ButtonCancel.Click
        If sender Is Me.ButtonOK Then
            Me._result = MsgBoxResult.Ok
        End If
        If sender Is Me.ButtonYes Then
            Me._result = MsgBoxResult.Yes
        End If
        If sender Is Me.ButtonNo Then
            Me._result = MsgBoxResult.No
        End If
        If sender Is Me.ButtonCancel Then
            Me._result = MsgBoxResult.Cancel
        End If

        Me._dont_show_this_message_again = Me.CheckBoxDontShowAgain.Checked

        Me.Close()
    End Sub
End Class
