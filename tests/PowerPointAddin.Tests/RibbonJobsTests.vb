Imports Xunit
Imports Microsoft.Office.Interop
Imports TexTra_PP.ModuleConstants

''' <summary>The PowerPoint ribbon's jobs, through 001's own code, on stand-in slides.</summary>
Public Class RibbonJobsTests

    ''' <summary>
    ''' Both fields come from the single add-in started for the run, so every test shares one ribbon
    ''' and one settings store.
    ''' </summary>
    Private ReadOnly ribbon As TexTra_PP.RibbonTexTra = CType(Started.Loaded.Ribbon, TexTra_PP.RibbonTexTra)
    Private ReadOnly app As PowerPoint.Application = Started.Loaded.Application

    ''' <summary>A deck of two slides: text boxes, a table and a group; one blank shape.</summary>
    Private Function deck() As PowerPoint.Presentation
        ' Points the API settings at the local server and clears the seen dialogs; with no queued
        ' answers, each dialog gets OK.
        ServerStandIn.use()
        Dialogs.watch()
        TexTra_PP.My.Settings.lang_org = Language.ja
        TexTra_PP.My.Settings.lang_trans = Language.en
        ' Keeps the translation on the same slide; the tests that want copies turn this on after
        ' deck.
        TexTra_PP.My.Settings.訳文を新規スライドに出力 = False
        ' Slide 1 holds one text box with two lines and one shape without text. Slide 2 holds a
        ' one-row table with cells "辞書" and empty, plus a group with one text shape that "end"
        ' closes.
        Return ModulePPTests.open("slide", "text" & vbTab & "これは辞書です。\v機械翻訳は便利です。", "shape",
                                  "slide", "table", "row" & vbTab & "辞書" & vbTab & "", "group", "text" & vbTab & "文です。", "end")
    End Function

    ''' <summary>Runs one of the ribbon's menu items.</summary>
    Private Sub menu(ByVal name As String, ParamArray args As Object())
        ' Calls a non-public instance method by name; with no args, an empty array reaches Invoke,
        ' which suits a parameterless method.
        ribbon.GetType.GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ribbon, args)
    End Sub

    ''' <summary>
    ''' Collects a slide's texts in shape order: table cells row by row, then each group item, then
    ''' plain text frames. Any other shape adds nothing, which is why slide 1's blank shape gives no
    ''' entry.
    ''' </summary>
    Private Shared Function texts(ByVal sld As PowerPoint.Slide) As String()
        Dim all As New List(Of String)
        For Each shp As PowerPoint.Shape In sld.Shapes
            If shp.HasTable Then
                For Each r As PowerPoint.Row In shp.Table.Rows
                    For Each c As PowerPoint.Cell In r.Cells
                        all.Add(c.Shape.TextFrame.TextRange.Text)
                    Next
                Next
            ElseIf shp.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                all.AddRange(shp.GroupItems.Select(Function(g) g.TextFrame.TextRange.Text))
            ElseIf shp.HasTextFrame Then
                all.Add(shp.TextFrame.TextRange.Text)
            End If
        Next
        Return all.ToArray
    End Function

    <Fact>
    Public Sub 選択したスライドの文字を訳して原文をタグに残す()
        Dim prt = deck()
        prt.Slides(1).Select()
        ' Translates only the selected slide 1, in place.
        menu("翻訳_選択中のスライド")
        ' ChrW(11) is the line break inside the text range, and the translation keeps it between
        ' the two lines.
        Assert.Equal({"this is dictionary." & ChrW(11) & "Machine translation is convenient."}, texts(prt.Slides(1)))
        ' Slide 2 is left untouched by a selection-only translation.
        Assert.Equal({"辞書", "", "文です。"}, texts(prt.Slides(2)))
        Dim pairs = TexTra_PP.ModulePP.get_list_text_info()
        ' The tag keeps the original, with its line break read back as CRLF.
        Assert.Equal("これは辞書です。" & vbCrLf & "機械翻訳は便利です。", pairs.Single.text_org)
        ' Translating all slides reaches slide 2 as well, so the table cell and the group item
        ' both change.
        menu("翻訳_全スライド")
        ' The empty table cell stays empty.
        Assert.Equal({"dictionary", "", "sentence."}, texts(prt.Slides(2)))
        ' The translated table's tag gives no pair: a table has no text frame of its own.
        Assert.Equal(1, TexTra_PP.ModulePP.get_list_text_info().Count)
    End Sub

    <Fact>
    Public Sub 新規スライドに出力すると複製を訳しスライドがなければ知らせる()
        Dim prt = deck()
        ' Turns on copies: the translated slide is a duplicate, and the original is kept.
        TexTra_PP.My.Settings.訳文を新規スライドに出力 = True
        prt.Slides(1).Select()
        menu("翻訳_選択中のスライド")
        ' The copy is inserted, so 2 slides become 3.
        Assert.Equal(3, prt.Slides.Count)
        ' The original slide at position 1 keeps the Japanese, while the copy at position 2 holds
        ' the translation.
        Assert.Equal("これは辞書です。" & ChrW(11) & "機械翻訳は便利です。", texts(prt.Slides(1))(0))
        Assert.StartsWith("this is dictionary.", texts(prt.Slides(2))(0))
        ' An empty slide selection makes the menu item show a message instead of translating.
        app.ActiveWindow.Selection.SlideRange = New PowerPoint.SlideRange(New List(Of PowerPoint.Slide))
        menu("翻訳_選択中のスライド")
        ' Seen was cleared by deck's watch, so mes_0104 is the only dialog shown.
        Assert.Equal(TexTra_PP.My.Resources.Resources.mes_0104, Dialogs.Seen.Single)
    End Sub

    <Fact>
    Public Sub 出力は原文と訳文のスライドを分けて削除は訳したスライドを消す()
        Dim prt = deck()
        TexTra_PP.My.Settings.訳文を新規スライドに出力 = True
        prt.Slides(1).Select()
        menu("翻訳_選択中のスライド")
        ' Outputs only the translated slides; the result becomes the active presentation and holds
        ' the one copy.
        TexTra_PP.ModulePP.output_対訳_to_PP(出力対象.訳文)
        Assert.Equal(1, app.ActivePresentation.Slides.Count)
        Assert.StartsWith("this is dictionary.", texts(app.ActivePresentation.Slides(1))(0))
        prt = deck()
        TexTra_PP.My.Settings.訳文を新規スライドに出力 = True
        prt.Slides(1).Select()
        menu("翻訳_選択中のスライド")
        ' The original output leaves out the translated copy, so of the deck's 3 slides, 2 remain:
        ' slide 1 and the old slide 2.
        TexTra_PP.ModulePP.output_対訳_to_PP(出力対象.原文)
        Assert.Equal(2, app.ActivePresentation.Slides.Count)
        Assert.Equal({"これは辞書です。" & ChrW(11) & "機械翻訳は便利です。"}, texts(app.ActivePresentation.Slides(1)))
        ' This deck translates in place, because deck turned the copy setting off again.
        prt = deck()
        prt.Slides(1).Select()
        menu("翻訳_選択中のスライド")
        ' Queues OK for the confirmation that deletion asks.
        Dialogs.watch(DialogResult.OK)
        Dim before = prt.Slides.Count
        prt.Slides(1).Select()
        ' In-place translation tagged slide 1, so deleting translated slides removes exactly one
        ' slide.
        TexTra_PP.ModulePP.削除_翻訳_全スライド()
        Assert.Equal(before - 1, prt.Slides.Count)
        Assert.False(prt.Slides.Cast(Of PowerPoint.Slide).Any(AddressOf TexTra_PP.ModulePP.is_translated_slide))
    End Sub

    <Fact>
    Public Sub テキスト出力はページ番号と原文と訳文の列を書く()
        Dim prt = deck()
        prt.Slides(1).Select()
        menu("翻訳_選択中のスライド")
        ' Puts each pair's page number in the first column of the output.
        TexTra_PP.My.Settings.ページ番号を入れる = True
        menu("output_対訳", TexTra_PP.ModulePP.get_list_text_info(), 出力対象.両方)
        ' The save dialog is answered with OK, so the file lands in Dialogs.Folder under the name
        ' the dialog proposes: the presentation's name with .tsv.
        Dim found = Dialogs.saved(IO.Path.GetFileNameWithoutExtension(prt.Name) & ".tsv")
        ' A byte order mark at the start of the file is dropped before comparing.
        Dim text = IO.File.ReadAllText(found).TrimStart(ChrW(&HFEFF))
        ' The row starts with page 1, then the original's text.
        Assert.StartsWith("1" & vbTab & "これは辞書です。", text)
        Assert.Contains(vbTab & "this is dictionary.", text)
        ' The original's line break stays inside its row.
        Assert.Single(text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
        IO.File.Delete(found)
    End Sub

    <Fact>
    Public Sub 対訳登録は訳した組と使える辞書を開き登録する()
        Dim prt = deck()
        prt.Slides(1).Select()
        menu("翻訳_選択中のスライド")
        ' Opens the registration form; its grid is filled with the translated pairs.
        ribbon.Button対訳登録.RaiseClick()
        Dim form = Application.OpenForms.OfType(Of TexTra_PP.Form登録_対訳).Single
        ' There is one row, for the single translated pair on slide 1.
        Assert.Equal(1, form.GridViewTaiyaku.Rows.Count)
        ' Each combo item's id is a TaiyakuDicInfo, and the test reads its dictionary id.
        Dim dics = form.ComboBoxBunsho.Items.Cast(Of TexTra_PP.ModuleBean.ComboItem).Select(Function(i) CType(i.id, TexTra_PP.ModuleBean.TaiyakuDicInfo).id).ToList
        ' These are the two dictionaries the local server offers from its seed data, in this
        ' order.
        Assert.Equal({"2001", "2009"}, dics)
        form.ComboBoxBunsho.SelectedIndex = 0
        ' Two dialogs are expected during registration, and both are answered OK in turn.
        Dialogs.watch(DialogResult.OK, DialogResult.OK)
        form.ButtonRegist.PerformClick()
        ' Searches the server for the registered sentence, proving the pair was stored there and
        ' not only in the form.
        Dim found = TexTra_PP.ServerAccessor.search_taiyaku(New TexTra_PP.ModuleBean.SearchTaiyakuInfo With {.text = "辞書です"}, Language.ja, Language.en)
        Assert.Contains(CType(found.value, List(Of TexTra_PP.ModuleBean.TaiyakuInfo)), Function(t) t.target.StartsWith("this is dictionary."))
        form.Close()
    End Sub

End Class
