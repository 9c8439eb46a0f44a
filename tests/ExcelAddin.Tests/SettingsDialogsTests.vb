Imports Xunit
Imports TexTraExcel
Imports TexTraExcel.ModuleConstants

''' <summary>The settings dialogs shared by the three add-ins, run in the Excel add-in.</summary>
Public Class SettingsDialogsTests

    ''' <summary>
    ''' Show followed by DoEvents lets the form's load and any pending messages run, so the controls
    ''' hold their loaded values before the test reads or clicks them.
    ''' </summary>
    Private Shared Function shown(Of T As Form)(ByVal f As T) As T
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    <Fact>
    Public Sub API設定は入力を確かめ接続できた設定だけを保存する()
        ServerStandIn.use()
        Dialogs.watch()
        Dim f = shown(New FormAPI設定)
        Assert.Equal("user01", f.TextBoxUserName.Text)
        ' Four saves in a row: an empty key, a port containing a letter, a wrong secret, then
        ' valid values. Each adds one message, and the messages are checked in that order below.
        f.TextBoxKey.Text = ""
        f.ButtonSave.PerformClick()
        f.TextBoxKey.Text = "key-0001"
        f.TextBoxProxyPort.Text = "80a"
        f.ButtonSave.PerformClick()
        f.TextBoxProxyPort.Text = ""
        f.TextBoxSecret.Text = "wrong"
        f.ButtonSave.PerformClick()
        ' After the connection fails with the wrong secret, the stored secret still decrypts to
        ' the earlier value, so nothing is saved unless the connection succeeds.
        Assert.Equal("secret-0001", ModuleText.decrypt(TexTraExcel.My.Settings.API_SECRET))
        f.TextBoxSecret.Text = "secret-0001"
        f.ButtonSave.PerformClick()
        Assert.Equal({ModuleUtils.get_message(1, 303), ModuleUtils.get_message(2, 306, 3)}, Dialogs.Seen.Take(2).ToArray)
        Assert.StartsWith(TexTraExcel.My.Resources.Resources.mes_0307, Dialogs.Seen(2))
        Assert.Equal(TexTraExcel.My.Resources.Resources.mes_0309, Dialogs.Seen(3))
        ' The stored secret is not the typed text, because it is saved encrypted;
        ' ModuleText.decrypt turns it back.
        Assert.NotEqual("secret-0001", TexTraExcel.My.Settings.API_SECRET)
        f.Close()
    End Sub

    <Fact>
    Public Sub 書き出したAPI設定ファイルは暗号化され読み込むと元に戻る()
        ServerStandIn.use()
        Dialogs.watch()
        Dim f = shown(New FormAPI設定)
        f.Button出力設定.PerformClick()
        f.Close()
        ' Dialogs.saved gives the path the export was written to. The file has Param keys, and the
        ' secret does not appear in it as plain text.
        Dim exported = IO.File.ReadAllText(Dialogs.saved("APISettings.ini"))
        Assert.Contains("Param1", exported)
        Assert.DoesNotContain("secret-0001", exported)
        Dim ini = PATH_EXE & "api.ini"
        ' api.ini in the program folder is loaded twice: first the exported file, then a plain
        ' file that separates its values with " = " and with a tab. API_USER is cleared before
        ' each load, and the confirmation is answered Yes.
        For Each content In {exported, "NAME = user02" & vbLf & "APIKEY" & vbTab & "key-0002" & vbLf}
            IO.File.WriteAllText(ini, content)
            TexTraExcel.My.Settings.API_USER = ""
            Dialogs.watch(DialogResult.Yes)
            Assert.True(FormAPI設定.load_api_setting_from_app_folder())
        Next
        ' The plain file has no secret line, so the secret from the exported file is still stored.
        Dim stored = {TexTraExcel.My.Settings.API_USER, TexTraExcel.My.Settings.API_KEY, TexTraExcel.My.Settings.API_SECRET}
        ' The plain file's values are stored encrypted, as the dialog stores them.
        Assert.Equal({"user02", "key-0002", "secret-0001"}, stored.Select(Function(v) ModuleText.decrypt(v)).ToArray)
        Assert.DoesNotContain("user02", stored)
        IO.File.Delete(ini)
    End Sub

    <Fact>
    Public Sub 画面パスワードは正しいときだけ通し初期化で消える()
        Dialogs.watch()
        ' Built with False, the form sets a password, and the password is stored in a changed
        ' form, not as typed. Built with True, it checks a typed password.
        Dim setter = shown(New FormAPI設定_パス設定(False))
        setter.TextBoxPassword.Text = "pass-1"
        setter.Button設定.PerformClick()
        Assert.True(FormAPI設定_パス設定.need_password())
        Assert.NotEqual("pass-1", TexTraExcel.My.Settings.API画面パスワード)
        ' The wrong password fails and shows mes_2005. The right one succeeds with no message, so
        ' Seen ends with exactly that one entry.
        For Each typed In {"pass-2", "pass-1"}
            Dim check = shown(New FormAPI設定_パス設定(True))
            check.TextBoxPassword.Text = typed
            check.Button設定.PerformClick()
            Assert.Equal(typed = "pass-1", check.succeeded)
        Next
        Assert.Equal({TexTraExcel.My.Resources.Resources.mes_2005}, Dialogs.Seen.ToArray)
        Dialogs.watch(DialogResult.OK)
        ' Answering OK to the reset clears both the password requirement and API_USER.
        shown(New FormAPI設定_パス設定(True)).ButtonReset.PerformClick()
        Assert.False(FormAPI設定_パス設定.need_password())
        Assert.Equal("", TexTraExcel.My.Settings.API_USER)
    End Sub

    <Fact>
    Public Sub 設定画面は同じ言語の組を保存しない()
        ServerStandIn.use()
        Dialogs.watch()
        Dim f = shown(New FormProperty)
        ' Choosing en on both sides blocks the save with mes_0004 and switches the dialog back to
        ' the language tab.
        f.ComboBoxLangOrg.SelectedLanguage = Language.en
        f.ComboBoxLangTrans.SelectedLanguage = Language.en
        f.ButtonSave.PerformClick()
        Assert.Contains(TexTraExcel.My.Resources.Resources.mes_0004, Dialogs.Seen)
        Assert.Same(f.TabPage言語, f.TabControlProperty.SelectedTab)
        f.Close()
    End Sub

    <Fact>
    Public Sub 使用のチェックは一行ずつと見出しで全部を切り替え保存される()
        ServerStandIn.use()
        TexTraExcel.My.Settings.lang_org = Language.ja
        TexTraExcel.My.Settings.lang_trans = Language.en
        Dialogs.watch()
        Dim f = shown(New FormProperty)
        ' Both grid tabs are visited so that their grids are laid out before their cells are
        ' clicked by position.
        For Each page In {f.TabPage用語集, f.TabPage翻訳メモリ検索}
            f.TabControlProperty.SelectedTab = page
            Application.DoEvents()
        Next
        ' Each click flips the tick, whether the tick or the row's name was current before.
        For clicks = 1 To 5
            ' The first row starts ticked, so odd clicks clear the tick and even clicks restore
            ' it. Clicks 2 and 3 also move to the name cell, so the toggle is tried from both
            ' cells. Five clicks end unticked.
            Mouse.click(f.DataGridView用語集, f.DataGridView用語集.GetCellDisplayRectangle(0, 0, False))
            Assert.Equal(clicks Mod 2 = 0, CBool(f.DataGridView用語集.Rows(0).Cells(0).EditedFormattedValue))
            If clicks = 2 OrElse clicks = 3 Then Mouse.click(f.DataGridView用語集, f.DataGridView用語集.GetCellDisplayRectangle(1, 0, False))
        Next
        ' Row index -1 is the header. Clicking the tick column's header toggles every row of this
        ' grid, which is why both 2001 and 2009 are saved as unused.
        Mouse.click(f.DataGridView翻訳メモリ, f.DataGridView翻訳メモリ.GetCellDisplayRectangle(0, -1, False))
        ' The edits end as the focus leaves the grids for 保存.
        f.DataGridView用語集.EndEdit()
        f.DataGridView翻訳メモリ.EndEdit()
        f.ButtonSave.PerformClick()
        ' The dont_use settings hold TSV lines whose third field is the id. Only glossary row 1001
        ' ended unticked.
        Assert.Equal({"1001"}, ModuleText.get_tsv_unescaped(TexTraExcel.My.Settings.dic_word_dont_use).Select(Function(l) l(2)).ToArray)
        Assert.Equal({"2001", "2009"}, ModuleText.get_tsv_unescaped(TexTraExcel.My.Settings.dic_taiyaku_dont_use).Select(Function(l) l(2)).OrderBy(Function(id) id).ToArray)
        Dim again = shown(New FormProperty)
        ' A newly opened form reads the saved setting, so the row comes back unticked.
        Assert.False(CBool(again.DataGridView用語集.Rows(0).Cells(0).Value))
        again.Close()
    End Sub

    <Fact>
    Public Sub 設定画面は頼まれたタブで開き機械翻訳の言語を名前で示す()
        ServerStandIn.use()
        Dialogs.watch()
        CType(Started.Loaded.Ribbon, TexTraExcel.RibbonTexTra).btnTerm.RaiseClick()
        ' The last FormProperty in OpenForms is taken to be the one btnTerm opened. It must show
        ' the glossary tab and list the source language by name rather than by code.
        Dim f = Application.OpenForms.OfType(Of FormProperty).Last
        Assert.Equal({"TabPage言語", "TabPage用語集", "TabPage翻訳メモリ検索", "TabPage機械翻訳", "TabPageバックアップ"}, f.TabControlProperty.TabPages.Cast(Of TabPage).Select(Function(p) p.Name).ToArray)
        Assert.Same(f.TabPage用語集, f.TabControlProperty.SelectedTab)
        Assert.Equal(get_言語名(Language.ja), f.DataGridView機械翻訳.Rows(0).Cells("原言語").FormattedValue)
        f.Close()
    End Sub

    <Fact>
    Public Sub 機械翻訳の言語は一覧で選んだ言語の番号で保存され名前で示される()
        ServerStandIn.use()
        Dialogs.watch()
        Dim before = TexTraExcel.My.Settings.API_自動翻訳
        Dim f = shown(New FormProperty)
        f.TabControlProperty.SelectedTab = f.TabPage機械翻訳
        Application.DoEvents()
        Dim grid = f.DataGridView機械翻訳
        Dim name = grid.Rows(0).Cells("名前").Value
        ' Clicking the 訳言語 cell opens a combo editor showing the cell's current text. Picking cn
        ' by its name and then clicking another row's name cell ends the edit.
        Mouse.click(grid, grid.GetCellDisplayRectangle(grid.Columns("訳言語").Index, 0, False))
        Dim combo As ComboBox = grid.EditingControl
        Assert.Equal(grid.Rows(0).Cells("訳言語").FormattedValue, combo.Text)
        combo.SelectedIndex = combo.FindStringExact(get_言語名(Language.cn))
        Mouse.click(grid, grid.GetCellDisplayRectangle(grid.Columns("名前").Index, 1, False))
        Assert.False(grid.IsCurrentCellInEditMode)
        f.ButtonSave.PerformClick()
        ' The row is found by its name in field 2. Field 4 stores the language number
        ' (CInt(Language.cn) as text), and a reopened form shows it as the name again.
        Dim saved = ModuleText.get_tsv_unescaped(TexTraExcel.My.Settings.API_自動翻訳).First(Function(l) l(1) = name)
        Assert.Equal(CInt(Language.cn).ToString, saved(3))
        Dim again = shown(New FormProperty)
        Dim shown_row = again.DataGridView機械翻訳.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("名前").Value = name)
        Assert.Equal(get_言語名(Language.cn), shown_row.Cells("訳言語").FormattedValue)
        Assert.Equal({TexTraExcel.My.Resources.Resources.mes_0309}, Dialogs.Seen.ToArray)
        again.Close()
        ' The earlier list is put back because settings persist into later tests.
        TexTraExcel.My.Settings.API_自動翻訳 = before
    End Sub

    <Fact>
    Public Sub 設定のバックアップから復元する()
        Dim file = IO.Path.GetTempFileName()
        TexTraExcel.My.Settings.dic_word_dont_use = "ja" & vbTab & "ko" & vbTab & "9999"
        ' The value is cleared after saving, so only load_my_setup can bring it back.
        Assert.True(ModuleXML.save_my_setup(file))
        TexTraExcel.My.Settings.dic_word_dont_use = ""
        ' A setting the backup does not hold, such as the server, is not taken from the file.
        Dim xml = IO.File.ReadAllText(file).Replace("</TexTraExcelSettings>", "<API_server_URL value=""example.invalid"" /></TexTraExcelSettings>")
        Assert.Contains("example.invalid", xml)
        IO.File.WriteAllText(file, xml)
        Dim server = TexTraExcel.My.Settings.API_server_URL
        Assert.True(ModuleXML.load_my_setup(file))
        Assert.Equal("ja" & vbTab & "ko" & vbTab & "9999", TexTraExcel.My.Settings.dic_word_dont_use)
        Assert.Equal(server, TexTraExcel.My.Settings.API_server_URL)
        TexTraExcel.My.Settings.dic_word_dont_use = ""
    End Sub

End Class
