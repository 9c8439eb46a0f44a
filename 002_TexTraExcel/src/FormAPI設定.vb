''' <summary>
''' Lets the user view, edit, verify, import and export the API login, server and proxy settings,
''' which are kept encrypted in My.Settings. When the form is shown it decrypts the stored values
''' into its controls and takes a snapshot of the proxy fields. FormClosing compares the controls
''' against the settings and that snapshot, then offers to save. Saving writes the trimmed,
''' encrypted control values, checks the connection with is_online and reverts the in-memory
''' settings if the check fails. Import and export use the same key names, and the stored proxy
''' password never reaches the screen because a fixed mask stands in for it.
''' </summary>
Public Class FormAPI設定
    ' 現在設定されているAPI設定
    Private _last_設定 As String

    ' ダミー・パスワード
    Private Const DUMMY_PASSWORD As String = "******"

    ' プロキシの初期設定
    Private _proxy_init As List(Of String) = New List(Of String)

    ' 設定が変わったかのチェックを省略
    Private _dont_check_changed As Boolean = False

#Region "設定ファイル用の定数"
    ' 設定ファイル用の項目名称
    Private Const P_NAME As String = "NAME"
    Private Const P_KEY As String = "APIKEY"
    Private Const P_SECRET As String = "APISECRET"
    Private Const P_PROT As String = "Protocol"
    Private Const P_ServerURL As String = "ServerURL"
    Private Const P_PURL As String = "ProxyURL"
    Private Const P_PPort As String = "ProxyPort"
    Private Const P_PID As String = "ProxyID"
    Private Const P_PPass As String = "ProxyPass"
    Private Const P_Param1 As String = "Param1"
    ''' <summary>
    ''' Each name is tried in this order on every line of an imported file; because the pattern
    ''' requires a tab or " = " right after the name, one name cannot match a line meant for
    ''' another.
    ''' </summary>
    Private Shared P_KEYS As List(Of String) = New String() {P_NAME, P_KEY, P_SECRET, P_PROT, P_ServerURL _
                                                                , P_PURL, P_PPort, P_PID, P_PPass, P_Param1 _
                                                                }.ToList()
#End Region

    ' アプリケーション実行bin配下にあるAPI設定
    Private Shared PATH_API_SETTING_IN_APP_FOLDER = PATH_EXE + "\" + FILE_API_INIT_FILE

    ''' <summary>
    ''' 表示された時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormAPI設定_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call add_common_key_press_event(Me)

        ' 設定情報を読み込む
        Call set_from_my_settings()
    End Sub

    ''' <summary>
    ''' 設定情報を読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub set_from_my_settings()
        With My.Settings
            ' ログイン
            TextBoxUserName.Text = dec(.API_USER)
            TextBoxKey.Text = dec(.API_KEY)
            TextBoxSecret.Text = dec(.API_SECRET)
            ' サーバー
            TextBoxServerURL.Text = dec(.API_server_URL)
            ComboBoxProtocol.Text = dec(.API_protocol)
            ' Proxy
            TextBoxProxyURL.Text = dec(.proxy)
            TextBoxProxyPort.Text = dec(.proxy_port)
            TextBoxProxyID.Text = dec(.proxy_id)
            ' The real proxy password is never loaded into the box; any stored value shows as the
            ' mask, and save and export treat the mask as "unchanged".
            TextBoxProxyPassword.Text = If(Not String.IsNullOrWhiteSpace(dec(.proxy_password)), DUMMY_PASSWORD, "")

            ' プロキシの状態を保存
            Call keep_proxy_parameters()
        End With
    End Sub

    ''' <summary>
    ''' Proxyのパラメータを保持。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub keep_proxy_parameters()
        ' changed_settings reads this list by index 0 to 3, so the four Adds must stay in this
        ' order, and Shown must fill it before FormClosing runs.
        With _proxy_init
            .Clear()
            .Add(TextBoxProxyURL.Text)
            .Add(TextBoxProxyPort.Text)
            .Add(TextBoxProxyID.Text)
            .Add(TextBoxProxyPassword.Text)
        End With
    End Sub

    ''' <summary>
    ''' 表示を閉じる時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormAPI設定_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not _dont_check_changed Then
            If changed_settings() Then
                ' Yes saves and closes only if saving succeeds, Cancel keeps the form open, and No
                ' closes without saving.
                Select Case MsgBox(My.Resources.mes_0301, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Information)
                    Case MsgBoxResult.Cancel
                        e.Cancel = True
                    Case MsgBoxResult.Yes
                        If Not check_and_save_api_settings() Then e.Cancel = True
                    Case Else
                        ' 無視してよし
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' APIの設定を保存する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        Cursor.Current = Cursors.WaitCursor

        ' Close raises FormClosing, whose change check now compares against the settings just
        ' written.
        If check_and_save_api_settings() Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' APIの設定変更
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function check_and_save_api_settings() As Boolean
        ' msg stays Nothing when every check passes; any text put in it below means failure and
        ' stops the save.
        Dim msg As String = Nothing

        ' ログイン情報
        If String.IsNullOrWhiteSpace(TextBoxUserName.Text) Then
            ' 初期化状態
            Call set_settings()

        Else
            If String.IsNullOrWhiteSpace(TextBoxKey.Text) Then
                ' The key and secret are required only when a user name is given; a blank user
                ' name takes the reset path above.
                msg = get_message(1, 303)
            ElseIf String.IsNullOrWhiteSpace(TextBoxSecret.Text) Then
                msg = get_message(1, 304)
            ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(trim(TextBoxProxyPort.Text), "^\d*$") Then
                ' The port pattern accepts digits only or an empty string, so "8080" and "" pass
                ' but "80a" gets this message.
                msg = get_message(2, 306, 3)
            Else
                With My.Settings
                    ' Saving first makes the current values the ones Reload returns to;
                    ' set_settings then changes only the in-memory settings, so is_online tests
                    ' the new values.
                    .Save()
                    Call set_settings()

                    ' オンラインチェック
                    Dim res As ServerAccessor.APIResponseBean = Nothing
                    If Not is_online(res) Then
                        ' Reverts the untested values so that a failed online check leaves the
                        ' previously saved settings in effect.
                        .Reload()
                        msg = My.Resources.mes_0307
                        If Not IsNothing(res) Then
                            ' res can still be Nothing when no response was obtained, so the
                            ' server's error text is added only when one exists.
                            msg &= vbNewLine & vbNewLine & My.Resources.mes_0308 & vbNewLine & res.error_message
                        End If
                    End If
                End With
            End If

            ' メッセージがある場合は、ここで表示
            If Not String.IsNullOrWhiteSpace(msg) Then
                MsgBox(msg, vbExclamation)
                Return False
            End If
        End If

        ' The blank user name path also reaches here and stores the cleared values without an
        ' online check.
        MsgBox(My.Resources.mes_0309, vbInformation)
        ' 保存
        My.Settings.Save()

        ' プロキシの状態を保持
        Call keep_proxy_parameters()

        ' Re-taking the proxy snapshot makes the saved proxy fields the new baseline for
        ' changed_settings.
        Return True
    End Function

    ''' <summary>
    ''' 設定情報変更
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function changed_settings() As Boolean
        ' dec trims the stored value but the control text is not trimmed, so a value typed with
        ' surrounding spaces counts as a change.
        If dec(My.Settings.API_USER) <> TextBoxUserName.Text Then Return True

        If dec(My.Settings.API_KEY) <> TextBoxKey.Text Then Return True
        If dec(My.Settings.API_SECRET) <> TextBoxSecret.Text Then Return True
        If dec(My.Settings.API_server_URL) <> TextBoxServerURL.Text Then Return True
        If dec(My.Settings.API_protocol) <> ComboBoxProtocol.Text Then Return True

        ' プロキシ変更
        If Not _proxy_init(0) = TextBoxProxyURL.Text _
            OrElse Not _proxy_init(1) = TextBoxProxyPort.Text _
            OrElse Not _proxy_init(2) = TextBoxProxyID.Text _
            OrElse Not _proxy_init(3) = TextBoxProxyPassword.Text _
            Then Return True

        ' The proxy fields are compared with the _proxy_init snapshot rather than the settings,
        ' because the password box holds the mask and not the stored password.
        Return False
    End Function

    ''' <summary>
    ''' 設定値
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub set_settings()
        With My.Settings
            ' ログインユーザー情報
            .API_USER = enc(trim(TextBoxUserName.Text))
            .API_KEY = enc(trim(TextBoxKey.Text))
            .API_SECRET = enc(trim(TextBoxSecret.Text))

            ' サーバー情報
            .API_server_URL = enc(trim(TextBoxServerURL.Text))
            .API_protocol = enc(trim(ComboBoxProtocol.Text))

            ' Proxy
            .proxy = If(Not String.IsNullOrWhiteSpace(TextBoxProxyURL.Text), enc(trim(TextBoxProxyURL.Text)), "")
            .proxy_port = enc(trim(TextBoxProxyPort.Text))
            .proxy_id = enc(trim(TextBoxProxyID.Text))
        End With

        ' パスワードの保存
        Call save_proxy_password()
    End Sub

    ''' <summary>
    ''' パスワード保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub save_proxy_password()
        Dim pass As String = trim(TextBoxProxyPassword.Text)
        ' The mask means the user left the password untouched, so the stored encrypted value is
        ' kept; an emptied box stores an encrypted empty string.
        If Not pass = DUMMY_PASSWORD Then
            My.Settings.proxy_password = enc(pass)
        End If
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 設定ファイル読込
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button読込設定_Click(sender As Object, e As EventArgs) Handles Button読込設定.Click
        Dim dlg As OpenFileDialog = New OpenFileDialog()

        '[ファイルの種類]に表示される選択肢を指定する
        dlg.Title = My.Resources.mes_0312
        dlg.Filter = My.Resources.mes_0313
        dlg.FilterIndex = 0

        If dlg.ShowDialog() = DialogResult.OK Then
            ' 読み込み
            read_property_file(dlg.FileName)
            MsgBox(My.Resources.mes_0314, vbInformation)

            ' Skips the change prompt on close, because the imported settings now differ from the
            ' controls, which still hold the old values.
            _dont_check_changed = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' 設定ファイルを読込
    ''' </summary>
    ''' <param name="path_property"></param>
    ''' <remarks></remarks>
    Private Shared Sub read_property_file(path_property As String)
        Dim dic As Dictionary(Of String, String) = New Dictionary(Of String, String)()

        ' 外部設定ファイルを読込
        Using sr As System.IO.StreamReader = New System.IO.StreamReader(path_property)
            Do While Not sr.EndOfStream
                Dim line As String = sr.ReadLine()

                For Each key As String In P_KEYS
                    ' A line must begin with the key followed by a tab, or by " = ", and the rest
                    ' of the line becomes the value. For example, "ProxyPort = 8080" gives 8080, a
                    ' later line with the same key overwrites it, and lines that match no key are
                    ' ignored.
                    Dim m As System.Text.RegularExpressions.Match = New System.Text.RegularExpressions.Regex("^" & key & "\t(.*)").Match(line)
                    If m.Success Then
                        dic(key) = m.Groups(1).Value
                        ' Stops trying the remaining keys once one has matched, so each line sets
                        ' at most one entry.
                        GoTo NEXT_LINE
                    End If

                    m = New System.Text.RegularExpressions.Regex("^" & key & " = (.*)").Match(line)
                    If m.Success Then
                        dic(key) = m.Groups(1).Value
                        GoTo NEXT_LINE
                    End If
                Next
NEXT_LINE:
            Loop
        End Using

        ' 設定ファイルによっては暗号化されてる場合がある
        Dim decrypt_if As Func(Of String, Boolean, String) = _
            Function(str As String, do_dec As Boolean) As String
                If do_dec Then
                    Return decrypt(str)
                Else
                    Return str
                End If
            End Function

        ' Export always writes Param1 and encrypts every value, so a file that contains Param1 is
        ' treated as encrypted throughout, and a file without it is read as plain text.
        Dim need_dec As Boolean = dic.ContainsKey(P_Param1)

        With My.Settings
            ' Only keys present in the file are changed; the others keep their current settings.
            ' The settings hold encrypted values (set_settings), so each plain value is encrypted
            ' again; the screen password stays the hash the file holds.
            If dic.ContainsKey(P_NAME) Then
                .API_USER = encrypt(decrypt_if(dic(P_NAME), need_dec))
            End If
            If dic.ContainsKey(P_KEY) Then
                .API_KEY = encrypt(decrypt_if(dic(P_KEY), need_dec))
            End If
            If dic.ContainsKey(P_SECRET) Then
                .API_SECRET = encrypt(decrypt_if(dic(P_SECRET), need_dec))
            End If
            If dic.ContainsKey(P_ServerURL) Then
                .API_server_URL = encrypt(decrypt_if(dic(P_ServerURL), need_dec))
            End If
            If dic.ContainsKey(P_PROT) Then
                .API_protocol = encrypt(decrypt_if(dic(P_PROT), need_dec))
            End If
            If dic.ContainsKey(P_PURL) Then
                .proxy = encrypt(decrypt_if(dic(P_PURL), need_dec))
            End If
            If dic.ContainsKey(P_PPort) Then
                .proxy_port = encrypt(decrypt_if(dic(P_PPort), need_dec))
            End If
            If dic.ContainsKey(P_PID) Then
                .proxy_id = encrypt(decrypt_if(dic(P_PID), need_dec))
            End If
            If dic.ContainsKey(P_PPass) Then
                .proxy_password = encrypt(decrypt_if(dic(P_PPass), need_dec))
            End If

            If dic.ContainsKey(P_Param1) Then
                .API画面パスワード = decrypt_if(dic(P_Param1), need_dec)
            End If

            ' Persists the imported values at once; the open form's controls are not refreshed
            ' from them.
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' ファイル保存
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button出力設定_Click(sender As Object, e As EventArgs) Handles Button出力設定.Click
        Dim fd As SaveFileDialog = New SaveFileDialog()

        '[ファイルの種類]に表示される選択肢を指定する
        fd.Title = My.Resources.mes_0315
        fd.Filter = My.Resources.mes_0313
        fd.FilterIndex = 0
        'はじめのファイル名を指定する
        'はじめに「ファイル名」で表示される文字列を指定する
        fd.FileName = "APISettings.ini"

        'ダイアログを表示する
        If fd.ShowDialog() = DialogResult.OK Then
            Dim rows As List(Of String()) = New List(Of String())()
            ' enc trims before encrypting, so the exported values match what set_settings would
            ' store.
            rows.Add({P_NAME, enc(TextBoxUserName.Text)})
            rows.Add({P_KEY, enc(TextBoxKey.Text)})
            rows.Add({P_SECRET, enc(TextBoxSecret.Text)})
            rows.Add({P_PROT, enc(ComboBoxProtocol.Text)})
            rows.Add({P_ServerURL, enc(TextBoxServerURL.Text)})
            rows.Add({P_PURL, enc(TextBoxProxyURL.Text)})
            rows.Add({P_PPort, enc(TextBoxProxyPort.Text)})
            rows.Add({P_PID, enc(TextBoxProxyID.Text)})
            Dim pass As String = TextBoxProxyPassword.Text
            ' The mask means the password was not retyped, so the stored value, which is already
            ' encrypted, is copied unchanged instead of encrypting the mask text.
            If pass = DUMMY_PASSWORD Then
                pass = My.Settings.proxy_password
            Else
                pass = enc(pass)
            End If
            rows.Add({P_PPass, pass})
            ' Writing Param1 on every export marks the file as encrypted for read_property_file.
            rows.Add({P_Param1, enc(My.Settings.API画面パスワード)})

            ' 書込
            Using sw As System.IO.StreamWriter = New System.IO.StreamWriter(fd.FileName)
                ' Each row pairs a key name with its value for create_TSV; import accepts the
                ' tab-separated key/value form.
                sw.Write(create_TSV(rows, False))
            End Using

            MsgBox(My.Resources.mes_0036, vbInformation)
        End If
    End Sub

    ''' <summary>
    ''' サーバURL初期化
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button初期化_サーバURL_Click(sender As Object, e As EventArgs) Handles Button初期化_サーバURL.Click
        ' Fills in a fixed default host and selects the first protocol entry; nothing is saved
        ' until the user saves.
        TextBoxServerURL.Text = "mt-auto-minhon-mlt.ucri.jgn-x.jp"
        ComboBoxProtocol.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' プロキシは手動です
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub buttonプロキシ手動設定_Click(sender As Object, e As EventArgs) Handles buttonプロキシ手動設定.Click
        ' A Tag of "1" means the proxy section is expanded, and any other value, including an
        ' unset Tag, means collapsed, so the first click expands it. The height is the caption
        ' height plus PanelLogin.Top plus 25 plus the bottom of the password box or of the button.
        ' For example, 23 + 10 + 25 + 300 gives 358.
        Dim use_manual_proxy_setting As Boolean = buttonプロキシ手動設定.Tag <> "1"

        ' サイズ調整
        Me.Height = CInt(SystemInformation.CaptionHeight _
                         + PanelLogin.Top _
                         + 25 _
                         + If(use_manual_proxy_setting, TextBoxProxyPassword.Bottom, buttonプロキシ手動設定.Bottom))

        ' 設定
        buttonプロキシ手動設定.Tag = If(use_manual_proxy_setting, "1", "0")
    End Sub

    ''' <summary>
    ''' パスワード設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonPossword_Click(sender As Object, e As EventArgs) Handles ButtonPossword.Click
        Dim frm As FormAPI設定_パス設定 = New FormAPI設定_パス設定(False)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' 暗号化して返す
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function enc(str As String) As String
        ' Trimming before encryption keeps stored values free of surrounding spaces.
        Return encrypt(trim(str))
    End Function

    ''' <summary>
    ''' 復号化
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function dec(str As String) As String
        ' Unset or blank settings return an empty string without calling decrypt, so they load as
        ' empty boxes.
        If String.IsNullOrWhiteSpace(str) Then Return ""
        Return trim(decrypt(str))
    End Function

    ''' <summary>
    ''' API接続情報設定、APIログイン設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Shared Function load_api_setting_from_app_folder() As Boolean
        ' OrElse stops at the first true condition, so the question is asked only when no user is
        ' stored yet and the settings file exists beside the executable.
        If Not String.IsNullOrWhiteSpace(My.Settings.API_USER) _
            OrElse Not System.IO.File.Exists(PATH_API_SETTING_IN_APP_FOLDER) _
            OrElse Not MsgBoxResult.Yes = MsgBox(My.Resources.mes_0316, MsgBoxStyle.Information + MsgBoxStyle.YesNo) _
            Then
            Return False
        End If

        ' This is shared, so it runs without an open form and writes the file's values straight
        ' into the saved settings.
        Call read_property_file(PATH_API_SETTING_IN_APP_FOLDER)
        MsgBox(My.Resources.mes_0314, vbInformation)
        Return True
    End Function
End Class
