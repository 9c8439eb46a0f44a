Imports Xunit
Imports TexTraWord.ModuleConstants

Public Class FormsTests

    <Fact>
    Public Sub 各画面がリソースから組み立てられて開く()
        ' Answers any message box that a form shows while it loads.
        Dialogs.watch()
        ' Builds one instance of each dialog; FormAPI設定_パス設定 is passed True for its constructor's
        ' flag.
        Dim forms As Form() = {New TexTraWord.FormAPI設定, New TexTraWord.FormAPI設定_パス設定(True), New TexTraWord.FormProgress,
                               New TexTraWord.FormWeb検索設定, New TexTraWord.Form登録_対訳, New TexTraWord.Form検索_対訳辞書, New TexTraWord.FormPDF読込み}
        For Each f In forms
            ' Show, then DoEvents, runs each form's load and layout before its sizes are checked.
            f.Show()
            Application.DoEvents()
            Assert.False(String.IsNullOrEmpty(f.Text), f.Name)
            For Each c As Control In f.Controls
                ' Only the form's top-level controls are checked; a zero width or height would
                ' mean the layout from resources was not applied.
                Assert.True(c.Width > 0 AndAlso c.Height > 0, f.Name & "." & c.Name)
            Next
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub Web検索の設定は言語を名前で示し一覧で選んだ言語と使用を保存する()
        Dialogs.watch()
        ' The saved sites are restored at the end, because all tests share one settings store.
        Dim before = TexTraWord.My.Settings.WEB検索設定
        Dim f As New TexTraWord.FormWeb検索設定
        f.Show()
        Application.DoEvents()
        Dim grid = f.DataGridSearchSite
        ' The language column shows the language's display name, not its code.
        Assert.Equal(get_言語名(Language.ja), grid.Rows(0).Cells("言語").FormattedValue)
        ' A click on column 0 of row 0 toggles that site's use, which the final assertion expects
        ' to be False.
        Mouse.click(grid, grid.GetCellDisplayRectangle(0, 0, False))
        ' A click on the language cell starts editing it, with a ComboBox as the editing control.
        Mouse.click(grid, grid.GetCellDisplayRectangle(grid.Columns("言語").Index, 0, False))
        Dim combo As ComboBox = grid.EditingControl
        ' The language is chosen by its display name.
        combo.SelectedIndex = combo.FindStringExact(get_言語名(Language.en))
        combo.DroppedDown = False
        ' A click on another cell ends the edit, so the chosen language is committed to the grid
        ' before saving.
        Mouse.click(grid, grid.GetCellDisplayRectangle(1, 2, False))
        f.ButtonSave.PerformClick()
        Dim weblio = TexTraWord.ModuleBean.SearchSiteInfo.deserialize(TexTraWord.My.Settings.WEB検索設定)(0)
        ' The first site is stored with use False and its language as the code en.
        Assert.Equal({"False", "Weblio", "en"}, {weblio.use.ToString, weblio.name, weblio.language.ToString})
        f.Close()
        TexTraWord.My.Settings.WEB検索設定 = before
    End Sub

    <Fact>
    Public Sub 対訳登録はExcelから取り込んだ組を一覧に出す()
        ServerStandIn.use()
        Dialogs.watch()
        ' Writes a header row and two pairs into the folder where answered file dialogs open.
        IO.File.WriteAllText(Dialogs.saved("pairs.tsv"), "原文" & vbTab & "訳文" & vbLf & "これは辞書です。" & vbTab & "This is a dictionary." & vbLf & "機械翻訳" & vbTab & "machine translation" & vbLf)
        ' The open dialog shows no name, so this name is the one typed into it.
        Dialogs.FileName = "pairs.tsv"
        Dim f As New TexTraWord.Form登録_対訳
        f.Show()
        Application.DoEvents()
        f.ButtonExcelから取り込む.PerformClick()
        Dim pairs = f.GridViewTaiyaku.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "|" & r.Cells(1).Value).ToArray
        ' The header row is not imported, so two pairs remain, in file order.
        Assert.Equal({"これは辞書です。|This is a dictionary.", "機械翻訳|machine translation"}, pairs)
        f.Close()
    End Sub

End Class
