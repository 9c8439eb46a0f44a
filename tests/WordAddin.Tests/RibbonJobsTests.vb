Imports Xunit
Imports Word = Microsoft.Office.Interop.Word
Imports TexTraWord.ModuleConstants

''' <summary>The Word ribbon's jobs, through 003's own code, on a stand-in document.</summary>
Public Class RibbonJobsTests

    Private ReadOnly ribbon As TexTraWord.RibbonTexTra = CType(Started.Loaded.Ribbon, TexTraWord.RibbonTexTra)
    Private ReadOnly app As Word.Application = Started.Loaded.Application

    ''' <summary>A document in the host's plain text form, the pair ja → en, translation in the text.</summary>
    Private Function document(ParamArray lines As String()) As Word.Document
        ' Points the API settings at the local server and clears the seen dialogs.
        ServerStandIn.use()
        Dialogs.watch()
        TexTraWord.My.Settings.lang_org = Language.ja
        TexTraWord.My.Settings.lang_trans = Language.en
        ' With both comment settings off, the translation replaces the text in the document.
        TexTraWord.My.Settings.原文をコメントに出力 = False
        TexTraWord.My.Settings.翻訳_コメントに訳文 = False
        Dim path = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(path, lines)
        ' Each line becomes a paragraph of the opened document.
        Return app.Documents.Open(path)
    End Function

    Private Sub menu(ByVal name As String)
        ' Calls a non-public parameterless method on the ribbon by name.
        ribbon.GetType.GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ribbon, Nothing)
    End Sub

    <Fact>
    Public Sub 選択部分を訳し非翻訳領域はそのまま残す()
        ' {[…]} marks a part that is not translated; it is kept in the translation, but without
        ' its markers.
        Dim doc = document("これは辞書です。", "これは{[ABC-100]}です。", "機械翻訳は便利です。")
        ' 27 characters cover the first two paragraphs: 8 + CR, then 17 + CR.
        doc.Range(0, 27).Select()
        ' Argument 0 translates the selection, so the third paragraph stays Japanese.
        TexTraWord.ModuleWordDoc.翻訳(0)
        Assert.Equal("this is dictionary." & vbCr & "this is ABC-100." & vbCr & "機械翻訳は便利です。" & vbCr, doc.Range.Text)
        ' Argument 2 also reaches the third paragraph, which lay outside the earlier selection.
        TexTraWord.ModuleWordDoc.翻訳(2)
        Assert.EndsWith("Machine translation is convenient." & vbCr, doc.Range.Text)
    End Sub

    <Fact>
    Public Sub 設定により原文か訳文をコメントに出し訳文を書き出せる()
        Dim doc = document("これは{[ABC-100]}です。", "文です。")
        TexTraWord.My.Settings.原文をコメントに出力 = True
        ' 17 characters are the first paragraph without its CR.
        doc.Range(0, 17).Select()
        ' With the original going to a comment, the text is replaced by the translation and the
        ' original is kept in a comment.
        TexTraWord.ModuleWordDoc.翻訳(0)
        TexTraWord.My.Settings.原文をコメントに出力 = False
        TexTraWord.My.Settings.翻訳_コメントに訳文 = True
        ' The second paragraph is found by its text; after the first translation, its offset has
        ' moved.
        Dim at = doc.Range.Text.IndexOf("文です")
        doc.Range(at, at + 4).Select()
        TexTraWord.ModuleWordDoc.翻訳(0)
        ' With the translation going to a comment, "文です。" stays as it is in the text.
        Assert.Equal("this is ABC-100." & vbCr & "文です。" & vbCr, doc.Range.Text)
        Dim comments = doc.Comments.Cast(Of Word.Comment).Select(Function(c) c.Author & ":" & c.Range.Text).ToArray
        ' Each comment's author is APP_NAME plus Original or Translation; the original keeps its
        ' {[…]} markers.
        Assert.Equal({TexTraWord.ModuleConstants.APP_NAME & " Original:これは{[ABC-100]}です。", TexTraWord.ModuleConstants.APP_NAME & " Translation:sentence."}, comments)
        Dim pairs = TexTraWord.ModuleWordDoc.get_list_text_info()
        ' Pairs are read back from both kinds of comment, in document order.
        Assert.Equal({"これは{[ABC-100]}です。|this is ABC-100.", "文です。|sentence."}, pairs.Select(Function(p) p.text_org & "|" & p.text_trans).ToArray)
        ' Outputs the translations to a new document, which becomes the active one.
        TexTraWord.ModuleWordDoc.output_対訳(pairs, 出力対象.訳文)
        ' Each pair becomes one paragraph, and the new document's last empty paragraph adds the
        ' final CR.
        Assert.Equal("this is ABC-100." & vbCr & "sentence." & vbCr & vbCr, app.ActiveDocument.Range.Text)
    End Sub

    <Fact>
    Public Sub 脚注も訳しページの範囲を訳す()
        ' {^…} adds a footnote to the first line, and ChrW(12) is a page break before the third
        ' line.
        Dim doc = document("これは辞書です。{^文です。}", ChrW(12), "これは辞書です。")
        ' 9 characters cover the first paragraph.
        doc.Range(0, 9).Select()
        TexTraWord.ModuleWordDoc.翻訳(0)
        ' The footnote is translated together with the text that it annotates.
        Assert.Equal({"sentence."}, doc.Footnotes.Cast(Of Word.Footnote).Select(Function(f) f.Range.Text).ToArray)
        ' ChrW(2) is the footnote's reference mark in the text; the paragraph after the page break
        ' is untouched.
        Assert.Equal("this is dictionary." & ChrW(2) & vbCr & ChrW(12) & "これは辞書です。" & vbCr, doc.Range.Text)
        ' Selects one character inside the last paragraph, on the second page.
        doc.Range(doc.Range.Text.Length - 3, doc.Range.Text.Length - 2).Select()
        ' Argument 1 translates the page that holds the selection.
        TexTraWord.ModuleWordDoc.翻訳(1)
        Assert.EndsWith(ChrW(12) & "this is dictionary." & vbCr, doc.Range.Text)
        ' With the translation in a comment the text keeps its footnote, and gets no second one.
        Dim noted = document("これは辞書です。{^文です。}")
        TexTraWord.My.Settings.翻訳_コメントに訳文 = True
        ' Argument 2, with no selection made, still leaves the footnote's text as it is.
        TexTraWord.ModuleWordDoc.翻訳(2)
        Assert.Equal({"文です。"}, noted.Footnotes.Cast(Of Word.Footnote).Select(Function(f) f.Range.Text).ToArray)
    End Sub

    <Fact>
    Public Sub 非翻訳領域の設定と解除と空白の削除は選択範囲に効く()
        Dim doc = document("ある文 と 辞書", "次の行")
        ' Characters 4 to 5 are "と", between the two spaces.
        doc.Range(4, 5).Select()
        menu("set_no_translation_area")
        ' The markers add 4 characters, so 13 now covers the first paragraph with its CR.
        Assert.Equal("ある文 {[と]} 辞書" & vbCr, doc.Range(0, 13).Text)
        doc.Range(0, 13).Select()
        ' Removing over a range that holds markers drops the markers and keeps the text.
        menu("remove_no_translation_area")
        Assert.Equal("ある文 と 辞書" & vbCr & "次の行" & vbCr, doc.Range.Text)
        ' 9 characters cover the first paragraph with its CR, so only its spaces go.
        doc.Range(0, 9).Select()
        menu("remove_space_from_range")
        Assert.Equal("ある文と辞書" & vbCr & "次の行" & vbCr, doc.Range.Text)
        ' After the spaces are gone, the first paragraph is 6 characters + CR, so 8 characters
        ' reach into the next line. Instead of marking, mes_0144 is then the only dialog shown.
        doc.Range(0, 8).Select()
        menu("set_no_translation_area")
        Assert.Equal({TexTraWord.My.Resources.Resources.mes_0144}, Dialogs.Seen.ToArray)
    End Sub

    <Fact>
    Public Sub 対訳登録はコメントの組を取り込み登録用Excelを作る()
        Dim doc = document("これは辞書です。")
        TexTraWord.My.Settings.原文をコメントに出力 = True
        doc.Range(0, 1).Select()
        TexTraWord.ModuleWordDoc.翻訳(0)
        Dim form As New TexTraWord.Form登録_対訳
        form.Show()
        ' The translated pair is read back from the comments, which gives one row.
        form.Button翻訳文を取込.PerformClick()
        Assert.Equal(1, form.GridViewTaiyaku.Rows.Count)
        ' The registration sheet is written in the temp folder as Book1.tsv, with mes_1806 and
        ' mes_1807 as its column headers.
        form.登録用Excelを取得.PerformClick()
        Dim tsv = IO.Path.Combine(IO.Path.GetTempPath(), "Book1.tsv")
        Assert.StartsWith(TexTraWord.My.Resources.Resources.mes_1806 & vbTab & TexTraWord.My.Resources.Resources.mes_1807, IO.File.ReadAllText(tsv))
        form.Close()
    End Sub

    <Fact>
    Public Sub 辞書引きは選択した語を用語集で引きメニューを出す()
        Dim doc = document("機械翻訳は便利です。")
        doc.Range(0, 4).Select()
        ' Looks up "機械翻訳", the first 4 characters, and shows its menu with no message.
        ribbon.Button辞書引き.RaiseClick()
        Assert.Empty(Dialogs.Seen)
        ' An empty selection also ends without any message.
        doc.Range(0, 0).Select()
        ribbon.Button辞書引き.RaiseClick()
        Assert.Empty(Dialogs.Seen)
    End Sub

End Class
