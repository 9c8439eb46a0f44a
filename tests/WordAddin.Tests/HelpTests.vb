Imports Xunit

Public Class HelpTests

    <Fact>
    Public Sub ヘルプはマニュアルを展開しキーの場所を開くページを書いて開く()
        Dialogs.watch()
        Dim log = IO.Path.GetTempFileName()
        ' The opener writes the path it opens to the file named by XDG_OPEN_LOG, and this test
        ' reads it from there.
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", log)
        Dim lang = TexTraWord.ModuleConstants.get_lang_cd(TexTraWord.CommonInfo.get_app_language())
        ' The expected page is MANUAL_FOLDER plus htmls\<lang code>\TexTra2.html, with backslashes
        ' turned into slashes.
        Dim page = (TexTraWord.ModuleConstants.MANUAL_FOLDER & "htmls\" & lang & "\TexTra2.html").Replace("\", "/")
        ' The ribbon's help passes no key: its page keeps the manual's first page in the frame.
        For Each key_frame In {New String() {Nothing, "TexTra.html"}, New String() {"辞書引き", "content.html#辞書引き"}}
            ' The log is cleared before each open, so the wait below sees only this open.
            IO.File.WriteAllText(log, "")
            TexTraWord.ModuleHelp.open_ヘルプ(key_frame(0))
            Dim waited = Stopwatch.StartNew()
            ' Polls every 50 ms for up to 5 s, because the page is opened by another process.
            Do While IO.File.ReadAllText(log) = "" AndAlso waited.ElapsedMilliseconds < 5000
                Threading.Thread.Sleep(50)
            Loop
            Assert.Equal(page, IO.File.ReadAllText(log).TrimEnd())
            ' Reads the src of the first iframe in the written page.
            Dim frame = Text.RegularExpressions.Regex.Match(IO.File.ReadAllText(page), "<iframe[^>]* src=""([^""]*)""").Groups(1).Value
            Assert.Equal(key_frame(1), frame)
            ' The framed file exists next to the page; the anchor after # is dropped.
            Assert.True(IO.File.Exists(IO.Path.Combine(IO.Path.GetDirectoryName(page), frame.Split("#"c)(0))))
        Next
        ' For the key 辞書引き, the help item's name is the same text.
        Assert.Equal("辞書引き", TexTraWord.ModuleHelp.get_help_item_name("辞書引き"))
    End Sub

End Class
