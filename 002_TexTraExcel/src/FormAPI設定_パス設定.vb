''' <summary>
''' A two-mode password dialog: when built for trying, it checks the typed text with try_hash
''' against the stored API screen password and offers a reset; otherwise it saves the get_hash
''' result of the text, or an empty value if blank. The caller reads succeeded after the dialog
''' closes, and need_password reports whether any password is stored.
''' </summary>
Public Class FormAPI設定_パス設定
    Private _for_try As Boolean
    Public Property succeeded As Boolean = False
    Private Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Callers must pick a mode here because the parameterless constructor is private; chaining to
    ''' it runs InitializeComponent first.
    ''' </summary>
    Sub New(for_try As Boolean)
        Me.new()
        _for_try = for_try
    End Sub
    '---------------------------------------------------
    Private Sub FormAPI設定_パス設定_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If _for_try Then
            Me.Text = My.Resources.mes_2001 & " " & My.Resources.mes_2002
        Else
            Me.Text = My.Resources.mes_2001 & " " & My.Resources.mes_2003
        End If
        ButtonReset.Visible = _for_try
        Button設定.Text = If(_for_try, My.Resources.mes_2004, My.Resources.mes_2007)
    End Sub
    '----------------------------------------------------
    Private Sub Button設定_Click(sender As Object, e As EventArgs) Handles Button設定.Click
        If _for_try Then
            ' _succeeded is the backing field of the auto-property, so this sets succeeded
            ' directly.
            _succeeded = try_hash(Me.TextBoxPassword.Text, My.Settings.API画面パスワード)
            If Not _succeeded Then
                System.Threading.Thread.Sleep(3)
                MsgBox(My.Resources.mes_2005)
            End If
        Else
            Dim txt As String = Me.TextBoxPassword.Text
            ' Blank or whitespace input stores an empty string, which makes need_password return
            ' False.
            My.Settings.API画面パスワード = If(String.IsNullOrWhiteSpace(txt), "", get_hash(txt, 10))
            My.Settings.Save()
        End If
        ' In set mode succeeded stays False even after saving.
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
    Private Sub ButtonReset_Click(sender As Object, e As EventArgs) Handles ButtonReset.Click
        ' Settings change only when OK is chosen; Cancel leaves them and keeps the dialog open.
        If MsgBoxResult.Ok = MsgBox(My.Resources.mes_2006, MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.OkCancel) Then
            With My.Settings
                .API画面パスワード = .Properties("API画面パスワード").DefaultValue
                .API_USER = .Properties("API_USER").DefaultValue
                .API_KEY = .Properties("API_KEY").DefaultValue
                .API_SECRET = .Properties("API_SECRET").DefaultValue
                .API_server_URL = .Properties("API_server_URL").DefaultValue
                .API_protocol = .Properties("API_protocol").DefaultValue
                .proxy = .Properties("proxy").DefaultValue
                .proxy_id = .Properties("proxy_id").DefaultValue
                .proxy_port = .Properties("proxy_port").DefaultValue
                .proxy_password = .Properties("proxy_password").DefaultValue

                .Save()
            End With
            ' Reset counts as success, with the password replaced by its default.
            _succeeded = True
            Me.Close()
        End If
    End Sub
    '---------------------------------------------------
    Shared Function need_password() As Boolean
        Return Not String.IsNullOrWhiteSpace(My.Settings.API画面パスワード)
    End Function

End Class
