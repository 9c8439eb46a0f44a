' Lets the user pick a PDF, runs a Java helper from the PDFBox folder through cmd.exe twice,
' rebuilds lines and paragraphs from the glyph boxes it reports, and writes the text into the
' selected Word range or onto the clipboard. The first run reads the access permission and page
' count, and the second writes text rows with coordinates into a temporary file. Button読込み_Click
' calls load_pdf_file, which runs check_pdf_security, extract_from_pdf and edit_extracted_pdf_info
' in that order. The later two use the page range that check_pdf_security stores in
' _pdf_page_start and _pdf_page_len. All steps and both output handlers reach the progress dialog
' through _form_progress_load_pdf, which exists only while load_pdf_file runs, and they check its
' cancel flag. The nested classes hold pages, glyph boxes, lines and paragraphs, sort them by
' position, and write them to XML and read them back using id references.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class FormPDF読込み
    '対象のPDF情報。
    Dim _path_pdf As String = Nothing

    '対象のPDFの言語
    Private Shared _lang As ModuleConstants.Language


    '進捗ダイアログ。
    Private _form_progress_load_pdf As FormProgress
    'PDFを分析したテキストファイルを元に読み込む場合True.
    Private _load_pdf_debug As Boolean = False

    'cmd.exeの出力内容。
    Private _cmd_output As New StringBuilder()
    'PDFのページ数。
    Private _pdf_page_len As Integer
    'PDFの分析をするページ開始番号。
    Private _pdf_page_start As Integer

    ''' <summary>
    ''' The process whose output the handlers accept. It is set after Start and before
    ''' BeginOutputReadLine, so each run's lines pass the sender check and lines raised by an
    ''' earlier process are dropped. Both handlers also append to the shared _cmd_output, which each
    ''' run clears before starting and again after reading it.
    ''' </summary>
    Private _process_read_pdf As Process

    ''' <summary>
    ''' The file dialog opens as soon as the form appears, so the rest of the form works on a chosen
    ''' path. The language radio and the spacing value are preloaded from the settings saved by the
    ''' last successful read.
    ''' </summary>
    Private Sub FormPDF読込み_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        LabelFilePath.Text = ""
        'ファイル選択をする。
        Dim dialog = New OpenFileDialog()
        dialog.Title = My.Resources.mes_1901
        dialog.Filter = My.Resources.mes_1902
        dialog.FilterIndex = 0

        '初期ディレクトリの設定。
        If Not String.IsNullOrWhiteSpace(My.Settings.PDF_path) Then
            ' Only the folder of the last saved PDF is reused. The file name is not preselected.
            dialog.InitialDirectory = Path.GetDirectoryName(My.Settings.PDF_path)
        End If

        ' Cancelling the dialog closes the form at once, and _path_pdf stays Nothing.
        If dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Close()
            Return
        End If
        _path_pdf = dialog.FileName
        LabelFilePath.Text = Path.GetFileName(_path_pdf)
        ToolTip.SetToolTip(LabelFilePath, _path_pdf)

        '設定ファイルから、現在の文書の言語が英語のような言語の場合、ラジオボタンを設定する。
        If ModuleConstants.need_space_like_english(My.Settings.lang_org) Then
            ' Only the EN button is set here. When the saved language does not need spaces, the
            ' radios keep the state the designer gave them.
            RadioButtonEN.Checked = True
        End If

        '設定ファイルから行間を取得して設定する。
        Numeric行間.Value = My.Settings.PDF_行間
    End Sub

    ''' <summary>
    ''' Builds one string from the pages. Paragraphs are joined with CRLF and pages with a form
    ''' feed. For example, a page with paragraphs "A" and "B" followed by a page with "C" gives "A"
    ''' CRLF "B" FF "C". For the clipboard, each form feed becomes a blank line.
    ''' </summary>
    Private Sub Button読込み_Click(sender As Object, e As EventArgs) Handles Button読込み.Click
        ' Stored in the shared field before loading, because get_text_from_list_line_info runs
        ' while paragraphs are built and reads it to decide whether lines are joined with a space
        ' or with nothing.
        _lang = If(RadioButtonJA.Checked, ModuleConstants.Language.ja, ModuleConstants.Language.en)

        Dim list_pdf_page_info As List(Of PDFPageInfo) = load_pdf_file(_path_pdf)
        ' Nothing covers a missing file, cancel, a permission refusal and a failed read. The form
        ' stays open and the settings are not saved, so the user can change options and press the
        ' button again.
        If IsNothing(list_pdf_page_info) Then
            Return
        End If
        Dim list_page_text = New List(Of String)
        For Each page_info In list_pdf_page_info
            Dim list = New List(Of String)
            For Each paragraph In page_info.list_paragraph_info
                list.Add(paragraph.text)
            Next
            list_page_text.Add(Join(list.ToArray, vbCrLf))
        Next
        ' An empty page list gives an empty string rather than a Join over nothing.
        Dim str_result As String = If(ModuleUtils.is_empty(list_page_text), "", Join(list_page_text.ToArray, vbFormFeed))
        If RadioOutputWord.Checked Then
            ' When no range comes back, nothing is written, but the settings are still saved and
            ' the form still closes.
            Dim range = ModuleWordDoc.get_range_selected(True)
            If Not IsNothing(range) Then
                range.Text = str_result
            End If
        Else
            '改ページで改行する。
            str_result = Replace(str_result, vbFormFeed, vbCrLf & vbCrLf)
            '上記以外かクリップボードに出力する。
            ' SetText refuses an empty text, so an empty result leaves the clipboard as it is.
            If str_result <> "" Then Clipboard.SetText(str_result)
        End If
        '入力内容を記録する。
        My.Settings.PDF_path = _path_pdf
        ' Reached only after a successful read, so a failed or cancelled read leaves the saved
        ' path and spacing untouched.
        My.Settings.PDF_行間 = Numeric行間.Value
        My.Settings.Save()


        Close()
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Drives the three steps and owns the progress dialog. Progress runs from 0, to 8 during the
    ''' permission check, to 33 at extraction, from 33 to 67 while the helper reports pages, and
    ''' from 67 to 100 while rows are parsed. The Finally block closes the dialog and clears the
    ''' field on every return and on exceptions, so no other method may keep using the dialog after
    ''' this returns.
    ''' </summary>
    Private Function load_pdf_file(path_pdf As String) As List(Of PDFPageInfo)
        If Not File.Exists(path_pdf) Then
            MsgBox(My.Resources.mes_0033 & vbCrLf & vbCrLf & path_pdf, MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        '進捗ダイアログ用フォーム。
        _form_progress_load_pdf = New FormProgress()
        Dim frm_progress = _form_progress_load_pdf
        frm_progress.ShowInTaskbar = True
        ' Shown with this form as its owner, before the first step reads the field, because every
        ' step dereferences _form_progress_load_pdf without a null check.
        frm_progress.show(Me)
        frm_progress.progress = 0
        Try
            'PDFがパスワードで制限がかかっていないか調べる。
            If Not check_pdf_security(path_pdf) Then
                ' A false result has already shown its own message or came from a cancel.
                Return Nothing
            End If

            'PDFからテキスト情報を取り出す。(取消がある。)
            Dim path_pdf_info As String = extract_from_pdf(path_pdf)
            ' Cancel is only noticed once the helper process has ended, either by itself or killed
            ' by p_OutputDataReceived.
            If frm_progress.cancel Then
                Return Nothing
            End If

            ' An empty path means ComSpec was missing, standard input could not be written, or the
            ' helper printed its security error marker.
            If String.IsNullOrWhiteSpace(path_pdf_info) Then
                '取り出せなかったのなら、終わる。
                frm_progress.show_message_on_dialog(My.Resources.mes_1903, MsgBoxStyle.Exclamation)
                Return Nothing
            End If

            '取り出したテキスト情報を整形する。
            Dim list_pdf_page_info As List(Of PDFPageInfo) = edit_extracted_pdf_info(path_pdf_info, path_pdf)
            ' Nothing here means the output file was missing or the user cancelled during parsing.
            If IsNothing(list_pdf_page_info) OrElse frm_progress.cancel Then
                Return Nothing
            End If
            Return list_pdf_page_info
        Finally
            frm_progress.close_progress_form()
            _form_progress_load_pdf = Nothing
        End Try

    End Function


    ''' <summary>
    ''' 取り出したテキスト情報を編集する。
    ''' </summary>
    Private Function edit_extracted_pdf_info(path_pdf_info As String, path_pdf As String) As List(Of PDFPageInfo)
        ' Parses the helper's tab-separated rows. The first cell of a row decides its kind: a
        ' "PageNum:" row starts a page and a "Text:" row adds a glyph box to the current page.
        ' Each page's boxes are then grouped into lines by make_line_info and into paragraphs by
        ' make_paragraph_info.
        If Not File.Exists(path_pdf_info) Then
            MsgBox(My.Resources.mes_0033, MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        '進捗ダイアログ用フォーム。
        Dim frm_progress = _form_progress_load_pdf
        ' 67 marks the start of the last third of the progress scale, which this method fills.
        frm_progress.progress = 67
        frm_progress.title = My.Resources.mes_1904


        Dim texts_pdf_info As String
        ' A StreamReader built without an encoding reads UTF-8, or whatever a byte order mark
        ' says.
        Using reader As New StreamReader(path_pdf_info)
            texts_pdf_info = reader.ReadToEnd()
        End Using

        '1行ごとに読みこみ,分離文字で分ける。
        Dim list_tsv_info As List(Of String()) = ModuleText.get_tsv_unescaped(texts_pdf_info)

        Dim list_page_info = New List(Of PDFPageInfo)
        ' Keyed by the page object itself, so each page keeps its own box list until lines are
        ' built.
        Dim dic_page_info = New Dictionary(Of PDFPageInfo, List(Of TextCordinateInfo))
        ' Text rows that come before the first PageNum row are collected in this starting list,
        ' which no page owns, so they are never used.
        Dim list_text_info = New List(Of TextCordinateInfo)
        Dim page_info As PDFPageInfo = Nothing
        Dim page_total As Integer = _pdf_page_len
        Dim page_start As Integer = _pdf_page_start
        ' Not reset when a new page starts, so an empty box at the top of a page is placed after
        ' the last box of the previous page.
        Dim text_pre As TextCordinateInfo = Nothing
        For Each line In list_tsv_info
            ' IndexOf matches the marker anywhere in the first cell, not only at its start.
            If line(0).IndexOf("PageNum:") >= 0 Then
                '新しいページの開始。
                page_info = New PDFPageInfo(line)
                list_page_info.Add(page_info)
                list_text_info = New List(Of TextCordinateInfo)
                dic_page_info(page_info) = list_text_info
                Dim page_num = page_info.page_num
                ' Example: start page 1, 10 pages, page 4 gives (2 + 4/10) / 3 * 100 = 80.
                frm_progress.progress = (2 + (page_num - page_start + 1) / page_total) / 3 * 100
                frm_progress.title = ModuleUtils.get_message(1905, (page_num - page_start + 1).ToString(), page_total.ToString())
                frm_progress.add_log(ModuleUtils.get_message(1906, (ModuleUtils.StrConv(page_num.ToString(), VbStrConv.Wide))))
                ' A cancel during parsing returns Nothing, which load_pdf_file passes on.
                If frm_progress.cancel Then
                    Return Nothing
                End If
            ElseIf line(0).IndexOf("Text:") >= 0 Then
                ' The empty Catch drops just the row that failed, for example one with fewer than
                ' six cells or a value that does not convert to a number.
                Try
                    Dim text_info As New TextCordinateInfo(line)
                    Dim rect = text_info.rect
                    ' A row with only the text cell keeps a default rectangle, which counts as
                    ' empty here. Example: a previous box at x 100 with width 10 puts this box at
                    ' x 110 with width 10, the same top and height, and the same font size. It
                    ' then becomes text_pre, so a run of such boxes steps right by 10 each time.
                    If rect.IsEmpty Then
                        If Not IsNothing(text_pre) Then
                            '空文字なら、一つ前の文字の幅に右に移して幅を広げる。
                            Dim rect_pre = text_pre.rect()
                            rect_pre = New RectangleF(rect_pre.Left + rect_pre.Width, rect_pre.Top, rect_pre.Width, rect_pre.Height)
                            text_info.rect = rect_pre
                            text_info.font_size = text_pre.font_size
                        Else
                            '幅のない行を取得してしまった場合は、スキップする。
                            Continue For
                        End If
                    End If
                    ' Boxes are kept in file order here. Sorting happens in make_line_info.
                    list_text_info.Add(text_info)
                    text_pre = text_info
                Catch ex As Exception

                End Try
            End If
        Next

        '1行の文字情報を段落ごとにまとめる。
        Dim is_horizontal = RadioButton横書き.Checked
        ' The orientation is read from the radio once, and each page is grouped on its own.
        For Each page_info In list_page_info
            Dim list_line = make_line_info(dic_page_info.Item(page_info), is_horizontal)
            Dim list_paragraph_info = make_paragraph_info(list_line, is_horizontal)
            page_info.list_paragraph_info = list_paragraph_info
        Next
        Return list_page_info
    End Function

    ''' <summary>
    ''' Groups glyph boxes into lines. A copy of the boxes is sorted, each box is then either
    ''' appended to the current line or starts a new one, blank boxes are trimmed from both ends of
    ''' each line, lines with no text are dropped, and the rest are sorted.
    ''' </summary>
    Private Function make_line_info(list_text_info As List(Of TextCordinateInfo), is_horizontal As Boolean) As List(Of LineTextInfo)
        Dim list_line_info = New List(Of LineTextInfo)
        If ModuleUtils.is_empty(list_text_info) Then
            Return list_line_info
        End If

        'ソートする。
        Dim list_text_sorted = New List(Of TextCordinateInfo)(list_text_info)
        ' Sorting a copy leaves the page's own box list in file order.
        list_text_sorted.Sort(New TextCordinateComparer(is_horizontal))

        '同じ行情報をまとめる。
        Dim line_info_pre = New LineTextInfo With {.is_horizontal = is_horizontal}
        ' The first sorted box opens the first line even when its text is empty, because the
        ' empty-text skip below applies only to later boxes. The trimming pass removes it again.
        line_info_pre.list_text_info.Add(list_text_sorted(0))
        list_line_info.Add(line_info_pre)
        For Each text_info In list_text_sorted.GetRange(1, list_text_sorted.Count - 1)
            If text_info.text = "" Then
                Continue For
            End If
            ' The line rectangle is recomputed from all its boxes on each pass, with averaged top
            ' and bottom for horizontal text, so it shifts as boxes are added.
            Dim rect_pre = line_info_pre.rect
            Dim rect = text_info.rect()
            ' A horizontal box joins the line when it overlaps the line vertically with half a
            ' line height of slack, its left edge is at most one font size past the line's right
            ' edge, and it reaches beyond that edge. Example: line top 100, bottom 112, right 200,
            ' and a box with top 101, bottom 113, left 205, right 215 and font 10. Then 101 <=
            ' 118, 113 >= 94, 195 <= 200 and 200 <= 215, so it joins. With left 215 instead, 205 >
            ' 200 and a new line starts. Vertical text mirrors this with the axes swapped.
            If is_horizontal AndAlso Not (rect.Top <= rect_pre.Bottom + rect_pre.Height * 0.5 AndAlso
                 rect.Bottom >= rect_pre.Top - rect_pre.Height * 0.5 AndAlso
                 rect.Left - text_info.font_size <= rect_pre.Right AndAlso rect_pre.Right <= rect.Right) OrElse
                Not is_horizontal AndAlso Not (rect.Left <= rect_pre.Right + rect_pre.Width * 0.5 AndAlso
                 rect.Right >= rect_pre.Left - rect_pre.Width * 0.5 AndAlso
                 rect.Top - text_info.font_size <= rect_pre.Bottom AndAlso rect_pre.Bottom <= rect.Bottom) Then
                '別の行なら新しい行情報を作る。
                line_info_pre = New LineTextInfo With {.is_horizontal = is_horizontal}
                list_line_info.Add(line_info_pre)
            End If
            line_info_pre.list_text_info.Add(text_info)
        Next

        'まとめた文字のリストに余分に含まれてしまう空白のテキスト情報を取り除く。
        For Each line_info In list_line_info
            ' Whitespace boxes can land at either end when spacing glyphs sort beside real ones.
            ' They are removed so that line rectangles and texts start and end on visible
            ' characters.
            Dim list_text As List(Of TextCordinateInfo) = line_info.list_text_info
            While list_text.Count > 0
                If String.IsNullOrWhiteSpace(list_text(0).text) Then
                    list_text.RemoveAt(0)
                Else
                    Exit While
                End If
            End While
            While list_text.Count > 0
                If String.IsNullOrWhiteSpace(list_text.Last.text) Then
                    list_text.Remove(list_text.Last)
                Else
                    Exit While
                End If
            End While
        Next

        '空の行を取り除く。
        Dim list_line_info_org = New List(Of LineTextInfo)
        ' A line whose trimmed text is blank is dropped. This also removes lines emptied by the
        ' trimming above.
        For Each line In list_line_info
            If Not String.IsNullOrWhiteSpace(ModuleText.trim(line.text)) Then
                list_line_info_org.Add(line)
            End If
        Next

        'ソートする。
        list_line_info_org.Sort(New LineTextLocationComparer())
        ' The comparer in the sort just above is built with its default, which is the vertical
        ' branch. make_paragraph_info sorts again with the orientation it is given.
        Return list_line_info_org
    End Function
    ''' <summary>
    ''' Runs the helper's permission checker and parses its console output. On success it stores the
    ''' page range used by both later steps. It returns False after showing a message, on a refusal,
    ''' on a missing page count, on a bad start page, or on cancel. With more than 100 pages the
    ''' user picks a start page and at most 100 pages are read.
    ''' </summary>
    Private Function check_pdf_security(path_pdf As String) As Boolean
        '現在のカーソル。
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim process_pdf As Process = New Process()

        'ProcessStartInfoオブジェクトを作成する
        'ComSpec(cmd.exe)のパスを取得。
        Dim com_spec As String = System.Environment.GetEnvironmentVariable("ComSpec")
        ' Both helper runs need ComSpec to start cmd.exe. This text is written directly in the
        ' code rather than in the resources.
        If String.IsNullOrWhiteSpace(com_spec) Then
            MsgBox("環境変数「ComSpec」にcmd.exeのパスを設定してください。", MsgBoxStyle.Exclamation)
            Return False
        End If

        '進捗ダイアログ。
        Dim frm_progress = _form_progress_load_pdf
        ' The dialog must already exist, because this step runs inside load_pdf_file.
        frm_progress.progress = 8
        frm_progress.title = My.Resources.mes_1907
        frm_progress.add_log(My.Resources.mes_1908)

        process_pdf.StartInfo.FileName = com_spec

        'UseShellExecuteをfalseにする
        process_pdf.StartInfo.UseShellExecute = False

        '標準出力をリダイレクトする始める
        process_pdf.StartInfo.RedirectStandardOutput = True
        ' Standard input is redirected so the commands can be typed into cmd after it starts.
        process_pdf.StartInfo.RedirectStandardInput = True
        '' ウィンドウを表示しないようにする
        process_pdf.StartInfo.CreateNoWindow = True
        'PDFのパスはコマンドに埋め込まず、環境変数で渡す。
        process_pdf.StartInfo.EnvironmentVariables("PDF_READER_INPUT") = path_pdf

        Dim path_exe As String = ModuleConstants.PATH_EXE
        Dim output_file As String = (System.IO.Path.GetTempFileName() & ".txt")

        ' Output lines arrive on a thread of the process class, not the UI thread, and are
        ' appended to _cmd_output.
        AddHandler process_pdf.OutputDataReceived, AddressOf p_OutputDataReceived_security_check

        'コマンドの出力を読み取る。
        _cmd_output.Clear()

        ' _cmd_output was cleared just above, so only this run's lines are parsed.
        process_pdf.Start()

        _process_read_pdf = process_pdf
        process_pdf.BeginOutputReadLine()

        ' The commands are written line by line as if typed into cmd.
        Dim sw As StreamWriter = process_pdf.StandardInput
        If sw.BaseStream.CanWrite Then
            '拡張機能ができるjava処理を行う。
            sw.WriteLine("cd """ & path_exe & "PDFBox\""")
            ' The class path is relative to the helper folder, which is why the cd comes first.
            ' The PDF path is taken from the child's environment variable, set on StartInfo, and
            ' cmd expands it inside quotes, so spaces in the path stay in one argument.
            sw.WriteLine("java -cp "".\lib\*;"" PDFReader.PDFSecurtyChecker ""%PDF_READER_INPUT%""")
            '終わったことを通知しないと終わらない。
            sw.WriteLine("exit")
        Else
            MsgBox(My.Resources.mes_1913, MsgBoxStyle.Exclamation)
            Return False
        End If

        '終了を待ち合わせる。
        process_pdf.WaitForExit()

        'プロセスを閉じる。
        process_pdf.Close()

        'コマンドの出力を取得する。
        Dim cmd_output = _cmd_output.ToString()
        ' With asynchronous reading, the parameterless WaitForExit returns only after redirected
        ' output has been handed to the handler, so the buffer is complete when it is read here.
        _cmd_output.Clear()

        ' A cancel pressed during the check is honoured only now, after the process has ended.
        If frm_progress.cancel Then
            Return False
        End If

        ' In Multiline mode $ stops before the \n of each appended CRLF, so the capture can still
        ' end with \r. The value is trimmed and lower-cased before it is compared with "true".
        Dim match = Regex.Match(cmd_output, "Access permission >> (.*?)$", RegexOptions.Multiline)
        If Not match.Success Then
            ' A missing permission line counts as no restriction and returns True at once, before
            ' the page count checks below.
            Return True
        End If
        Dim all_ok As Boolean = (ModuleUtils.StrConv(ModuleText.trim(match.Groups(1).Value), VbStrConv.Lowercase) = "true")
        If Not all_ok Then
            frm_progress.show_message_on_dialog(My.Resources.mes_1909, MsgBoxStyle.Exclamation)
            Return False
        End If

        ' The page count is required. Without it the helper's output cannot set the range, so the
        ' read stops.
        match = Regex.Match(cmd_output, "Page Count: >> (\d+)")
        If Not match.Success Then
            MsgBox(My.Resources.mes_1910, MsgBoxStyle.Critical)
            Return False
        End If
        Dim page_count As Integer = CInt(match.Groups(1).Value)

        Dim page_start As Integer = 1
        ' Example: 250 pages and the user enters 120, so reading starts at page 120 with a length
        ' of 100. With 80 pages no prompt appears, and the range is pages 1 to 80.
        If page_count > 100 Then
            frm_progress.hide_temporary()
            ' The progress dialog is hidden so it does not cover the prompt. InputBox returns an
            ' empty string on Cancel, which leads to the return below.
            Dim result = InputBox(ModuleUtils.get_message(1911, page_count.ToString), "", page_start)
            Dim msg_err As String = My.Resources.mes_0034
            If String.IsNullOrWhiteSpace(result) Then
                Return False
            End If

            ' Only digits are accepted, so a sign, a space or a decimal point is refused before
            ' the number is used.
            Dim reg As Regex = New Regex("^\d+$")
            If Not reg.IsMatch(result) Then
                MsgBox(msg_err, MsgBoxStyle.Exclamation)
                Return False
            End If
            ' The digit string is compared with numbers through late conversion. "0" and anything
            ' above the page count show the error message.
            If Not (1 <= result AndAlso result <= page_count) Then
                MsgBox(msg_err, MsgBoxStyle.Exclamation)
                Return False
            End If
            ' The string converts implicitly to Integer here. The length is capped at 100 whatever
            ' the start page is.
            page_start = result
            page_count = 100
            frm_progress.show_again()
        End If


        ' These two fields are read later by extract_from_pdf, p_OutputDataReceived and
        ' edit_extracted_pdf_info.
        _pdf_page_start = page_start
        _pdf_page_len = page_count
        Return True
    End Function

    ''' <summary>
    ''' Lines are collected from the current run's process, also those read after it has exited. A
    ''' Nothing line from e.Data is stored as an empty line.
    ''' </summary>
    Private Sub p_OutputDataReceived_security_check(sender As Object, e As DataReceivedEventArgs)
        If sender IsNot _process_read_pdf Then
            Return
        End If
        ' Lines are kept for the Regex checks in check_pdf_security, which run after the process
        ' ends.
        Dim message As String = If(e.Data, "")
        _cmd_output.Append(message & vbCrLf)
    End Sub


    ''' <summary>
    ''' Runs the helper's reader over the chosen page range. It writes glyph rows to a new temporary
    ''' path and returns that path. It returns Nothing when ComSpec is missing, standard input
    ''' cannot be written, the user cancels, or the output contains the security error marker. It
    ''' must run after check_pdf_security, which sets the range.
    ''' </summary>
    Private Function extract_from_pdf(path_pdf As String) As String
        '現在のカーソル。
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim process_pdf As Process = New Process()

        'ProcessStartInfoオブジェクトを作成する
        'ComSpec(cmd.exe)のパスを取得。
        Dim com_spec As String = System.Environment.GetEnvironmentVariable("ComSpec")
        If String.IsNullOrWhiteSpace(com_spec) Then
            MsgBox("環境変数「ComSpec」にcmd.exeのパスを設定してください。", MsgBoxStyle.Exclamation)
            Return Nothing

        End If

        '進捗ダイアログ。
        Dim frm_progress = _form_progress_load_pdf
        ' Per-page progress between 33 and 67 is set by p_OutputDataReceived while the helper
        ' runs.
        frm_progress.progress = 33
        frm_progress.title = My.Resources.mes_1907
        frm_progress.add_log(My.Resources.mes_1912)

        process_pdf.StartInfo.FileName = com_spec

        'UseShellExecuteをfalseにする
        process_pdf.StartInfo.UseShellExecute = False

        '標準出力をリダイレクトする始める
        process_pdf.StartInfo.RedirectStandardOutput = True
        process_pdf.StartInfo.RedirectStandardInput = True
        '' ウィンドウを表示しないようにする
        process_pdf.StartInfo.CreateNoWindow = True
        'PDFのパスはコマンドに埋め込まず、環境変数で渡す。
        process_pdf.StartInfo.EnvironmentVariables("PDF_READER_INPUT") = path_pdf

        Dim path_exe As String = ModuleConstants.PATH_EXE
        ' Path.GetTempFileName creates an empty file under the name it returns, so the helper
        ' writes to a different path with ".txt" added.
        Dim output_file As String = (System.IO.Path.GetTempFileName() & ".txt")

        AddHandler process_pdf.OutputDataReceived, AddressOf p_OutputDataReceived

        'コマンドの出力を読み取る。
        _cmd_output.Clear()

        process_pdf.Start()

        ' Set before output reading begins, so the handler's sender check matches this run.
        _process_read_pdf = process_pdf
        process_pdf.BeginOutputReadLine()

        Dim sw As StreamWriter = process_pdf.StandardInput

        Dim start_page As String = _pdf_page_start.ToString()
        Dim page_len As String = _pdf_page_len.ToString()
        ' In this file the flag only shortens the run to a single page. The Integer 1 becomes the
        ' string "1".
        If _load_pdf_debug Then
            page_len = 1
        End If

        If sw.BaseStream.CanWrite Then
            '拡張機能ができるjava処理を行う。
            sw.WriteLine("cd """ & path_exe & "PDFBox\""")
            ' Arguments in order: input PDF, output file, first page, page count.
            sw.WriteLine("java -cp "".\lib\*;"" PDFReader.PDFReader ""%PDF_READER_INPUT%"" """ + output_file + """ " + start_page + " " + page_len)
            '終わったことを通知しないと終わらない。
            sw.WriteLine("exit")
        Else
            MsgBox(My.Resources.mes_1913, MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        '終了を待ち合わせる。
        process_pdf.WaitForExit()

        'プロセスを閉じる。
        process_pdf.Close()

        'コマンドの出力を取得する。
        Dim cmd_output = _cmd_output.ToString()
        _cmd_output.Clear()

        ' A cancel can also have killed the process early. In either case the output file is not
        ' returned.
        If frm_progress.cancel Then
            Return Nothing
        End If

        ' The marker is searched anywhere in the collected output, including lines read after the
        ' process exited.
        If cmd_output.Contains("PDF Open Security Error") Then
            MsgBox(My.Resources.mes_1914, MsgBoxStyle.Exclamation)
            Return Nothing
        End If
        ' The file is not checked here. edit_extracted_pdf_info tests that it exists before
        ' reading it.
        Return output_file
    End Function

    ''' <summary>
    ''' Collects the reader's output and turns "PageNum: n" lines into progress updates. When the
    ''' dialog's cancel flag is set it kills the cmd process and stops updating. It runs off the UI
    ''' thread while load_pdf_file waits in WaitForExit.
    ''' </summary>
    Private Sub p_OutputDataReceived(sender As Object, e As DataReceivedEventArgs)
        Dim process = _process_read_pdf
        ' Lines read after the process has exited still count: the last ones may carry the error
        ' marker.
        If sender IsNot process Then
            Return
        End If

        ' A Nothing line from e.Data is stored as an empty line.
        Dim message As String = If(e.Data, "")
        _cmd_output.Append(message & vbCrLf)

        'ページ番号を取り出す。
        Dim match As Match = Regex.Match(message, "PageNum: (\d+)")

        Dim frm = _form_progress_load_pdf
        ' HasExited is checked first so that a process which has already ended is not killed.
        If frm.cancel Then
            If Not process.HasExited Then process.Kill()
            Return
        End If

        With frm
            If match.Success Then
                Dim page_num As Integer = CInt(match.Groups(1).Value)

                '進捗を設定。
                Dim page_now As Integer = page_num - _pdf_page_start + 1
                Dim page_total As Integer = _pdf_page_len
                ' Example: start 1, 10 pages, page 5 gives page_now 5 and (1 + 5/10) / 3 * 100 =
                ' 50. Page numbers are absolute, so the start page is subtracted first.
                .progress = (1 + page_now / page_total) / 3.0 * 100
                .title = ModuleUtils.get_message(1915, page_now.ToString(), page_total.ToString())
                .add_log(ModuleUtils.get_message(1916, page_num.ToString()))
            End If
        End With
    End Sub

    ''' <summary>
    ''' 登録したはずの段落情報を作る。
    ''' </summary>
    Public Function make_paragraph_info(list_line_info As List(Of LineTextInfo), Optional is_horizontal As Boolean = True) As List(Of ParagraphTextInfo)
        ' Groups lines into paragraphs. Lines are visited in position order. Each unused line
        ' opens a paragraph, which then repeatedly takes the best remaining line that
        ' is_same_paragraph accepts, until none qualifies or a taken line ends the paragraph.
        ' Every input line ends up in exactly one paragraph. The cached text of each paragraph is
        ' filled at the end.
        Dim list_paragraph_info = New List(Of ParagraphTextInfo)
        If ModuleUtils.is_empty(list_line_info) Then
            Return list_paragraph_info
        End If

        Dim l_info_sorted = New List(Of LineTextInfo)(list_line_info)
        ' The sorted copy decides which line opens each paragraph. remain_list_line_info tracks
        ' which lines are still free.
        l_info_sorted.Sort(New LineTextLocationComparer(is_horizontal))

        'ここは、段落をしっかり作る。
        Dim remain_list_line_info = New List(Of LineTextInfo)(list_line_info)
        If ModuleUtils.is_empty(list_line_info) Then
            Return list_paragraph_info
        End If
        ' Each line's orientation is set to match, since its rect property depends on it.
        For Each l_info In l_info_sorted
            '縦書き、横書きかをセットする。
            l_info.is_horizontal = is_horizontal

            ' Lines already taken by an earlier paragraph are skipped, so none is used twice.
            If Not remain_list_line_info.Contains(l_info) Then
                Continue For
            End If
            Dim p_info = New ParagraphTextInfo()
            list_paragraph_info.Add(p_info)
            p_info.list_line_text_info.Add(l_info)
            remain_list_line_info.Remove(l_info)

            '行間の幅を計算するための一番左の変更。
            Dim l_info0 = l_info.list_text_info(0)
            Dim line_width As Double = l_info0.rect().Width()

            ' l_info1 stays the paragraph's first line and l_info_pre moves to the last line
            ' taken. is_same_paragraph needs both.
            Dim l_info_pre As LineTextInfo = l_info
            Dim l_info1 As LineTextInfo = l_info
            Dim is_second_line As Boolean = True
            Dim same_paragraph As Integer = -1
            ' The result for the line taken, which later rejected candidates do not overwrite.
            Dim same_paragraph_next As Integer = -1

            While True
                Dim rect_pre As RectangleDbl = l_info_pre.rect
                Dim l_info_next As LineTextInfo = Nothing
                ' Scans all free lines each round. For horizontal text, among accepted lines the
                ' one with the smallest top wins. On equal tops the later one in the list wins.
                ' Lines lower than the current pick are skipped before is_same_paragraph is
                ' called.
                For Each l_info3 In remain_list_line_info

                    Dim rect3 = l_info3.rect()
                    If is_horizontal Then
                        '横書きの場合
                        If Not IsNothing(l_info_next) AndAlso Not rect3.top <= l_info_next.rect.top Then
                            Continue For
                        End If
                        same_paragraph = is_same_paragraph(l_info1, l_info_pre, l_info3, is_second_line)
                        If same_paragraph = -1 Then
                            Continue For
                        End If
                    ElseIf Not IsNothing(l_info_next) AndAlso Not rect3.right <= l_info_next.rect.right Then
                        Continue For
                    Else
                        same_paragraph = is_same_paragraph(l_info1, l_info_pre, l_info3, is_second_line)
                        If same_paragraph = -1 Then
                            Continue For
                        End If
                    End If

                    l_info_next = l_info3
                    same_paragraph_next = same_paragraph
                Next
                ' No acceptable line is left, so the paragraph is complete.
                If IsNothing(l_info_next) Then
                    Exit While
                End If
                p_info.list_line_text_info.Add(l_info_next)
                remain_list_line_info.Remove(l_info_next)

                ' A result of 2 still takes the line but closes the paragraph, so a short last
                ' line stays in its paragraph and nothing below it is added.
                If same_paragraph_next <> 1 Then
                    Exit While
                End If
                l_info_pre = l_info_next
                ' Only the first added line uses the looser second-line indent test.
                is_second_line = False
            End While
        Next


        ' The text is cached only after all lines are placed. It depends on the shared _lang
        ' chosen at click time.
        For Each p_info In list_paragraph_info
            '上書きされてしまうテキストをセットする。
            p_info.create_text_from_list_line_info()
        Next

        Return list_paragraph_info
    End Function


    ''' <summary>
    ''' 同じ段落同士か見極める。
    ''' </summary>
    ''' <param name="l_info0">「一番最初の行の段落と」同じ行か比べる対象。</param>
    ''' <param name="l_info1">一つ上の行の段落と同じ行か比べる対象</param>
    ''' <param name="l_info2">実際に調査する対象の段落。</param>
    ''' <param name="is_second_line">2行目か。この場合、インデントの幅が前の行と異なる等の処理が入ります。</param>
    ''' <returns>-1:違う段落。1:同じ段落（インデントを加味しない場合）2:同じ段落(インデントの幅の加味を行った場合)</returns>
    Private Function is_same_paragraph(l_info0 As LineTextInfo, l_info1 As LineTextInfo, l_info2 As LineTextInfo, is_second_line As Boolean) As Integer
        ' Works on horizontal geometry (top, left, right) whatever the orientation. The candidate
        ' must start no higher than the previous line and within the spacing window below it. Its
        ' left edge is then tested against the previous line, and its right edge against the first
        ' line.
        Dim line_rect_0 As RectangleDbl = l_info0.rect
        Dim line_rect_1 As RectangleDbl = l_info1.rect
        Dim line_rect_2 As RectangleDbl = l_info2.rect
        ' The previous line's average font size is rounded to an Integer by LineTextInfo. For
        ' example, sizes 10.4 and 10.8 give 11.
        Dim font_size As Double = l_info1.font_size

        ' The spacing factor is the one shown in Numeric行間 (stored only after the output). For
        ' example, a line with top 100 and height 12 and a factor of 1.5 accepts a next line whose
        ' top is from 100 to 118.
        Dim caret_1 = line_rect_1.top + line_rect_1.height * Numeric行間.Value
        If Not line_rect_1.top <= line_rect_2.top OrElse Not line_rect_2.top <= caret_1 Then
            Return -1
        End If

        '上下がつながっている。
        If is_second_line Then
            '2行目の場合
            'インデントの幅が文字3文字以内なら同じ段落、それより大きいなら違う段落。
            If Not line_rect_1.left - font_size * 3 <= line_rect_2.left OrElse Not line_rect_2.left <= line_rect_1.left + font_size * 3 Then
                ' Example with font 10 and previous left 50: a second line is accepted only with
                ' left from 20 to 80, which allows a first-line indent or a hanging indent.
                Return -1
            End If

            '右オーバーしている場合、同じ段落にはしない。
            If line_rect_2.right <= line_rect_0.right + font_size * 2 Then
                ' For the second line, a right edge up to two font sizes past the first line's
                ' right edge is allowed. Anything wider is refused.
                Return 1
            Else
                Return -1
            End If

        End If

        '2行目以降の場合
        'インデントの幅が文字1/2文字なら同じ段落、それより大きいなら違う段落。
        If Not line_rect_1.left - font_size * 0.5 <= line_rect_2.left OrElse Not line_rect_2.left <= line_rect_1.left + font_size * 0.5 Then
            ' From the third line on, the left edges must line up within half a font size.
            Return -1
        End If


        '右オーバーしていても、一個なので、同じ段落にする。
        If Not line_rect_0.right - font_size * 2 <= line_rect_2.right OrElse Not line_rect_2.right <= line_rect_0.right + font_size * 2 Then
            ' Example with first line right 500 and font 10: a later line whose right is 300 lies
            ' outside 480 to 520, so the result is 2. The caller takes it as the paragraph's last
            ' line.
            Return 2
        End If
        ' A full-width line aligned with the first line continues the paragraph.
        Return 1

    End Function


    ''' <summary>
    ''' One page: its number, its size, and the paragraphs built from its boxes. The box and line
    ''' lists are derived by flattening paragraphs to lines to boxes. Instances are written to XML
    ''' and read back by id references.
    ''' </summary>
    Public Class PDFPageInfo
        Implements IXMLSerializable
        Public Property page_num As Integer
        Public Property size As PointDbl
        Public Property list_paragraph_info As New List(Of ParagraphTextInfo)
        Public Property is_continue As Boolean = False
        ''' <summary>
        ''' Built anew on each read from the paragraphs, so adding to the returned list does not
        ''' change the page.
        ''' </summary>
        Public ReadOnly Property list_text_info As List(Of TextCordinateInfo)
            Get
                Dim list = New List(Of TextCordinateInfo)
                For Each l_info In list_line_info
                    list.AddRange(l_info.list_text_info)
                Next
                Return list
            End Get
        End Property
        ''' <summary>
        ''' Built anew on each read as well, listing lines in paragraph order.
        ''' </summary>
        Private ReadOnly Property list_line_info As List(Of LineTextInfo)
            Get
                Dim list = New List(Of LineTextInfo)
                For Each p_info In list_paragraph_info
                    list.AddRange(p_info.list_line_text_info)
                Next
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Filters on each paragraph's delete flag. The underlying list is left unchanged.
        ''' </summary>
        Public ReadOnly Property list_paragraph_info_without_deleted As List(Of ParagraphTextInfo)
            Get
                Dim list_paragraph_info = New List(Of ParagraphTextInfo)
                For Each p_info In _list_paragraph_info
                    If Not p_info.flg_delete Then
                        list_paragraph_info.Add(p_info)
                    End If
                Next
                Return list_paragraph_info
            End Get
        End Property


        Public Sub New()
        End Sub
        ''' <summary>
        ''' Reads the first three cells of a PageNum row: page number, width and height. The page
        ''' number string converts implicitly to Integer.
        ''' </summary>
        Public Sub New(ByVal page_infos() As String)
            Dim match As Match = Regex.Match(page_infos(0), "^PageNum:(.*?)$")
            _page_num = match.Groups(1).Value
            Dim match_width As Match = Regex.Match(page_infos(1), "^Width:(.*?)$")
            Dim match_height As Match = Regex.Match(page_infos(2), "^Height:(.*?)$")
            _size = New PointDbl(CDbl(match_width.Groups(1).Value), CDbl(match_height.Groups(1).Value))
        End Sub

        ''' <summary>
        ''' Numbers boxes and then lines from 0 before writing anything, so the comma-separated id
        ''' lists written by lines and paragraphs refer to the current numbering. Ids are renumbered
        ''' on each call.
        ''' </summary>
        Public Function serialize(xdoc As Xml.XmlDocument) As Xml.XmlElement Implements IXMLSerializable.serialize
            '文字情報にID設定。
            Dim list_text_info = Me.list_text_info
            Dim id_text As Integer = 0
            For Each t_info In list_text_info
                t_info.id = id_text
                id_text += 1
            Next
            Dim list_line_info = Me.list_line_info
            Dim id_line As Integer = 0

            For Each l_info In list_line_info
                l_info.id = id_line
                id_line += 1
            Next

            '自分のノード。
            Dim node As Xml.XmlElement = ModuleXML.serialize_bean(Me, xdoc, Nothing)
            ' The container names come from the type names, for example "TextCordinateInfos".
            Dim node_text_infos As Xml.XmlElement = xdoc.CreateElement(GetType(TextCordinateInfo).Name & "s")
            node.AppendChild(node_text_infos)
            For Each t_info In list_text_info
                node_text_infos.AppendChild(t_info.serialize(xdoc))
            Next
            Dim node_lines As Xml.XmlElement = xdoc.CreateElement(GetType(LineTextInfo).Name & "s")
            node.AppendChild(node_lines)
            For Each l_info In list_line_info
                node_lines.AppendChild(l_info.serialize(xdoc))
            Next
            Return node
        End Function

        ''' <summary>
        ''' Rebuilds a page from an element. Boxes are read first and indexed by id, then lines
        ''' resolve their box ids and paragraphs resolve their line ids. GetElementsByTagName
        ''' searches all descendants, so every "Text", "LINE" and "Paragraph" element below this one
        ''' is read. Dictionary.Add throws when two elements share an id.
        ''' </summary>
        Public Shared Function deserialize(elm As Xml.XmlElement) As PDFPageInfo
            Dim page_info = New PDFPageInfo()
            page_info.page_num = elm.GetAttribute("page_num")
            page_info.is_continue = elm.GetAttribute("is_continue")
            ' The size attribute is read as "x,y". The text before the first comma becomes the
            ' first value.
            Dim match_member As Match = Regex.Match(elm.GetAttribute("size"), "(.*?),(.*)$")
            page_info.size = New PointDbl(CDbl(match_member.Groups(1).Value), CDbl(match_member.Groups(2).Value))

            Dim list_text_info = New Dictionary(Of String, TextCordinateInfo)
            For Each node_t As Xml.XmlElement In elm.GetElementsByTagName("Text")
                Dim t_info = TextCordinateInfo.deserialize(node_t)
                page_info.list_text_info.Add(t_info)
                list_text_info.Add(t_info.id, t_info)
            Next
            Dim list_line_info = New Dictionary(Of String, LineTextInfo)
            For Each node_l As Xml.XmlElement In elm.GetElementsByTagName("LINE")
                Dim l_info = LineTextInfo.deserialize(node_l, list_text_info)
                page_info.list_line_info.Add(l_info)
                list_line_info.Add(l_info.id, l_info)
            Next

            For Each node_p As Xml.XmlElement In elm.GetElementsByTagName("Paragraph")
                ' Line ids not in the table are skipped by ParagraphTextInfo.deserialize.
                Dim p_info = ParagraphTextInfo.deserialize(node_p, list_line_info)
                page_info.list_paragraph_info.Add(p_info)
            Next
            Return page_info
        End Function

        ''' <summary>
        ''' Paragraphs and lines are copied into new lists, but the lines still point to the same
        ''' box objects as the original page.
        ''' </summary>
        Public Function clone() As PDFPageInfo
            Dim page_info As New PDFPageInfo()
            With page_info
                .page_num = _page_num
                .size = New PointDbl(_size)
                .is_continue = _is_continue

                For Each paragraph In list_paragraph_info
                    .list_paragraph_info.Add(paragraph.clone())
                Next
            End With
            Return page_info
        End Function
    End Class
    ''' <summary>
    ''' One glyph box from the helper: its text, rectangle and font size. It can be built from a
    ''' helper row or from XML.
    ''' </summary>
    Public Class TextCordinateInfo
        Implements IXMLSerializable

        Public Const TAG_NAME As String = "Text"

        ''' <summary>
        ''' Stays Nothing until PDFPageInfo.serialize numbers the boxes.
        ''' </summary>
        Public Property id As String = Nothing
        Public Property text As String
        Public Property rect As RectangleF
        Public Property font_size As Double

        Public Sub New()
        End Sub
        ''' <summary>
        ''' 1つのテキスト情報を元に作る。
        ''' </summary>
        ''' <param name="text_info"></param>
        Public Sub New(text_info() As String)
            ' The text follows "Text: " with a space, unlike the other labels. Up to one trailing
            ' newline is allowed by $.
            Dim match As Match = Regex.Match(text_info(0), "^Text: (.*?)$")
            _text = match.Groups(1).Value
            ' A row with only the text cell keeps a default rectangle and font size 0. With
            ' between two and five cells, indexing throws, and edit_extracted_pdf_info drops the
            ' row.
            If text_info.Count > 1 Then
                Dim match_x As Match = Regex.Match(text_info(1), "^x:(.*?)$")
                Dim match_y As Match = Regex.Match(text_info(2), "^y:(.*?)$")
                Dim match_w As Match = Regex.Match(text_info(3), "^w:(.*?)$")
                Dim match_h As Match = Regex.Match(text_info(4), "^h:(.*?)$")
                Dim match_font As Match = Regex.Match(text_info(5), "^font_size:(.*?)$")

                _rect = New RectangleF(CSng(match_x.Groups(1).Value), CSng(match_y.Groups(1).Value), CSng(match_w.Groups(1).Value), CSng(match_h.Groups(1).Value))
                _font_size = CSng(match_font.Groups(1).Value)
            End If
        End Sub

        Public Function serialize(xdoc As Xml.XmlDocument) As Xml.XmlElement Implements IXMLSerializable.serialize
            Dim node As Xml.XmlElement = xdoc.CreateElement(TAG_NAME)
            node.SetAttribute("text", _text)
            node.SetAttribute("id", _id)
            node.SetAttribute("x", _rect.X)
            node.SetAttribute("y", _rect.Y)
            node.SetAttribute("w", _rect.Width)
            node.SetAttribute("h", _rect.Height)
            node.SetAttribute("font_size", _font_size)

            Return node
        End Function

        Public Shared Function deserialize(elm As Xml.XmlElement) As TextCordinateInfo
            ' Numbers are converted from the attribute strings with CSng. The id is kept as a
            ' string so lines can look it up.
            Dim t_info = New TextCordinateInfo() With {
                .id = elm.GetAttribute("id"),
                .text = elm.GetAttribute("text"),
                .rect = New RectangleF(CSng(elm.GetAttribute("x")), CSng(elm.GetAttribute("y")), CSng(elm.GetAttribute("w")), CSng(elm.GetAttribute("h"))),
                .font_size = CSng(elm.GetAttribute("font_size"))
            }
            Return t_info
        End Function
    End Class

    ''' <summary>
    ''' A run of boxes on one line. Its rectangle and font size are computed from the boxes on every
    ''' read, so changing list_text_info changes them at once.
    ''' </summary>
    Public Class LineTextInfo
        Implements IXMLSerializable
        Public Const TAG_NAME As String = "LINE"

        Public Property id As String = Nothing
        Public Property list_text_info As New List(Of TextCordinateInfo)
        Public Property is_horizontal As Boolean = True


        Public Sub New()
        End Sub


        Public Sub New(is_horizontal As Boolean)
            _is_horizontal = is_horizontal
        End Sub
        ''' <summary>
        ''' For horizontal text the left and right come from the extreme boxes, while top and bottom
        ''' are the means of the box tops and bottoms. Example: boxes with tops 100 and 104 and
        ''' bottoms 112 and 114 give top 102 and height 11. Vertical text swaps the roles.
        ''' </summary>
        Public ReadOnly Property rect As RectangleDbl
            Get

                If is_horizontal Then
                    Dim left_min As Double = Double.MaxValue
                    Dim right_max As Double = Double.MinValue
                    Dim height_total As Double = 0.0
                    Dim base_total As Double = 0.0

                    If ModuleUtils.is_empty(_list_text_info) Then
                        Return New RectangleDbl()
                    End If
                    For Each t_info In _list_text_info
                        Dim rect_one = t_info.rect
                        If left_min > rect_one.Left Then
                            left_min = rect_one.Left
                        End If
                        If right_max < rect_one.Right Then
                            right_max = rect_one.Right
                        End If
                        height_total += rect_one.Top
                        base_total += rect_one.Bottom
                    Next
                    Dim count As Integer = _list_text_info.Count()
                    Dim top As Double = height_total / count
                    Dim bottom As Double = base_total / count
                    Return New RectangleDbl(left_min, top, right_max - left_min, bottom - top)
                Else
                    Dim top_min As Double = Double.MaxValue
                    Dim bottom_max As Double = Double.MinValue
                    Dim left_total As Double = 0.0
                    Dim right_total As Double = 0.0

                    If ModuleUtils.is_empty(_list_text_info) Then
                        Return New RectangleDbl()
                    End If
                    For Each t_info In _list_text_info
                        Dim rect_one = t_info.rect
                        If top_min > rect_one.Top Then
                            top_min = rect_one.Top
                        End If
                        If bottom_max < rect_one.Bottom Then
                            bottom_max = rect_one.Bottom
                        End If
                        left_total += rect_one.Left
                        right_total += rect_one.Right
                    Next
                    Dim count As Integer = _list_text_info.Count()
                    Dim left As Double = left_total / count
                    Dim right As Double = right_total / count
                    Return New RectangleDbl(left, top_min, right - left, bottom_max - top_min)
                End If
            End Get
        End Property

        ''' <summary>
        ''' The average of the box font sizes, rounded to an Integer on return. An empty line gives
        ''' 1, so callers never multiply by 0.
        ''' </summary>
        Public ReadOnly Property font_size As Integer
            Get
                If ModuleUtils.is_empty(_list_text_info) Then
                    Return 1
                End If


                Dim font_total As Double = 0
                For Each t_info In _list_text_info
                    font_total += t_info.font_size
                Next
                Return font_total / _list_text_info.Count
            End Get
        End Property

        ''' <summary>
        ''' The box texts are joined with no separator.
        ''' </summary>
        Public ReadOnly Property text_no_trim As String
            Get
                Dim str As New StringBuilder
                For Each text_one In _list_text_info
                    str.Append(text_one.text)
                Next
                Return str.ToString
            End Get
        End Property

        Public ReadOnly Property text As String
            Get
                Return ModuleText.trim(text_no_trim())
            End Get
        End Property



        ''' <summary>
        ''' Boxes are stored by id, so PDFPageInfo.serialize must number them first.
        ''' </summary>
        Public Function serialize(xdoc As Xml.XmlDocument) As Xml.XmlElement Implements IXMLSerializable.serialize
            Dim node As Xml.XmlElement = xdoc.CreateElement(TAG_NAME)
            Dim list_id = New List(Of String)
            For Each t_info In list_text_info
                list_id.Add(t_info.id)
            Next
            node.SetAttribute("id", _id)
            node.SetAttribute("id_text", Join(list_id.ToArray(), ","))
            node.SetAttribute("horizontal", _is_horizontal)
            Return node
        End Function

        ''' <summary>
        ''' Box ids missing from the table are skipped, so a line can come back shorter than it was
        ''' written.
        ''' </summary>
        Public Shared Function deserialize(elm As Xml.XmlElement, table_text_info As Dictionary(Of String, TextCordinateInfo)) As LineTextInfo
            Dim l_info = New LineTextInfo()
            With l_info
                .id = elm.GetAttribute("id")
                .is_horizontal = elm.GetAttribute("horizontal")
                Dim list_id = Split(elm.GetAttribute("id_text"), ",").ToList
                For Each id As String In list_id
                    If table_text_info.ContainsKey(id) Then
                        .list_text_info.Add(table_text_info(id))
                    End If
                Next
            End With
            Return l_info
        End Function

        ''' <summary>
        ''' A new list of the same box objects. Boxes are shared with the original.
        ''' </summary>
        Public Function clone() As LineTextInfo
            Dim l_info = New LineTextInfo With {.id = _id, .is_horizontal = _is_horizontal}
            l_info.list_text_info.AddRange(_list_text_info)
            Return l_info
        End Function

    End Class

    '''
    ''' <summary>
    ''' PDF段落情報。
    ''' </summary>
    Public Class ParagraphTextInfo
        Implements IXMLSerializable
        ''' <summary>
        ''' A paragraph made of lines. Its text is cached in the text property and can differ from
        ''' what the lines give now; is_changed compares the two.
        ''' </summary>
        Public Const TAG_NAME As String = "Paragraph"

        ''' <summary>一行の文字情報のリスト。</summary>
        Public Property list_line_text_info As New List(Of LineTextInfo)
        ''' <summary>
        ''' 消された文字列の段落かのフラグ。
        ''' </summary>
        Public Property flg_delete As Boolean = False

        ''' <summary>
        ''' Filled by create_text_from_list_line_info or from XML. It is not updated when lines
        ''' change.
        ''' </summary>
        Public Property text As String

        Public Sub create_text_from_list_line_info()
            _text = get_text_from_list_line_info()
        End Sub
        Public Function get_text_from_list_line_info() As String
            ' Reads the form's shared language, so the joining depends on the language chosen for
            ' the most recent read, not on when the paragraph was made.
            Dim is_en = ModuleConstants.need_space_like_english(FormPDF読込み._lang)
            Dim space = If(is_en, " ", "")
            Dim list_item = New List(Of String)
            For Each l_info_one In _list_line_text_info
                list_item.Add(l_info_one.text)
            Next
            Return String.Join(space, list_item)
        End Function

        ''' <summary>
        ''' The union of the line rectangles, computed on each read.
        ''' </summary>
        Public ReadOnly Property rect As RectangleDbl
            Get
                Return calc_rect(_list_line_text_info)
            End Get
        End Property

        '''
        ''' <summary>
        ''' インデントに合わせて、段落の切り替えをした物を返す。
        ''' </summary>
        ''' <returns>インデント込みの段落リスト。</returns>
        Public ReadOnly Property list_splited_paragraphs As List(Of ParagraphTextInfo)
            Get
                ' Splits the lines, in list order, into new paragraphs. A new one starts when a
                ' line is not below the previous group, starts past the middle of the group's
                ' width, or sits five group heights or more below the group's top. The new
                ' paragraphs share this paragraph's line objects, and their text is left unset.
                Dim list_paragraph_splited = New List(Of ParagraphTextInfo)
                Dim list_line_info = New List(Of LineTextInfo)(_list_line_text_info)


                ' An empty paragraph throws here, because the first line is read unconditionally.
                Dim l_info_pre As LineTextInfo = list_line_info(0)
                Dim rect_pre = l_info_pre.rect()
                list_line_info.Remove(l_info_pre)

                Dim list_tmp = New List(Of LineTextInfo)
                list_tmp.Add(l_info_pre)
                For Each l_info In list_line_info
                    Dim rect = l_info.rect()
                    ' Example: group left 50, width 300, top 100, height 12, and the next line has
                    ' top 114 and left 60, so none of the tests hit and it joins. With left 210
                    ' the line starts a new paragraph, because 50 + 150 = 200 <= 210.
                    If rect_pre.top >= rect.top OrElse
                    rect_pre.left + rect_pre.width * 0.5 <= rect.left OrElse rect_pre.top + rect_pre.height * 5 <= rect.top Then
                        '一つ前と別の段落なら、それまでの行で段落を作る。
                        Dim p_new = New ParagraphTextInfo()
                        p_new.list_line_text_info.AddRange(list_tmp)
                        list_paragraph_splited.Add(p_new)
                        list_tmp.Clear()
                    End If
                    list_tmp.Add(l_info)
                    ' The reference grows to the whole current group, so the five-height limit
                    ' grows with the group.
                    rect_pre = calc_rect(list_tmp)
                Next
                Dim p_new_last = New ParagraphTextInfo()
                p_new_last.list_line_text_info.AddRange(list_tmp)
                list_paragraph_splited.Add(p_new_last)

                Return list_paragraph_splited
            End Get
        End Property

        ''' <summary>
        ''' Takes the minimum of tops and lefts and the maximum of bottoms and rights over the
        ''' lines.
        ''' </summary>
        Private Function calc_rect(list_line_info As List(Of LineTextInfo)) As RectangleDbl
            Dim top As Double = Double.MaxValue
            Dim left As Double = Double.MaxValue
            Dim bottom As Double = Double.MinValue
            Dim right As Double = Double.MinValue

            For Each l_one In list_line_info
                Dim rect = l_one.rect()
                If top > rect.top Then
                    top = rect.top
                End If
                If left > rect.left Then
                    left = rect.left
                End If
                If bottom < rect.bottom Then
                    bottom = rect.bottom
                End If
                If right < rect.right Then
                    right = rect.right
                End If
            Next
            Return New RectangleDbl(left, top, right - left, bottom - top)
        End Function

        ''' <summary>
        ''' Lines are stored by id, along with the cached text and the delete flag.
        ''' </summary>
        Public Function serialize(xdoc As Xml.XmlDocument) As Xml.XmlElement Implements IXMLSerializable.serialize
            Dim node As Xml.XmlElement = xdoc.CreateElement(TAG_NAME)
            Dim id_line = New List(Of String)
            For Each line_one In _list_line_text_info
                id_line.Add(line_one.id)
            Next
            node.SetAttribute("text", _text)
            node.SetAttribute("id_line", Join(id_line.ToArray(), ","))
            node.SetAttribute("delete", _flg_delete)
            Return node
        End Function

        ''' <summary>
        ''' 設定ファイルから読み出す場合。
        ''' </summary>
        ''' <param name="elm"></param>
        ''' <returns></returns>
        Public Shared Function deserialize(elm As Xml.XmlElement, table_line_info As Dictionary(Of String, LineTextInfo)) As ParagraphTextInfo
            ' Line ids missing from the table are skipped. The delete flag converts from the
            ' attribute string.
            Dim p_info = New ParagraphTextInfo()
            With p_info
                .text = elm.GetAttribute("text")
                .flg_delete = elm.GetAttribute("delete")
                Dim id_line = Split(elm.GetAttribute("id_line"), ",").ToList
                For Each id In id_line
                    If table_line_info.ContainsKey(id) Then
                        .list_line_text_info.Add(table_line_info(id))
                    End If
                Next
            End With
            Return p_info
        End Function

        ''' <summary>
        ''' Lines are cloned but their boxes are shared with the original.
        ''' </summary>
        Public Function clone() As ParagraphTextInfo
            Dim p_info = New ParagraphTextInfo()
            With p_info
                For Each l_line_one In list_line_text_info
                    .list_line_text_info.Add(l_line_one.clone())
                Next
                .text = _text
                .flg_delete = _flg_delete

            End With
            Return p_info
        End Function

        ''' <summary>
        ''' True when the cached text differs from what the lines and the current language give now.
        ''' </summary>
        Public Function is_changed() As Boolean
            Return _text <> get_text_from_list_line_info()
        End Function

        ''' <summary>
        ''' 元となる段落情報を作る。
        ''' </summary>
        ''' <param name="list_line_text_info">改行すべき行のリスト。</param>
        Public Shared Function create_paragraph_info(list_line_text_info As List(Of LineTextInfo)) As ParagraphTextInfo
            ' Lines are copied with clone, so the new paragraph does not share line lists with the
            ' caller, and its text is cached straight away.
            Dim p_info = New ParagraphTextInfo()
            With p_info
                For Each line In list_line_text_info
                    .list_line_text_info.Add(line.clone())
                Next
                .create_text_from_list_line_info()
            End With
            Return p_info
        End Function
        ''' <summary>
        ''' Taken from the first line. An empty paragraph throws.
        ''' </summary>
        Public ReadOnly Property is_horizontal
            Get
                Return list_line_text_info.First().is_horizontal
            End Get
        End Property
    End Class


    '''
    ''' <summary>
    ''' テキスト情報を座標で比較するクラス。
    ''' </summary>
    Public Class TextCordinateComparer
        Implements IComparer(Of TextCordinateInfo)

        ''' <summary>
        ''' True selects the horizontal ordering.
        ''' </summary>
        Private _left_to_right As Boolean = True
        Public Sub New(Optional left_to_right As Boolean = True)
            _left_to_right = left_to_right
        End Sub

        ''' <summary>
        ''' Rows first for horizontal text, columns first, right to left, for vertical text. The
        ''' Single difference converts implicitly to Integer, rounding to nearest with ties to even,
        ''' so boxes whose positions differ by under half a unit compare as equal. For example,
        ''' lefts 10.3 and 10.0 give 0.
        ''' </summary>
        Public Function Compare(x As TextCordinateInfo,
                                y As TextCordinateInfo) As Integer _
            Implements IComparer(Of TextCordinateInfo).Compare

            Dim rect_x = x.rect()
            Dim rect_y = y.rect()

            ' Boxes that overlap vertically count as one row and are ordered by left edge.
            ' Otherwise the higher box comes first.
            If _left_to_right Then
                If rect_x.Top <= rect_y.Bottom AndAlso rect_x.Bottom >= rect_y.Top Then
                    '上下が重なっているなら。
                    '左右関係。
                    Return rect_x.Left - rect_y.Left
                Else
                    '上下関係。
                    Return rect_x.Top - rect_y.Top
                End If
            Else
                ' Boxes that overlap horizontally count as one column and are ordered by top.
                ' Otherwise the larger right edge comes first.
                If rect_x.Left <= rect_y.Right AndAlso rect_x.Right >= rect_y.Left Then
                    '左右が重なっているなら。
                    '上下関係。
                    Return rect_x.Top - rect_y.Top
                Else
                    '右左関係。
                    Return -(rect_x.Right - rect_y.Right)
                End If
            End If
        End Function
    End Class

    '''
    ''' <summary>
    ''' テキスト情報を座標で比較するクラス。
    ''' </summary>
    Public Class LineTextLocationComparer
        Implements IComparer(Of LineTextInfo)

        '''
        ''' <summary>
        ''' 横書きかを指定する。
        ''' </summary>
        ''' <returns></returns>
        Public Property is_horizontal As Boolean = False

        ''' <summary>
        ''' The default is the vertical branch.
        ''' </summary>
        Public Sub New(Optional is_horizontal As Boolean = False)
            _is_horizontal = is_horizontal
        End Sub
        ''' <summary>
        ''' Orders lines by position using the height, or for vertical text the width, of each
        ''' line's first box as a tolerance. The difference is rounded to an Integer. A line with no
        ''' boxes throws.
        ''' </summary>
        Public Function Compare(x As LineTextInfo,
                                y As LineTextInfo) As Integer _
            Implements IComparer(Of LineTextInfo).Compare

            Dim rect_x = x.rect()
            Dim rect_y = y.rect()

            If _is_horizontal Then
                Dim font_size_x As Double = x.list_text_info(0).rect().Height()
                Dim font_size_y As Double = y.list_text_info(0).rect().Height()
                ' Two lines are in the same row when either one's top lies within half of its own
                ' first box height of the other's top. Example: heights 12, tops 100 and 105, so
                ' the row is 94 to 106 and they are ordered by left edge.
                If rect_x.top - font_size_x / 2 <= rect_y.top AndAlso rect_y.top < rect_x.top + font_size_x / 2 OrElse
                    rect_y.top - font_size_y / 2 <= rect_x.top AndAlso rect_x.top < rect_y.top + font_size_y / 2 Then
                    '上下が重なっているなら。
                    '左右関係。
                    Return rect_x.left - rect_y.left
                Else
                    '上下関係。
                    Return rect_x.top - rect_y.top
                End If
            Else
                ' The vertical version compares right edges with half the first box width, then
                ' orders right to left.
                Dim font_size_x As Double = x.list_text_info(0).rect().Width()
                Dim font_size_y As Double = y.list_text_info(0).rect().Width()
                If rect_x.right - font_size_x / 2 <= rect_y.right AndAlso rect_y.right < rect_x.right + font_size_x / 2 OrElse
                    rect_y.right - font_size_y / 2 <= rect_x.right AndAlso rect_x.right < rect_y.right + font_size_y / 2 Then
                    '左右が重なっているなら。
                    '上下関係。
                    Return rect_x.top - rect_y.top
                Else
                    '右左関係。
                    Return -(rect_x.right - rect_y.right)
                End If
            End If
        End Function

    End Class

    '''
    ''' <summary>
    ''' テキスト情報を座標で比較するクラス。
    ''' </summary>
    Public Class ParagraphLocationComparer
        Implements IComparer(Of ParagraphTextInfo)

        '''
        ''' <summary>
        ''' 左書きかを指定する。
        ''' </summary>
        ''' <returns></returns>
        Public Property left_to_right As Boolean = False

        '''
        ''' <summary>
        ''' 横書きかを指定する。
        ''' </summary>
        ''' <returns></returns>
        Public Property is_horizontal As Boolean = True

        ''' <summary>
        ''' The defaults order top to bottom, with horizontal text.
        ''' </summary>
        Public Sub New(Optional left_to_right As Boolean = False, Optional is_horizontal As Boolean = True)
            _left_to_right = left_to_right
            _is_horizontal = is_horizontal
        End Sub

        ''' <summary>
        ''' Compares only the first sub-paragraph from list_splited_paragraphs, so a paragraph is
        ''' placed by where its opening block sits.
        ''' </summary>
        Public Function Compare(x As ParagraphTextInfo,
                                y As ParagraphTextInfo) As Integer _
            Implements IComparer(Of ParagraphTextInfo).Compare

            ' list_splited_paragraphs is rebuilt on every call, so each comparison re-splits both
            ' paragraphs.
            Dim p_info_x = x.list_splited_paragraphs(0)
            Dim p_info_y = y.list_splited_paragraphs(0)
            If _left_to_right Then
                Return sort_left_to_right(p_info_x, p_info_y, _is_horizontal)
            Else
                Return sort_up_to_bottom(p_info_x, p_info_y)
            End If
        End Function

        '''
        ''' <summary>
        ''' 左から右にソートする。
        ''' </summary>
        Private Function sort_left_to_right(x_p As ParagraphTextInfo, y_p As ParagraphTextInfo, is_horizontal As Boolean) As Single
            ' Lefts within half the width of the first box count as one column, ordered top to
            ' bottom. Otherwise left to right, or right to left when not horizontal.
            Dim rect_x = x_p.rect()
            Dim rect_y = y_p.rect()

            Dim font_size_x As Double = x_p.list_line_text_info(0).list_text_info(0).rect().Width()
            Dim font_size_y As Double = y_p.list_line_text_info(0).list_text_info(0).rect().Width()

            If rect_x.left - font_size_x / 2 <= rect_y.left AndAlso rect_y.left < rect_x.left + font_size_x / 2 OrElse
                rect_y.left - font_size_y / 2 <= rect_x.left AndAlso rect_x.left < rect_y.left + font_size_y / 2 Then
                '左右が重なっているなら。
                '上下関係。
                Return rect_x.top - rect_y.top
            Else
                '縦書きなら逆順にする。
                Return If(is_horizontal, 1, -1) * (rect_x.left - rect_y.left)
            End If
        End Function


        '''
        ''' <summary>
        ''' 上から下にソートする。
        ''' </summary>
        Private Function sort_up_to_bottom(x_p As ParagraphTextInfo, y_p As ParagraphTextInfo) As Single
            ' Tops within half the height of the first box count as one row, ordered by left edge.
            ' Otherwise by top.
            Dim rect_x = x_p.rect()
            Dim rect_y = y_p.rect()

            Dim font_size_x As Double = x_p.list_line_text_info(0).list_text_info(0).rect().Height()
            Dim font_size_y As Double = y_p.list_line_text_info(0).list_text_info(0).rect().Height()

            ' The Single result becomes the Integer Compare result through implicit rounding.
            If rect_x.top - font_size_x / 2 <= rect_y.top AndAlso rect_y.top < rect_x.top + font_size_x / 2 OrElse
                    rect_y.top - font_size_y / 2 <= rect_x.top AndAlso rect_x.top < rect_y.top + font_size_y / 2 Then
                '上下が重なっているなら。
                '左右関係。
                Return rect_x.left - rect_y.left
            Else
                '上下関係。
                Return rect_x.top - rect_y.top
            End If
        End Function
    End Class


    ''' <summary>
    ''' Only writing goes through this interface. Each class reads itself back with its own Shared
    ''' deserialize, which takes the lookup tables it needs.
    ''' </summary>
    Public Interface IXMLSerializable
        Function serialize(xdoc As Xml.XmlDocument) As Xml.XmlElement
    End Interface
End Class
