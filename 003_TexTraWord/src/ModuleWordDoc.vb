' Reads and edits the active Word document through interop, mainly to translate it in place. 翻訳
' resolves a target range (the selection, the page containing the selection, or the whole
' document), then walks it one character at a time and cuts it into chunks at breaks and inline
' shapes. Each chunk goes to ServerAccessor.get_auto_trans, and the result replaces the text or is
' written as a comment. Footnotes are translated afterwards and the tables of contents are
' refreshed at the end. get_list_text_info reads those comments back into pairs, and output_対訳
' writes the pairs into a new document.
Imports System.Text
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word

Module ModuleWordDoc
    ''' <summary>
    ''' Captured once when the module initialises; every helper here goes through ActiveDocument or
    ''' Selection, so each call acts on whichever document is active at that moment.
    ''' </summary>
    Public APP_WD As Application = Globals.TexTraWordAddIn.Application
    Public Const CHAR_RETURN As String = ControlChars.Cr '"\r"
    Public Const CHAR_DANRAKU As String = ControlChars.VerticalTab '"\v"
    Public Const CHAR_CELL_SPLIT As String = ControlChars.Cr + Chr(7) '表の後に\r\aが入る
    Public Const CHAR_NEW_PAGE As String = ControlChars.FormFeed '"\f"
    ''' <summary>
    ''' List.Contains compares whole strings, so a range's Text must equal one entry exactly; the
    ''' cell entry is two characters because Word reports the end-of-cell mark as that pair.
    ''' </summary>
    Public LIST_RETURN_CHAR As List(Of String) = New List(Of String) _
        From {CHAR_CELL_SPLIT, CHAR_DANRAKU, CHAR_NEW_PAGE, CHAR_RETURN}
    ''' <summary>
    ''' These are appended to APP_NAME as the comment author in 翻訳, and get_list_text_info searches
    ''' the author for STR_ORG_TEXT to tell which side a comment holds.
    ''' </summary>
    Private STR_ORG_TEXT As String = "Original"
    Private STR_TRS_TEXT As String = "Translation"


    ''' <summary>
    ''' 選択範囲を返す
    ''' </summary>
    ''' <param name="include_hidden_text"></param>
    ''' <returns></returns>
    Public Function get_range_selected(Optional ByVal include_hidden_text As Boolean = True) As Word.Range
        ' Any exception while reading the selection is swallowed and Nothing returned;
        ' include_hidden_text is not used.
        Try
            Return APP_WD.Selection.Range
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 選択テキストの時はそのテキストを返す
    ''' </summary>
    ''' <param name="include_hidden_text"></param>
    ''' <returns></returns>
    Public Function get_selected_text(Optional ByVal include_hidden_text As Boolean = True) As String
        Dim rng As Word.Range = get_range_selected()
        ' A missing selection gives Nothing rather than "", and is_selected_text treats both as no
        ' selection.
        If IsNothing(rng) Then Return Nothing
        Return rng.Text
    End Function

    ''' <summary>
    ''' オフセットから範囲を返す
    ''' </summary>
    ''' <param name="ind_start"></param>
    ''' <param name="ind_end"></param>
    ''' <param name="include_hidden_text"></param>
    ''' <returns></returns>
    Public Function get_range(ByVal ind_start As Integer, Optional ByVal ind_end As Integer = -1, Optional ByVal include_hidden_text As Boolean = True) As Word.Range
        ' An omitted or negative end gives a collapsed range, e.g. get_range(10) covers 10..10.
        If ind_end < 0 Then ind_end = ind_start
        Dim rng As Word.Range = Nothing
        Try
            rng = get_range_doc()
            rng.Start = ind_start
            rng.End = ind_end
        Catch ex As System.Runtime.InteropServices.COMException
            Dim doc As Document = APP_WD.ActiveDocument
            Dim len_doc As Long = doc.Range.Text.Length
            If ind_start >= len_doc Then ind_start = len_doc
            If ind_end >= len_doc Then ind_end = len_doc
            rng = APP_WD.ActiveDocument.Range(ind_start, ind_end)
        End Try
        Return rng
    End Function

    Public Function get_range_doc(Optional ByVal include_hidden_text As Boolean = True) As Word.Range
        Dim rng As Word.Range = APP_WD.ActiveDocument.Range()
        ' The whole-document range counts hidden text by default, so get_range offsets include
        ' hidden characters.
        rng.TextRetrievalMode.IncludeHiddenText = include_hidden_text
        Return rng
    End Function


    ''' <summary>
    ''' Puts the Find into a plain forward, unformatted search with empty text and replacement and
    ''' every match option off; rotate chooses between continuing past the document end and stopping
    ''' there.
    ''' </summary>
    Public Sub initialize_find(Optional ByVal fnd As Microsoft.Office.Interop.Word.Find = Nothing, Optional ByVal rotate As Boolean = True)
        With fnd
            .ClearFormatting()
            .ClearAllFuzzyOptions()
            .Text = ""
            .Replacement.Text = ""
            .Wrap = If(rotate, WdFindWrap.wdFindContinue, WdFindWrap.wdFindStop)
            .Forward = True
            .Format = False
            .MatchAllWordForms = False
            .MatchByte = False
            .MatchCase = False
            .MatchControl = False
            .MatchFuzzy = False
            .MatchSoundsLike = False
            .MatchWholeWord = False
            .MatchWildcards = False
        End With
    End Sub
    ''' <summary>
    ''' rngのテキストを返す
    ''' </summary>
    ''' <param name="rng"></param>
    ''' <returns></returns>
    Public Function get_range_text(ByVal rng As Word.Range) As String
        ' Nothing, empty and whitespace-only text all give "", so callers never receive Nothing.
        If IsNothing(rng) OrElse String.IsNullOrWhiteSpace(rng.Text) Then Return ""
        Return rng.Text
    End Function

    ''' <summary>
    ''' TexTraコメントと原文,訳文を取得する
    ''' </summary>
    Public Function get_list_text_info() As List(Of TextInfo)
        ' Only comments whose author contains APP_NAME are used. The comment body and its anchored
        ' scope are passed in swapped order, so the first argument is always the original: the
        ' body for an Original comment, the document text otherwise.
        Dim lst As New List(Of TextInfo)
        Dim doc As Document = APP_WD.ActiveDocument
        For Each cmt As Microsoft.Office.Interop.Word.Comment In doc.Comments
            Dim author As String = cmt.Author
            If author.Contains(APP_NAME) Then
                If author.Contains(STR_ORG_TEXT) Then
                    lst.Add(New TextInfo(cmt.Range.Text, cmt.Scope.Text))
                Else
                    lst.Add(New TextInfo(cmt.Scope.Text, cmt.Range.Text))
                End If
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' list_text_infoから指定の言語のテキストをすべて返す
    ''' </summary>
    ''' <param name="list_text_info"></param>
    ''' <param name="target"></param>
    Public Sub output_対訳(ByVal list_text_info As List(Of TextInfo), ByVal target As 出力対象)
        ' Every text ends with CHAR_RETURN, so each becomes its own paragraph; in 両方 each pair
        ' gets one more CHAR_RETURN, leaving a blank paragraph between pairs.
        Dim sb As New Text.StringBuilder
        Select Case target
            Case 出力対象.原文
                For Each tii As TextInfo In list_text_info
                    sb.Append(tii.text_org + CHAR_RETURN)
                Next
            Case 出力対象.訳文
                For Each tii As TextInfo In list_text_info
                    sb.Append(tii.text_trans + CHAR_RETURN)
                Next
            Case 出力対象.両方
                For Each tii As TextInfo In list_text_info
                    sb.Append(tii.text_org + CHAR_RETURN)
                    sb.Append(tii.text_trans + CHAR_RETURN + CHAR_RETURN)
                Next
        End Select
        'クリップボードを使うと時間がかかるため新規文書を作成し, そこにテキストをコピーする
        APP_WD.Documents.Add.Range.Text = sb.ToString()
    End Sub


    ''' <summary>
    ''' Grows a collapsed range forward, then back, one character per step, asking Word for the page
    ''' number each time, so the cost grows with page length.
    ''' </summary>
    Public Function get_page_range(ByVal rng_target As Word.Range) As Word.Range
        Dim rng As Word.Range = get_range(rng_target.Start)
        ' The page is taken from the start of the target range, where both walks begin.
        Dim ind_page As Integer = CInt(rng.Information(WdInformation.wdActiveEndPageNumber))
        ' MoveEnd returns the count of units moved, so 0 at the document end stops the loop; a
        ' character landing on the next page is taken back, leaving End at the page's last
        ' character.
        While rng.MoveEnd(WdUnits.wdCharacter, 1) = 1
            Cursor.Current = Cursors.WaitCursor
            If rng.Information(WdInformation.wdActiveEndPageNumber) <> ind_page Then
                rng.MoveEnd(WdUnits.wdCharacter, -1)
                Exit While
            End If
        End While
        rng.Start = rng.End
        Dim rng_bt As Word.Range = get_range(rng_target.Start)
        ' The collapsed point moves back one character per step; 0 at the document start ends the
        ' loop, and on a page change it steps forward again to the page's first character.
        While rng_bt.MoveEnd(WdUnits.wdCharacter, -1) = -1
            Cursor.Current = Cursors.WaitCursor
            If rng_bt.Information(WdInformation.wdActiveEndPageNumber) <> ind_page Then
                rng_bt.MoveStart(WdUnits.wdCharacter, 1)
                Exit While
            End If
        End While
        ' E.g. a target starting at 620 on a page holding offsets 500 up to 1000 yields 500..1000.
        Return get_range(rng_bt.Start, rng.End)
    End Function

    ''' <summary>
    ''' テキストから特殊文字を除去する
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <returns></returns>
    Public Function remove_special_character(ByVal txt As String) As String
        ' Word puts these control characters in range text as placeholders, such as footnote
        ' reference marks, so they are dropped before the chunk is sent.
        txt = Replace(txt, Chr(2), "")
        txt = Replace(txt, Chr(1), "")
        Return trim(txt)
    End Function

    
#Region "Translate"
    '翻訳
#Region "翻訳"
    ''' <summary>
    ''' 翻訳
    ''' </summary>
    ''' <param name="target"></param>
    Public Sub 翻訳(ByVal target As Integer)
        ' Any other target value leaves rng_target Nothing.
        Cursor.Current = Cursors.WaitCursor
        Dim rng_target As Word.Range = Nothing
        Select Case target
            Case 対象.選択部分
                rng_target = get_range_selected()
            Case 対象.選択含むページ
                rng_target = get_page_range(get_range_selected())
            Case 対象.全体
                rng_target = get_range_doc()
        End Select

        Cursor.Current = Cursors.WaitCursor
        ' rng is a one-character window sliding over the target, and ind_org marks where the
        ' current chunk began.
        Dim rng As Word.Range = get_range(rng_target.Start)
        rng.MoveEnd(WdUnits.wdCharacter, 1)
        Dim ind_org As Integer = rng_target.Start
        Dim lang_org As Language = CType(My.Settings.lang_org, Language)
        Dim lang_trs As Language = CType(My.Settings.lang_trans, Language)
        Dim doc As Document = APP_WD.ActiveDocument

        Do
            Cursor.Current = Cursors.WaitCursor
            ' E.g. with ind_org 0 and a return at 12 (window 12..13), the chunk is 0..12; a window
            ' running past the target end also closes the last chunk.
            If LIST_RETURN_CHAR.Contains(rng.Text) OrElse rng.InlineShapes.Count > 0 OrElse rng.End > rng_target.End Then
                Dim rng_text As Word.Range = get_range(ind_org, rng.End - 1)
                Dim txt_org As String = trim(rng_text.Text)
                txt_org = Replace(txt_org, CHAR_RETURN, vbLf)
                txt_org = remove_special_character(txt_org)
                Dim ind_後処理_org As Integer = rng_text.End

                ' Whitespace-only chunks get no translation or comment, but the walk still moves
                ' past them.
                If Not String.IsNullOrWhiteSpace(txt_org) Then
                    ' Footnote texts are collected before the chunk text is overwritten.
                    Dim list_fn As New List(Of String)
                    For Each fn As Footnote In rng_text.Footnotes
                        list_fn.Add(fn.Range.Text)
                    Next

                    '翻訳する
                    Dim txt_org2 As String = Nothing
                    Dim txt_trs2 As String = Nothing
                    ' False ends the whole run at once, so chunks already done stay changed and
                    ' the table of contents update is skipped.
                    If Not translate_sentences_翻訳補正(txt_org, CStr(lang_org), CStr(lang_trs), txt_org2, txt_trs2) Then Exit Sub
                    Dim コメントに原文 As Boolean = My.Settings.原文をコメントに出力
                    ' The original-in-comment setting wins: with both on, the text is replaced and
                    ' the original goes to a comment; with only コメントに訳文, the document keeps the
                    ' original and the translation becomes the comment.
                    Dim コメントに訳文 As Boolean = My.Settings.翻訳_コメントに訳文 AndAlso Not コメントに原文
                    Try
                        ' Where the text stays, its footnotes stay too, and no translated ones are
                        ' added beside them.
                        '目次内は処理しない
                        If is_in_Mokuji(rng_text, doc) Then list_fn.Clear() : GoTo PASS_目次内
                        '訳文を挿入
                        If Not コメントに訳文 Then rng_text.Text = txt_trs2 Else list_fn.Clear()
                        Dim コメント As Comment = Nothing
                        If コメントに原文 Then 'コメントに原文を挿入
                            コメント = doc.Comments.Add(rng_text, txt_org2)
                        ElseIf コメントに訳文 Then 'コメントに訳文を挿入
                            コメント = doc.Comments.Add(rng_text, txt_trs2)
                        End If
                        ' The author ends in " Translation" or " Original", the form
                        ' get_list_text_info parses back.
                        If Not IsNothing(コメント) Then
                            コメント.Author = APP_NAME + " " + If(コメントに訳文, STR_TRS_TEXT, STR_ORG_TEXT)
                        End If
                    Catch ex As Exception
                    End Try
PASS_目次内:
                    ' Re-read because the replaced text may differ in length, e.g. 40 characters
                    ' replaced by 25 moves the end back by 15; errors while writing were swallowed
                    ' above, and the walk goes on from here.
                    ind_後処理_org = rng_text.End
                    For Each fn_org As String In list_fn
                        ' Footnotes skip the before/after correction used for body text; each
                        ' added footnote advances the restart point by one for its reference mark.
                        If Not translate_sentences(fn_org, CStr(lang_org), CStr(lang_trs), txt_org2, txt_trs2) Then Exit Sub 'cancel
                        doc.Footnotes.Add(rng_text, Text:=txt_trs2)
                        ind_後処理_org += 1
                    Next
                End If
                ' The walk restarts from the chunk end, with the window shifted one character past
                ' the boundary; MoveStart returning 0 means no characters remain.
                rng = get_range(ind_後処理_org)
                '最後まで終わったら抜ける
                If rng.MoveStart(WdUnits.wdCharacter, 1) = 0 Then Exit Do
                rng.MoveEnd(WdUnits.wdCharacter, 1)
                ind_org = rng.Start
                If rng.Start >= rng_target.End Then Exit Do
            Else
                ' No boundary yet, so the window slides one character and the chunk grows.
                rng.MoveStart(WdUnits.wdCharacter, 1)
                rng.MoveEnd(WdUnits.wdCharacter, 1)
            End If
        Loop
        ' Refreshed after all edits, since entries inside the tables were left untouched by
        ' is_in_Mokuji during the walk.
        For Each toc As TableOfContents In doc.TablesOfContents
            toc.Update()
        Next
    End Sub

    ''' <summary>
    ''' 目次ないかどうか
    ''' </summary>
    ''' <param name="rng"></param>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Private Function is_in_Mokuji(ByVal rng As Word.Range, ByVal doc As Document) As Boolean
        ' Half-open overlap test: any shared character counts as inside.
        For Each toc As TableOfContents In doc.TablesOfContents
            Dim rng_目次 As Word.Range = toc.Range
            ' A range that only touches the table of contents, such as a heading right after it,
            ' is not inside it.
            If rng.Start < rng_目次.End AndAlso rng.End > rng_目次.Start Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Only the first response element is used, and txt_org2 takes the source text the server
    ''' returns rather than the text sent.
    ''' </summary>
    Private Function translate_sentences(ByVal txt_org As String, ByVal lang1 As String, ByVal lang2 As String, ByRef txt_org2 As String, ByRef txt_trs2 As String) As Boolean
        Dim api_res As ServerAccessor.APIResponseBean = Nothing
        Dim list_api_res As List(Of ServerAccessor.APIResponseBean) = ServerAccessor.get_auto_trans(txt_org, CInt(lang1), CInt(lang2), api_res)
        If api_res.is_error Then
            show_error_message_from_server(Nothing, My.Resources.mes_0110, api_res, Nothing, Nothing)
            Return False
        End If
        If is_empty(list_api_res) Then Return False
        Dim ati As AutoTransInfo = list_api_res(0).value
        txt_org2 = ati.text_source
        txt_trs2 = ati.text_translated
        Return True
    End Function

    ''' <summary>
    ''' txt_orgを翻訳し, txt_org2,txt_trs2にセットする
    ''' </summary>
    ''' <param name="txt_org"></param>
    ''' <param name="lang1"></param>
    ''' <param name="lang2"></param>
    ''' <param name="txt_org2"></param>
    ''' <param name="txt_trs2"></param>
    ''' <returns></returns>
    Private Function translate_sentences_翻訳補正(ByVal txt_org As String, ByVal lang1 As String, ByVal lang2 As String, ByRef txt_org2 As String, ByRef txt_trs2 As String) As Boolean
        ' The text is corrected before sending and its replaced form is translated; tri.text_trs
        ' must be set before do_翻訳補正_翻訳後, which builds the final translation, while txt_org2 gets
        ' tri.text_org.
        Dim tri As TranslationReplaceInfo = do_翻訳補正_翻訳前(txt_org, CInt(lang1), CInt(lang2))
        Dim api_res As ServerAccessor.APIResponseBean = Nothing
        Dim list_api_res As List(Of ServerAccessor.APIResponseBean) = ServerAccessor.get_auto_trans(tri.text_org_rep, CInt(lang1), CInt(lang2), api_res)
        If api_res.is_error Then
            show_error_message_from_server(Nothing, My.Resources.mes_0110, api_res, Nothing, Nothing)
            Return False
        End If
        If is_empty(list_api_res) Then Return False
        Dim ati As AutoTransInfo = list_api_res(0).value
        tri.text_trs = ati.text_translated
        txt_org2 = tri.text_org
        txt_trs2 = do_翻訳補正_翻訳後(tri)
        Return True
    End Function

#Region "for_request"
    ''' <summary>
    ''' False when the selection is missing or only whitespace, after showing mes_0112 if show_error
    ''' is set.
    ''' </summary>
    Public Function is_selected_text(Optional ByVal show_error As Boolean = True) As Boolean
        If String.IsNullOrWhiteSpace(get_selected_text(True)) Then
            If show_error Then MsgBox(My.Resources.mes_0112, MsgBoxStyle.Exclamation)
            Return False
        End If
        Return True
    End Function

#End Region

#End Region '翻訳
#End Region '翻訳

End Module
