Imports Xunit

Public Class HelpTests

    <Fact>
    Public Sub ヘルプはマニュアルを展開しキーの場所を開くページを書く()
        Dialogs.watch()
        Dim folder = TexTraWord.ModuleConstants.MANUAL_FOLDER
        Try
            TexTraWord.ModuleHelp.open_ヘルプ("辞書引き")
        Catch ex As ComponentModel.Win32Exception
            ' Mono's Process.Start does not hand the page to the browser stand-in.
        End Try
        Dim lang = TexTraWord.ModuleConstants.get_lang_cd(TexTraWord.CommonInfo.get_app_language())
        Dim page = IO.File.ReadAllText(folder & "htmls\" & lang & "\TexTra2.html")
        Assert.Contains("content.html#辞書引き", page)
        Assert.True(IO.File.Exists(folder & "htmls\" & lang & "\content.html"))
        Assert.Equal("辞書引き", TexTraWord.ModuleHelp.get_help_item_name("辞書引き"))
    End Sub

End Class
