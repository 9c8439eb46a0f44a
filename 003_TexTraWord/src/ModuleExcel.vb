' Drives Excel through COM interop to export tables of strings or source/target word pairs into a
' hidden Excel instance and then show it, or to read word pairs back from a workbook the user
' picks. The module fields hold one chain of Excel objects (application, workbooks, workbook,
' sheets, first sheet). open_excel_book fills the chain and free_excel_objects releases it in
' reverse order, so each public entry point opens first, works only on _work_sheet, then frees.
' The export paths leave Excel open and visible for the user, while the load path closes the book
' and quits Excel. Helpers find last rows, scan a sheet for every non-empty cell and gather shape
' texts, releasing each COM reference right after use.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel

Module ModuleExcel

    ''' <summary>
    ''' Releases only what is a COM object: under Mono, Excel's objects are plain ones, which
    ''' Marshal.ReleaseComObject refuses.
    ''' </summary>
    Private NotInheritable Class Marshal
        Public Shared Sub ReleaseComObject(ByVal o As Object)
            If System.Runtime.InteropServices.Marshal.IsComObject(o) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        End Sub
    End Class

#Region "Excel管理ツール"

    ''' <summary>
    ''' Kept sheet: the first sheet of the book created by open_excel_book, and the only one left in
    ''' it after a successful open.
    ''' </summary>
    Private _work_sheet As Microsoft.Office.Interop.Excel.Worksheet
    Private _work_sheets As Microsoft.Office.Interop.Excel.Sheets
    ''' <summary>
    ''' Workbooks collection of _app_excel, needed again in free_excel_objects to close it.
    ''' </summary>
    Private _work_books As Microsoft.Office.Interop.Excel.Workbooks
    Private _work_book As Microsoft.Office.Interop.Excel.Workbook
    ''' <summary>
    ''' Each open_excel_book call starts a new Excel instance and stores it here; free_excel_objects
    ''' releases it and sets it to Nothing.
    ''' </summary>
    Private _app_excel As Microsoft.Office.Interop.Excel.Application

    ''' <summary>
    ''' ファイルを開く
    ''' </summary>
    ''' <returns></returns>
    Public Function open_excel_book(Optional file_path As String = Nothing) As Boolean

        ' The fields are simply overwritten here, so each call is paired with a later
        ' free_excel_objects.
        _app_excel = New Microsoft.Office.Interop.Excel.ApplicationClass
        _app_excel.Visible = False
        ' Keeps Excel from asking for confirmation, for example when sheets are deleted below,
        ' which would otherwise stop the automation.
        _app_excel.DisplayAlerts = False
        ' Only create_対訳一覧 and load_対訳一覧 later set the cursor back to Default.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Try
            _work_books = _app_excel.Workbooks
            If Not String.IsNullOrWhiteSpace(file_path) Then
                ' Workbooks.Add with a path creates a new book that uses the file as a template,
                ' so the book gets a copy of the file's content and the file itself is not opened
                ' for editing.
                _work_book = _work_books.Add(file_path)
            Else
                ' With no path, a blank book with Excel's default number of sheets is created.
                _work_book = _work_books.Add
            End If
            _work_sheets = _work_book.Sheets
            ' Sheets is 1-based, so this is the leftmost sheet; it becomes the sheet that all
            ' later reads and writes use.
            _work_sheet = _work_sheets(1)

            '複数シートがある場合は、削除する
            For Each wsh As Microsoft.Office.Interop.Excel.Worksheet In _work_sheets
                ' Every other sheet is deleted, and the loop reference is released on each pass,
                ' so the book ends with only _work_sheet.
                If Not wsh Is _work_sheet Then
                    wsh.Delete()
                End If
                Marshal.ReleaseComObject(wsh)
                wsh = Nothing
            Next
        Catch ex As Exception
            ' On any failure the resource message and the exception text are shown, then the book
            ' is closed, Excel quits and all fields become Nothing before returning False.
            MsgBox(My.Resources.mes_1801 + vbCrLf + vbCrLf + ex.Message)
            free_excel_objects(True)
            Return False
        End Try
        ' True only when the first sheet was obtained.
        Return (Not IsNothing(_work_sheet))

    End Function

    ''' <summary>
    ''' EXCELファイルを解放
    ''' </summary>
    Private Sub free_excel_objects(Optional close_book As Boolean = False)

        ' Releases in the reverse order of open_excel_book: sheet, sheets, book, books,
        ' application. Exceptions are swallowed, so a failure partway through leaves the later
        ' fields set.
        Try
            If Not IsNothing(_work_sheet) Then
                Marshal.ReleaseComObject(_work_sheet)
                _work_sheet = Nothing
            End If
            If Not IsNothing(_work_sheets) Then
                Marshal.ReleaseComObject(_work_sheets)
                _work_sheets = Nothing
            End If

            If Not IsNothing(_work_book) Then
                ' With close_book False, as in the export paths, the book and Excel stay open for
                ' the user and only this process's references are dropped.
                If close_book Then
                    _work_book.Close()
                End If
                Marshal.ReleaseComObject(_work_book)
                _work_book = Nothing
            End If
            If Not IsNothing(_work_books) Then
                If close_book Then
                    _work_books.Close()
                End If
                Marshal.ReleaseComObject(_work_books)
                _work_books = Nothing
            End If
            If Not IsNothing(_app_excel) Then
                If close_book Then
                    _app_excel.Quit()
                End If
                Marshal.ReleaseComObject(_app_excel)
                _app_excel = Nothing
            End If
            ' Lets the runtime finalize wrappers that were not released explicitly, such as
            ' intermediate Range objects, so that Excel is not held by them.
            GC.Collect()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' ファイルを開く
    ''' </summary>
    ''' <param name="title">ダイアログのタイトル</param>
    ''' <param name="file_path">ファイル名（直接指定時)</param>
    ''' <returns></returns>
    Private Function open_excel_file(title As String, Optional file_path As String = Nothing) As Boolean

        Dim ofd As New OpenFileDialog()

        ' The dialog is shown only when no path is passed.
        If String.IsNullOrWhiteSpace(file_path) Then
            With ofd
                .Title = title
                .Filter = My.Resources.mes_1802
                .FilterIndex = 0
                ' On cancel, False is returned before Excel is started, so the fields stay as they
                ' were.
                If Not .ShowDialog = DialogResult.OK Then
                    Return False
                End If
                file_path = .FileName
            End With
        End If

        ' The chosen file goes to open_excel_book, which creates a new book from it as a template.
        Return open_excel_book(file_path)

    End Function

    ''' <summary>
    ''' 入力規則が「リスト」であることを確認する
    ''' </summary>
    ''' <param name="cel"></param>
    ''' <param name="val_type"></param>
    ''' <returns></returns>
    Private Function check_validation_type(cel As Microsoft.Office.Interop.Excel.Range, val_type As Microsoft.Office.Interop.Excel.XlDVType) As Boolean

        ' Reading Validation.Type throws when the cell has no validation rule, so that case ends
        ' in the False below.
        Try
            Return (cel.Validation.Type = val_type)
        Catch ex As Exception

        End Try
        Return False

    End Function

    ''' <summary>
    ''' 指定列内の最大行を取得する
    ''' </summary>
    ''' <param name="col_start"></param>
    ''' <param name="col_end"></param>
    ''' <returns></returns>
    Private Function get_last_row(col_start As Integer, col_end As Integer) As Integer

        ' Stays -1 only when col_start is greater than col_end, because then the loop does not
        ' run.
        Dim row_last As Integer = -1
        Dim count_row As Integer
        Dim rng_list As Microsoft.Office.Interop.Excel.Range = _work_sheet.Rows
        Dim cel_target As Microsoft.Office.Interop.Excel.Range
        Dim cel_end As Microsoft.Office.Interop.Excel.Range
        Dim col As Integer
        Dim row_hit As Integer

        ' The sheet's total row count, which is the index of its bottom row, used as the starting
        ' point for each column.
        count_row = rng_list.Count
        Marshal.ReleaseComObject(rng_list)

        Dim cells As Microsoft.Office.Interop.Excel.Range = _work_sheet.Cells

        For col = col_start To col_end
            cel_target = CType(cells.Item(count_row, col), Microsoft.Office.Interop.Excel.Range)
            ' End(xlUp) from the bottom cell jumps to the last non-empty cell in that column, or
            ' to row 1 if the column is empty. For example, with A filled to row 10 and B to row
            ' 12, the result is 12.
            cel_end = cel_target.End(Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            row_hit = cel_end.Row
            If row_last < row_hit Then
                ' 最終行を更新
                row_last = row_hit
            End If
            Marshal.ReleaseComObject(cel_target)
            Marshal.ReleaseComObject(cel_end)
        Next

        Marshal.ReleaseComObject(cells)

        Return row_last

    End Function

    ''' <summary>
    ''' textraシートを除く、すべてのシートを削除する
    ''' </summary>
    Private Sub remove_other_sheet()

        ' After a successful open_excel_book the book already holds only the kept sheet, so this
        ' pass normally just repeats that guarantee.
        For Each wsh As Microsoft.Office.Interop.Excel.Worksheet In _work_sheets
            If Not wsh Is _work_sheet Then
                wsh.Delete()
            End If
            Marshal.ReleaseComObject(wsh)
            wsh = Nothing
        Next

    End Sub

    ''' <summary>
    ''' ガイドをエクセルに出力する
    ''' </summary>
    ''' <param name="list_output"></param>
    ''' <param name="sheet_name"></param>
    Public Sub output_to_excel(list_output As List(Of List(Of String)), sheet_name As String)

        ' No path is given, so a blank book is created.
        If Not open_excel_book() Then
            Exit Sub
        End If

        'book内に１シートしかないことが前提
        remove_other_sheet()

        ' シート名称
        _work_sheet.Name = sheet_name

        ' 設定
        Dim line As List(Of String)
        ' List indexes are 0-based and sheet indexes 1-based, so list_output(0)(0) goes to A1 and
        ' list_output(2)(1) goes to B3. Each cell is written with its own COM call.
        For row As Integer = 0 To list_output.Count - 1
            line = list_output(row)
            For i As Integer = 0 To line.Count - 1
                ' set_value_in_cell releases the Range it receives.
                set_value_in_cell(_work_sheet.Cells(row + 1, i + 1), line(i))
            Next
        Next

        ' エクセルを表示
        _work_book.Application.Visible = True

        ' 解放
        free_excel_objects()

    End Sub

    ''' <summary>
    ''' セルに値を設定する
    ''' </summary>
    ''' <param name="cel"></param>
    ''' <param name="value"></param>
    Private Sub set_value_in_cell(cel As Microsoft.Office.Interop.Excel.Range, value As String)

        Try

            ' 値の設定を受け付けない場合がある
            Try
                ' CStr turns an empty cell's Nothing into "", so writing "" into an empty cell is
                ' skipped, as is writing a value the cell already shows.
                If CStr(cel.Value()) = value Then
                    Return
                End If
                ' A rejected write is ignored here, and the check below decides whether to retry.
                cel.Value() = value
            Catch
            End Try

            ' Excel can turn or reject some text, such as values that look like numbers or
            ' formulas. A leading apostrophe stores the value as literal text. The cell is read as
            ' text, so "007" turned into 7 no longer compares equal to the value.
            If CStr(cel.Value()) <> value Then
                Try
                    ' The message is shown only when the apostrophe form is also rejected.
                    cel.Value() = "'" + value
                Catch
                    MsgBox(My.Resources.mes_1803 + vbCrLf + vbCrLf + "> " + value, MsgBoxStyle.Exclamation)
                End Try
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' The cell is released even after a message or an exception, so callers must not use
            ' the Range after passing it in.
            Marshal.ReleaseComObject(cel)
            cel = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' 現在のExcelのバージョンがサポート対象かをチェックする
    ''' </summary>
    ''' <returns></returns>
    Private Function check_excel_version() As Boolean
        ' The version string is converted with CInt. From 2013 upward, message 1804 with "2013" is
        ' shown and False is returned; lower versions pass.
        If CInt(CommonInfo.get_version_info(CommonInfo.バージョン取得対象.Excel)) >= 2013 Then
            MsgBox(get_message(1804, "2013"))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 対訳一覧をエクセルに作成する
    ''' </summary>
    ''' <param name="list_word"></param>
    Public Sub create_対訳一覧(list_word As List(Of TaiyakuInfo))

        If Not open_excel_book() Then
            Exit Sub
        End If

        remove_other_sheet()

        ' Set again after open_excel_book, which already set it, and reset to Default at the end
        ' of this method.
        Cursor.Current = Cursors.WaitCursor

        ' シート名称
        _work_sheet.Name = My.Resources.mes_1805

        Dim rng_items As Microsoft.Office.Interop.Excel.Range
        ' A1 and B1 get the two header captions, so the data starts at row 2.
        rng_items = _work_sheet.Range("A1:B1")
        rng_items(1, 1).Value = My.Resources.mes_1806
        rng_items(1, 2).Value = My.Resources.mes_1807
        Marshal.ReleaseComObject(rng_items)
        rng_items = Nothing

        ' データ設定
        If Not is_empty(list_word) Then
            Dim last_row As Integer = list_word.Count - 1
            ' The bounds are 0..last_row by 0..2, and only columns 0 and 1 are filled. For 3 words
            ' this is data(2,2), written to A2:B4. Excel ignores the array elements that fall
            ' outside the two-column range.
            Dim data(last_row, 2) As Object
            Dim target As TaiyakuInfo
            For row As Integer = 0 To last_row
                target = list_word(row)
                data(row, 0) = target.source
                data(row, 1) = target.target
            Next
            ' 一括設定
            Dim rng_data As Microsoft.Office.Interop.Excel.Range = _work_sheet.Range("A2:B" + (2 + last_row).ToString)
            ' All rows are written in one COM call instead of one call per cell.
            rng_data.Value = data
            Marshal.ReleaseComObject(rng_data)
        End If

        ' エクセルを表示
        _work_book.Application.Visible = True

        ' 解放
        free_excel_objects()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' 対訳一覧をエクセルから読み込む
    ''' </summary>
    ''' <returns></returns>
    Public Function load_対訳一覧() As List(Of TaiyakuInfo)

        ' エクセルバージョンチェック
        If Not check_excel_version() Then
            ' A refused version returns Nothing, the same as a cancelled dialog.
            Return Nothing
        End If

        ' エクセルを開く
        open_excel_file(My.Resources.mes_1808)
        ' The Boolean from open_excel_file is not used. A Nothing book covers both a cancelled
        ' dialog and a failed open.
        If _work_book Is Nothing Then
            Return Nothing
        End If

        Cursor.Current = Cursors.WaitCursor

        Dim list_word As New List(Of TaiyakuInfo)
        Dim message_err As String = Nothing

        ' Last used row over columns A and B.
        Dim last_row As Integer = get_last_row(1, 2)
        ' An empty sheet, or one holding only the header row, gives 1 and yields an empty list.
        If last_row < 1 Then
            'データなし
        Else
            ' 一括取得
            Dim rng_data As Microsoft.Office.Interop.Excel.Range = _work_sheet.Range("A2:B" + last_row.ToString)
            ' A multi-cell Value is a 1-based 2D array, so data(1,1) is A2. For example, last_row
            ' 5 reads A2:B5, and after the decrement the loop runs over 4 rows.
            Dim data(,) As Object = rng_data.Value
            Marshal.ReleaseComObject(rng_data)

            last_row -= 1
            For row As Integer = 1 To last_row
                ' Rows with a blank source are skipped silently.
                If Not String.IsNullOrWhiteSpace(data(row, 1)) Then
                    Dim taiyaku_info As New TaiyakuInfo
                    taiyaku_info.source = data(row, 1)
                    taiyaku_info.target = data(row, 2)
                    ' A source without a target stops the read. The message is shown and Nothing
                    ' is returned instead of a partial list.
                    If String.IsNullOrWhiteSpace(taiyaku_info.target) Then
                        message_err = My.Resources.mes_1809
                        Exit For
                    End If
                    list_word.Add(taiyaku_info)
                End If
            Next

            If Not String.IsNullOrWhiteSpace(message_err) Then
                MsgBox(message_err)
                list_word = Nothing
            End If
        End If

        ' 解放
        free_excel_objects(True)

        Cursor.Current = Cursors.Default

        ' An empty list means no data. Nothing means a refused version, a cancelled or failed
        ' open, or a missing target.
        Return list_word

    End Function

#Region "翻訳する"

    ''' <summary>
    ''' シート内の使用範囲を求める
    ''' </summary>
    ''' <param name="sht">シート</param>
    ''' <returns>行数、列数/起点は 1 / listの要素は複数</returns>
    Private Function get_used_range(sht As Microsoft.Office.Interop.Excel.Worksheet) As List(Of Integer())

        Dim cell_positions As New List(Of Integer())
        ' Without an After argument, Find starts after the top-left cell, so the first hit depends
        ' on where the data lies.
        Dim rng_first As Microsoft.Office.Interop.Excel.Range = sht.Cells.Find("*")
        Dim rng_next As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim cel_range As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim address As String = Nothing

        If IsNothing(rng_first) Then
            ' データなし
            Return cell_positions
        End If

        ' A fresh Range at the current hit's address is used as the After argument for the next
        ' search.
        cel_range = sht.Range(rng_first.Address())

        Do
            ' 指定したセルから次のデータが存在するセルを取得する
            rng_next = sht.Cells.Find("*", cel_range, , , , XlSearchDirection.xlNext)
            Marshal.ReleaseComObject(cel_range)
            cel_range = Nothing
            cell_positions.Add({rng_next.Row, rng_next.Column})
            address = rng_next.Address()
            cel_range = sht.Range(address)
            Marshal.ReleaseComObject(rng_next)
            rng_next = Nothing
        Loop While Not rng_first.Address() = address

        Marshal.ReleaseComObject(cel_range)
        cel_range = Nothing
        Marshal.ReleaseComObject(rng_first)
        rng_first = Nothing

        ' Find's order follows Excel's saved search settings, so sorting gives a fixed row-major
        ' order: {3,1}, {3,2}, {4,1}.
        cell_positions.Sort(New AddressComparer)

        Return cell_positions

    End Function

    ''' <summary>
    ''' Orders {row, column} pairs by row and then by column. Sheet indexes are small enough that
    ''' subtraction cannot overflow.
    ''' </summary>
    Private Class AddressComparer
        Implements IComparer(Of Integer())
        Public Function Compare(x As Integer(), y As Integer()) As Integer Implements System.Collections.Generic.IComparer(Of Integer()).Compare
            If x(0) <> y(0) Then
                Return x(0) - y(0)
            Else
                Return x(1) - y(1)
            End If
        End Function
    End Class

    ''' <summary>
    ''' シェイプ群から全てのオリジナルテキストを取得する
    ''' </summary>
    ''' <param name="list_shapes"></param>
    ''' <param name="rng_target"></param>
    ''' <param name="list_shape_name"></param>
    ''' <param name="table_shape_text"></param>
    Private Sub get_org_in_shapes(list_shapes As List(Of Microsoft.Office.Interop.Excel.Shape), rng_target As Microsoft.Office.Interop.Excel.Range, ByRef list_shape_name As List(Of String), ByRef table_shape_text As Dictionary(Of String, String))

        ' Group shapes are not read themselves. Their members are copied into a new list and
        ' handled recursively with the same range and outputs.
        For Each shape As Microsoft.Office.Interop.Excel.Shape In list_shapes

            Dim target_text As String

            If shape.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then

                Dim list_group_shape As New List(Of Microsoft.Office.Interop.Excel.Shape)
                For Each group_item In shape.GroupItems
                    list_group_shape.Add(group_item)
                Next

                get_org_in_shapes(list_group_shape, rng_target, list_shape_name, table_shape_text)

            Else

                ' Shapes without a text frame, such as pictures, throw here, so target_text stays
                ' Nothing and the shape is skipped as having no text.
                On Error Resume Next
                target_text = Nothing
                target_text = shape.TextFrame.Characters().Text
                On Error GoTo 0

                ' Text that is blank after ModuleText.trim, or numeric text such as "123", is
                ' skipped. When rng_target is set, a shape is dropped only if neither its top-left
                ' nor its bottom-right cell lies in the range, so touching the range with one
                ' corner is enough to keep it.
                If String.IsNullOrWhiteSpace(ModuleText.trim(target_text)) Then
                    ' テキストなし
                ElseIf IsNumeric(target_text) Then
                    ' 数値は対象外
                ElseIf Not IsNothing(rng_target) AndAlso IsNothing(_app_excel.Intersect(rng_target, shape.TopLeftCell)) AndAlso IsNothing(_app_excel.Intersect(rng_target, shape.BottomRightCell)) Then
                    ' 範囲が存在する場合範囲外であれば、無視
                Else
                    ' テキストを保管
                    list_shape_name.Add(shape.Name)
                    ' A repeated shape name adds a second list entry, but the table keeps only the
                    ' last text.
                    table_shape_text(shape.Name) = target_text
                End If

            End If

            ' Each shape, including a group after its recursion, is released here, so the caller's
            ' list must not be used afterwards.
            Marshal.ReleaseComObject(shape)
            shape = Nothing

        Next

    End Sub

    ''' <summary>
    ''' テキスト情報
    ''' </summary>
    Private Class ExcelTextInfo

        ''' <summary>
        ''' Pairs a text entry with where it came from in the workbook: the sheet name, the cell
        ''' address and the shape name.
        ''' </summary>
        Public Property text_info As ModuleBean.TextInfo = Nothing

        ''' <summary>
        ''' シート名
        ''' </summary>
        Public Property sheet_name As String

        ''' <summary>
        ''' アドレス
        ''' </summary>
        Public Property address As String

        ''' <summary>
        ''' シェイプ名
        ''' </summary>
        Public Property shape_name As String

        ''' <summary>
        ''' Assigns the auto-property backing fields directly.
        ''' </summary>
        Public Sub New(text_info As ModuleBean.TextInfo, sheet_name As String, address As String, shape_name As String)
            _text_info = text_info
            _sheet_name = sheet_name
            _address = address
            _shape_name = shape_name
        End Sub

    End Class

#End Region

#End Region

End Module
