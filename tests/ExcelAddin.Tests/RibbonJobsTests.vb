Imports Xunit
Imports Excel = Microsoft.Office.Interop.Excel
Imports TexTraExcel.ModuleConstants

''' <summary>The Excel ribbon's jobs, through its own handlers, on a stand-in workbook.</summary>
Public Class RibbonJobsTests

    ''' <summary>
    ''' Both fields come from Started.Loaded, so every test drives the same ribbon and Excel
    ''' application. Settings and checkbox states left by one test carry into the next, which is why
    ''' sheet_with resets them.
    ''' </summary>
    Private ReadOnly ribbon As TexTraExcel.RibbonTexTra = CType(Started.Loaded.Ribbon, TexTraExcel.RibbonTexTra)
    Private ReadOnly app As Excel.Application = Started.Loaded.Application

    ''' <summary>A new workbook whose first column holds the texts, the pair ja → en, output to the right.</summary>
    Private Function sheet_with(ParamArray texts As String()) As Excel.Worksheet
        ' These calls run first so that the translations use ServerStandIn.use and Dialogs.Seen
        ' holds only this test's messages.
        ServerStandIn.use()
        Dialogs.watch()
        Dim sheet As Excel.Worksheet = app.Workbooks.Add().Sheets(1)
        sheet.Activate()
        ' Text i goes to row i + 1 because Excel cells start at 1. With no texts, the new sheet
        ' stays blank.
        For i As Integer = 0 To texts.Length - 1
            sheet.Cells(i + 1, 1).Value = texts(i)
        Next
        TexTraExcel.My.Settings.lang_org = Language.ja
        TexTraExcel.My.Settings.lang_trans = Language.en
        ' The ribbon's own checkboxes are set as well as the settings, because the handlers read
        ' the output place from these controls.
        ribbon.CheckBox右隣.Checked = True
        ribbon.CheckBox訳文置換.Checked = False
        Return sheet
    End Function

    <Fact>
    Public Sub 選択したセルを訳して右隣に書く()
        Dim sheet = sheet_with("これは辞書です。", "", "123", "機械翻訳は便利です。")
        sheet.Range("A1:A4").Activate()
        ribbon.Button翻訳.RaiseClick()
        ' The blank cell and the number-only cell get no output (Nothing in column B), and no
        ' dialog is raised for them.
        Assert.Equal({"this is dictionary.", Nothing, Nothing, "Machine translation is convenient."}, {1, 2, 3, 4}.Select(Function(r) sheet.Cells(r, 2).Value).ToArray)
        Assert.Empty(Dialogs.Seen)
    End Sub

    <Fact>
    Public Sub 訳文置換と訳文列の指定()
        Dim sheet = sheet_with("これは辞書です。")
        sheet.Range("A1").Activate()
        ' Typing a column letter also clears CheckBox右隣, so the output goes to column D (4)
        ' instead of B.
        ribbon.ComboBox訳文列.RaiseTextChanged("D")
        Assert.False(ribbon.CheckBox右隣.Checked)
        ribbon.Button翻訳.RaiseClick()
        Assert.Equal("this is dictionary.", sheet.Cells(1, 4).Value)
        ' Replace was off, so this click turns it on, and the next translation overwrites the
        ' source text in A1.
        ribbon.CheckBox訳文置換.RaiseClick()
        sheet.Range("A1").Activate()
        ribbon.Button翻訳.RaiseClick()
        Assert.Equal("this is dictionary.", sheet.Cells(1, 1).Value)
    End Sub

    <Fact>
    Public Sub 翻訳前の確認で止まる入力にはそれぞれのメッセージが出る()
        Dim sheet = sheet_with("これは辞書です。", "文です。")
        sheet.Cells(1, 2).Value = "辞書"
        ' Four runs are blocked in turn: a two-column selection, the blank cell F9, the column
        ' text "1", and a pair with the same language on both sides. Each run adds one message in
        ' that order, and B1 still holds 辞書, so the blocked runs wrote nothing.
        sheet.Range("A1:B1").Activate()
        ribbon.Button翻訳.RaiseClick()
        sheet.Range("F9").Activate()
        ribbon.Button翻訳.RaiseClick()
        sheet.Range("A1").Activate()
        ribbon.ComboBox訳文列.RaiseTextChanged("1")
        ribbon.Button翻訳.RaiseClick()
        TexTraExcel.My.Settings.lang_trans = Language.ja
        ribbon.Button翻訳.RaiseClick()
        Dim res = TexTraExcel.My.Resources.Resources.ResourceManager
        Assert.Equal({"mes_0105", "mes_0104", "mes_0106", "mes_0004"}.Select(Function(k) res.GetString(k)).ToArray, Dialogs.Seen.ToArray)
        Assert.Equal("辞書", sheet.Cells(1, 2).Value)
    End Sub

    <Fact>
    Public Sub 結合翻訳は一つの文にして最初の行に書き十五を超えると断る()
        ' The two cells are translated as one sentence, which is written only beside the first
        ' row. The second row's output stays empty.
        Dim sheet = sheet_with("これは", "辞書です。")
        sheet.Range("A1:A2").Activate()
        ribbon.Button翻訳_結合.RaiseClick()
        Assert.Equal("this is dictionary.", sheet.Cells(1, 2).Value)
        Assert.Null(sheet.Cells(2, 2).Value)
        ' Sixteen rows are one more than the limit of 15, so the single message is message 107
        ' filled in with "15".
        sheet.Range("A1:A16").Activate()
        ribbon.Button翻訳_結合.RaiseClick()
        Assert.Equal(TexTraExcel.ModuleUtils.get_message(107, "15"), Dialogs.Seen.Single)
    End Sub

    <Fact>
    Public Sub シート翻訳はコピーしたシートを訳し元は残す()
        Dim sheet = sheet_with("これは辞書です。")
        sheet.Cells(1, 3).Value = "機械翻訳は便利です。"
        ' Answering Yes to the confirmation lets the job go ahead. The copy becomes the active
        ' sheet, placed right after the original (Index + 1), and both of its text cells are
        ' translated while the original keeps its Japanese.
        Dialogs.watch(DialogResult.Yes)
        ribbon.Buttonシート翻訳.RaiseClick()
        Dim copy As Excel.Worksheet = app.ActiveSheet
        Assert.Equal(sheet.Index + 1, copy.Index)
        Assert.Equal("this is dictionary.", copy.Cells(1, 1).Value)
        Assert.Equal("Machine translation is convenient.", copy.Cells(1, 3).Value)
        Assert.Equal("これは辞書です。", sheet.Cells(1, 1).Value)
    End Sub

    <Fact>
    Public Sub 言語の組は選ぶと保存され同じ言語を選ぶと入れ替わる()
        sheet_with()
        ribbon.RaiseLoad()
        ' The index of en is looked up by Tag, not fixed, so the test does not depend on the order
        ' of the items.
        Dim index_en = ribbon.DropDownLang1.Items.FindIndex(Function(i) i.Tag = Language.en)
        ' Choosing en as the source while en is the target swaps the pair to en → ja, instead of
        ' saving two equal languages.
        ribbon.DropDownLang1.RaiseSelectionChanged(index_en)
        Assert.Equal({Language.en, Language.ja}, {TexTraExcel.My.Settings.lang_org, TexTraExcel.My.Settings.lang_trans}.Cast(Of Language).ToArray)
        ribbon.ButtonReplaceLang.RaiseClick()
        Assert.Equal({Language.ja, Language.en}, {TexTraExcel.My.Settings.lang_org, TexTraExcel.My.Settings.lang_trans}.Cast(Of Language).ToArray)
        ' The same button reverses direction on each click: the first click sets cn → ja and the
        ' second sets ja → cn.
        ribbon.btn_lang_changeJa_Ch.RaiseClick()
        Assert.Equal({Language.cn, Language.ja}, {TexTraExcel.My.Settings.lang_org, TexTraExcel.My.Settings.lang_trans}.Cast(Of Language).ToArray)
        ribbon.btn_lang_changeJa_Ch.RaiseClick()
        Assert.Equal({Language.ja, Language.cn}, {TexTraExcel.My.Settings.lang_org, TexTraExcel.My.Settings.lang_trans}.Cast(Of Language).ToArray)
    End Sub

    <Fact>
    Public Sub 読み込んだばかりのリボンの矢印は示す向きの組を選ぶ()
        sheet_with()
        ' A new RibbonTexTra is used here, not the shared one, so the arrow starts in its
        ' just-loaded state. Its first click must give ja → en.
        Dim fresh As New TexTraExcel.RibbonTexTra
        fresh.RaiseLoad()
        fresh.btn_lang_changeEn_Ja.RaiseClick()
        Assert.Equal({Language.ja, Language.en}, {TexTraExcel.My.Settings.lang_org, TexTraExcel.My.Settings.lang_trans}.Cast(Of Language).ToArray)
    End Sub

    <Fact>
    Public Sub リボンを閉じると設定をバックアップする()
        Dim folder = IO.Path.GetDirectoryName(TexTraExcel.ModuleConstants.APP_DATA_FOLDER) & "\backup_settings\"
        Dim before = If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder, "*.xml").Length, 0)
        ribbon.RaiseClose()
        Dim files = IO.Directory.GetFiles(folder, "*.xml")
        ' The count grows by one up to a cap of 10, after which it stays at 10. The file that
        ' sorts last by path must hold the settings root element.
        Assert.True(files.Length = Math.Min(before + 1, 10) OrElse (before >= 10 AndAlso files.Length = 10))
        Assert.Contains("<TexTraExcelSettings>", IO.File.ReadAllText(files.Max))
    End Sub

End Class
