' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel), held in memory: an
' application with workbooks of sheets of cells. Workbooks load and save as the plain text format
' of the host stand-in (see Workbook.load / Workbook.save and the README). Only the members the
' add-ins call.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlDirection
        xlDown = -4121
        xlToLeft = -4159
        xlToRight = -4161
        xlUp = -4162
    End Enum

    Public Enum XlDVType
        xlValidateInputOnly = 0
        xlValidateList = 3
    End Enum

    Public Enum XlSearchDirection
        xlNext = 1
        xlPrevious = 2
    End Enum

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As Workbooks
        Public Property Selection As Object
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property LanguageSettings As New Global.Microsoft.Office.Core.LanguageSettings
        ''' <summary>Excel 2010's major version.</summary>
        Public ReadOnly Property Version As String = "14.0"

        Private _visible As Boolean
        ''' <summary>Showing an application that has no window here writes each workbook to a
        ''' file of the temporary folder and opens it with the desktop's opener, so the user sees what
        ''' was made.</summary>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                If Not value Then Return
                For Each book As Workbook In Workbooks
                    Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), book.Name & ".tsv")
                    book.save(path)
                    Try
                        Process.Start(New ProcessStartInfo("xdg-open", """" & path & """") With {.UseShellExecute = False})
                    Catch ex As ComponentModel.Win32Exception
                        Console.Error.WriteLine("Excel: " & path)
                    End Try
                Next
            End Set
        End Property

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Item(Workbooks.Count)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveWorkbook.Sheets
            End Get
        End Property

        Public Function Intersect(ByVal range1 As Range, ByVal range2 As Range) As Range
            Dim areas As New List(Of Integer())
            For Each a In range1.areas
                For Each b In range2.areas
                    Dim r1 = Math.Max(a(0), b(0)), c1 = Math.Max(a(1), b(1))
                    Dim r2 = Math.Min(a(2), b(2)), c2 = Math.Min(a(3), b(3))
                    If r1 <= r2 AndAlso c1 <= c2 Then areas.Add({r1, c1, r2, c2})
                Next
            Next
            Return If(areas.Count = 0, Nothing, New Range(range1.Worksheet, areas))
        End Function

        Public Function Union(ByVal range1 As Range, ByVal range2 As Range) As Range
            Return New Range(range1.Worksheet, range1.areas.Concat(range2.areas).ToList)
        End Function

        Public Sub Quit()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Inherits Global.Microsoft.Office.StandIn.Items(Of Workbook)
        Private ReadOnly _app As Application

        Friend Sub New(ByVal app As Application)
            _app = app
        End Sub

        ''' <summary>A new workbook of one sheet, or a copy of the template file's.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            ' The name comes from the current count, so after a close it can repeat an open book's
            ' name, whereas Excel keeps counting up.
            Dim book As New Workbook(_app, "Book" & (list.Count + 1))
            If Template Is Nothing Then
                book.Sheets.Add()
            Else
                book.load(Template)
            End If
            list.Add(book)
            Return book
        End Function

        Public Function Open(ByVal Filename As String) As Workbook
            Dim book = Add(Filename)
            book.FullName = IO.Path.GetFullPath(Filename)
            book.Name = IO.Path.GetFileName(Filename)
            Return book
        End Function

        Public Sub Close()
            list.Clear()
        End Sub

        Friend Sub remove(ByVal book As Workbook)
            list.Remove(book)
        End Sub
    End Class

    Public Class Workbook
        Public ReadOnly Property Application As Application
        Public ReadOnly Property Sheets As Sheets
        Public Property Name As String
        Public Property FullName As String
        Friend active_index As Integer = 1

        Friend Sub New(ByVal app As Application, ByVal name As String)
            Application = app
            Me.Name = name
            Sheets = New Sheets(Me)
        End Sub

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Sheets(Math.Min(active_index, Sheets.Count))
            End Get
        End Property

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            ' SaveChanges is ignored and nothing is written, whereas Excel saves the book first
            ' when it is True.
            Application.Workbooks.remove(Me)
        End Sub

        ''' <summary>Makes it the active workbook, the last of the list.</summary>
        Public Sub Activate()
            Application.Workbooks.list.Remove(Me)
            Application.Workbooks.list.Add(Me)
        End Sub

        ''' <summary>Reads the plain text form: tab-separated rows; a line "@sheet&lt;TAB&gt;name"
        ''' starts each sheet when there is more than one; \t \n \r \\ escape a cell's text.</summary>
        Public Sub load(ByVal path As String)
            Dim sheet As Worksheet = Nothing
            Dim row As Integer = 0
            For Each line As String In File.ReadAllLines(path, Encoding.UTF8)
                If line.StartsWith("@sheet" & vbTab) Then
                    sheet = Sheets.Add(After:=If(Sheets.Count = 0, Nothing, Sheets(Sheets.Count)))
                    sheet.Name = line.Substring(7)
                    row = 0
                    Continue For
                End If
                If sheet Is Nothing Then sheet = Sheets.Add()
                row += 1
                Dim fields = line.Split(vbTab)
                For col As Integer = 1 To fields.Length
                    If fields(col - 1) <> "" Then sheet.Cells(row, col).Value = unescape(fields(col - 1))
                Next
            Next
            If Sheets.Count = 0 Then Sheets.Add()
        End Sub

        Public Sub save(ByVal path As String)
            Dim sb As New StringBuilder
            For Each sheet As Worksheet In Sheets
                If Sheets.Count > 1 Then sb.Append("@sheet" & vbTab & sheet.Name & vbLf)
                Dim used = sheet.UsedRange
                For r As Integer = 1 To used.Row + used.Rows.Count - 1
                    Dim fields As New List(Of String)
                    For c As Integer = 1 To used.Column + used.Columns.Count - 1
                        fields.Add(escape(Convert.ToString(sheet.Cells(r, c).Value)))
                    Next
                    sb.Append(String.Join(vbTab, fields) & vbLf)
                Next
            Next
            File.WriteAllText(path, sb.ToString, New UTF8Encoding(False))
        End Sub

        Private Shared Function escape(ByVal s As String) As String
            Return s.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbLf, "\n").Replace(vbCr, "\r")
        End Function

        Private Shared Function unescape(ByVal s As String) As String
            Return System.Text.RegularExpressions.Regex.Replace(s, "\\(.)",
                Function(m) If(m.Value = "\t", vbTab, If(m.Value = "\n", vbLf, If(m.Value = "\r", vbCr, m.Groups(1).Value))))
        End Function
    End Class

    Public Class Sheets
        Inherits Global.Microsoft.Office.StandIn.Items(Of Worksheet)
        Private ReadOnly _book As Workbook

        Friend Sub New(ByVal book As Workbook)
            _book = book
        End Sub

        Default Public Shadows ReadOnly Property Item(ByVal index As Object) As Worksheet
            Get
                ' Unlike Excel, a name must match in case, and an unknown name or index raises a
                ' .NET exception rather than a COM one.
                If TypeOf index Is String Then Return list.First(Function(s) s.Name = index)
                Return list(CInt(index) - 1)
            End Get
        End Property

        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing) As Worksheet
            Dim sheet As New Worksheet(_book)
            sheet.Name = "Sheet" & (list.Count + 1)
            ' With neither Before nor After the sheet goes to the end and stays inactive, whereas
            ' Excel puts it before the active sheet and activates it.
            insert(sheet, Before, After)
            Return sheet
        End Function

        Friend Sub insert(ByVal sheet As Worksheet, ByVal before As Worksheet, ByVal after As Worksheet)
            If before IsNot Nothing Then
                list.Insert(list.IndexOf(before), sheet)
            ElseIf after IsNot Nothing Then
                list.Insert(list.IndexOf(after) + 1, sheet)
            Else
                list.Add(sheet)
            End If
        End Sub
    End Class

    Public Class Worksheet
        Friend Const MAX_ROW As Integer = 1048576
        Friend Const MAX_COLUMN As Integer = 16384
        Friend ReadOnly values As New Dictionary(Of Long, Object)
        Public ReadOnly Property Parent As Workbook
        Public Property Name As String

        Friend Sub New(ByVal book As Workbook)
            Parent = book
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Parent.Application
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return Parent.Sheets.list.IndexOf(Me) + 1
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, {New Integer() {1, 1, MAX_ROW, MAX_COLUMN}}.ToList)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return Cells.Rows
            End Get
        End Property

        ''' <summary>"A1" or "A1:B3".</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                ' Cell2 is ignored, unlike Excel, where Range(Cell1, Cell2) spans both; Cell1 must
                ' be A1 text, so a whole column such as "A:A" or a name raises a COMException.
                Dim parts = CStr(Cell1).Replace("$", "").Split(":"c)
                Dim a = parse_cell(parts(0)), b = parse_cell(parts(parts.Length - 1))
                Return New Range(Me, {New Integer() {Math.Min(a(0), b(0)), Math.Min(a(1), b(1)), Math.Max(a(0), b(0)), Math.Max(a(1), b(1))}}.ToList)
            End Get
        End Property

        Private Shared Function parse_cell(ByVal a1 As String) As Integer()
            Dim m = System.Text.RegularExpressions.Regex.Match(a1.ToUpper, "^([A-Z]{1,3})([0-9]+)$")
            If Not m.Success Then Throw New COMException("Range: " & a1)
            Dim col As Integer = 0
            For Each ch As Char In m.Groups(1).Value
                col = col * 26 + AscW(ch) - 64
            Next
            Dim row As Integer = CInt(m.Groups(2).Value)
            If col > MAX_COLUMN OrElse row < 1 OrElse row > MAX_ROW Then Throw New COMException("Range: " & a1)
            Return {row, col}
        End Function

        ''' <summary>From the first to the last cell holding a value.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                If values.Count = 0 Then Return Range("A1")
                Dim rows = values.Keys.Select(Function(k) CInt(k \ (MAX_COLUMN + 1)))
                Dim cols = values.Keys.Select(Function(k) CInt(k Mod (MAX_COLUMN + 1)))
                Return New Range(Me, {New Integer() {rows.Min, cols.Min, rows.Max, cols.Max}}.ToList)
            End Get
        End Property

        Friend Property value_at(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Dim v As Object = Nothing
                values.TryGetValue(CLng(row) * (MAX_COLUMN + 1) + col, v)
                Return v
            End Get
            Set(ByVal v As Object)
                Dim key As Long = CLng(row) * (MAX_COLUMN + 1) + col
                If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then
                    values.Remove(key)
                Else
                    values(key) = v
                End If
            End Set
        End Property

        ''' <summary>Copies the sheet, cells and all, before or after the given sheet.</summary>
        Public Sub Copy(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            Dim sheet As New Worksheet(Parent)
            sheet.Name = Name & " (2)"
            For Each kv In values
                sheet.values(kv.Key) = kv.Value
            Next
            ' With neither Before nor After the copy is appended to this book, whereas Excel puts
            ' it into a new workbook.
            Parent.Sheets.insert(sheet, If(TypeOf Before Is Worksheet, Before, Nothing), If(TypeOf After Is Worksheet, After, Nothing))
            sheet.Activate()
        End Sub

        Public Sub Activate()
            Parent.active_index = Index
            ' Excel brings back the sheet's own last selection on Activate; here the selection is
            ' always reset to A1.
            Application.Selection = Range("A1")
        End Sub

        ''' <summary>
        ''' Excel asks for confirmation while alerts are on and refuses to delete the only visible
        ''' sheet; here the sheet is removed at once, even the last one.
        ''' </summary>
        Public Sub Delete()
            Parent.Sheets.list.Remove(Me)
        End Sub
    End Class

    Public Class Validation
        Public Property Type As Integer = XlDVType.xlValidateInputOnly
    End Class

    ''' <summary>Cells of one sheet: a list of rectangular areas {row1, col1, row2, col2}.</summary>
    Public Class Range
        Implements IEnumerable
        Public ReadOnly Property Worksheet As Worksheet
        Friend ReadOnly areas As List(Of Integer())

        Friend Sub New(ByVal sheet As Worksheet, ByVal areas As List(Of Integer()))
            Worksheet = sheet
            Me.areas = areas
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Worksheet.Application
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Worksheet, areas) With {._by_rows = True}
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Worksheet, areas) With {._by_columns = True}
            End Get
        End Property
        Private _by_rows, _by_columns As Boolean

        Public ReadOnly Property Count As Integer
            Get
                If _by_rows Then Return areas(0)(2) - areas(0)(0) + 1
                If _by_columns Then Return areas(0)(3) - areas(0)(1) + 1
                Return areas.Sum(Function(a) CLng(a(2) - a(0) + 1) * (a(3) - a(1) + 1))
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return areas(0)(0)
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return areas(0)(1)
            End Get
        End Property

        ''' <summary>(row, column) from the range's top left, or the n-th cell row by row.</summary>
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Range
            Get
                Dim a = areas(0)
                Dim r As Integer, c As Integer
                If ColumnIndex Is Nothing Then
                    Dim width As Integer = a(3) - a(1) + 1
                    r = a(0) + (CInt(RowIndex) - 1) \ width
                    c = a(1) + (CInt(RowIndex) - 1) Mod width
                Else
                    r = a(0) + CInt(RowIndex) - 1
                    c = a(1) + CInt(ColumnIndex) - 1
                End If
                Return New Range(Worksheet, {New Integer() {r, c, r, c}}.ToList)
            End Get
        End Property

        ''' <summary>One cell's value, or a 1-based (row, column) array of the first area's.</summary>
        Public Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
            Get
                Dim a = areas(0)
                If Count = 1 Then Return Worksheet.value_at(a(0), a(1))
                ' VB bounds make this array start at 0 in both dimensions, with row 0 and column 0
                ' left empty; Excel's array starts at 1, though the upper bounds are the same.
                Dim data(a(2) - a(0) + 1, a(3) - a(1) + 1) As Object
                For r As Integer = a(0) To a(2)
                    For c As Integer = a(1) To a(3)
                        data(r - a(0) + 1, c - a(1) + 1) = Worksheet.value_at(r, c)
                    Next
                Next
                Return data
            End Get
            Set(ByVal v As Object)
                Dim a = areas(0)
                If TypeOf v Is Array AndAlso CType(v, Array).Rank = 2 Then
                    Dim arr As Array = v
                    For r As Integer = 0 To arr.GetLength(0) - 1
                        For c As Integer = 0 To arr.GetLength(1) - 1
                            If a(0) + r <= a(2) AndAlso a(1) + c <= a(3) Then
                                Worksheet.value_at(a(0) + r, a(1) + c) = arr.GetValue(r + arr.GetLowerBound(0), c + arr.GetLowerBound(1))
                            End If
                        Next
                    Next
                    Return
                End If
                For Each cel As Range In Me
                    ' Text is stored as given, so "12" stays a string, whereas Excel turns
                    ' number-like text into a number; only the leading apostrophe is dropped, as
                    ' in Excel.
                    Worksheet.value_at(cel.Row, cel.Column) = If(TypeOf v Is String AndAlso CStr(v).StartsWith("'"), CStr(v).Substring(1), v)
                Next
            End Set
        End Property

        ''' <summary>
        ''' Each Range gets a new input-only Validation, so it shows no cell's rule and a Type set
        ''' through it is lost, unlike Excel.
        ''' </summary>
        Public ReadOnly Property Validation As New Validation

        Public Function Address(Optional ByVal RowAbsolute As Object = True, Optional ByVal ColumnAbsolute As Object = True) As String
            ' Both arguments are ignored, so the address is always absolute, such as "$A$1:$B$3",
            ' where Excel gives "A1:B3" when both are False.
            Return String.Join(",", areas.Select(Function(a) name_of(a(0), a(1)) & If(a(0) = a(2) AndAlso a(1) = a(3), "", ":" & name_of(a(2), a(3)))))
        End Function

        Private Shared Function name_of(ByVal r As Integer, ByVal c As Integer) As String
            Dim letters As String = ""
            Do While c > 0
                letters = ChrW(65 + (c - 1) Mod 26) & letters
                c = (c - 1) \ 26
            Loop
            Return "$" & letters & "$" & r
        End Function

        ''' <summary>The last filled cell before an empty one, or the first filled after empty
        ''' ones, in the given direction (Ctrl + arrow).</summary>
        Public ReadOnly Property [End](ByVal Direction As XlDirection) As Range
            Get
                Dim dr = If(Direction = XlDirection.xlUp, -1, If(Direction = XlDirection.xlDown, 1, 0))
                Dim dc = If(Direction = XlDirection.xlToLeft, -1, If(Direction = XlDirection.xlToRight, 1, 0))
                Dim r = Row, c = Column
                Dim inside = Function(rr As Integer, cc As Integer) rr >= 1 AndAlso cc >= 1 AndAlso rr <= Worksheet.MAX_ROW AndAlso cc <= Worksheet.MAX_COLUMN
                Dim filled = Function(rr As Integer, cc As Integer) Worksheet.value_at(rr, cc) IsNot Nothing
                If filled(r, c) AndAlso inside(r + dr, c + dc) AndAlso filled(r + dr, c + dc) Then
                    Do While inside(r + dr, c + dc) AndAlso filled(r + dr, c + dc)
                        r += dr : c += dc
                    Loop
                Else
                    Do While inside(r + dr, c + dc)
                        r += dr : c += dc
                        If filled(r, c) Then Exit Do
                    Loop
                End If
                Return Item(r - Row + 1, c - Column + 1)
            End Get
        End Property

        ''' <summary>The next cell after After (row by row, wrapping) whose text holds What;
        ''' "*" finds any filled cell.</summary>
        Public Function Find(ByVal What As Object, Optional ByVal After As Object = Nothing, Optional ByVal LookIn As Object = Nothing,
                             Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing,
                             Optional ByVal SearchDirection As XlSearchDirection = XlSearchDirection.xlNext) As Range
            ' Only the exact text "*" matches every cell, LookIn, LookAt and SearchOrder are
            ' ignored, and the whole sheet is searched rather than just this range as in Excel.
            Dim keys = Worksheet.values.Keys.Where(Function(k) CStr(What) = "*" OrElse CStr(Worksheet.values(k)).Contains(CStr(What))).OrderBy(Function(k) k).ToList
            If SearchDirection = XlSearchDirection.xlPrevious Then keys.Reverse()
            If keys.Count = 0 Then Return Nothing
            Dim start As Long = If(After Is Nothing, -1, CLng(CType(After, Range).Row) * (Worksheet.MAX_COLUMN + 1) + CType(After, Range).Column)
            Dim key = keys.FirstOrDefault(Function(k) If(SearchDirection = XlSearchDirection.xlNext, k > start, k < start))
            If key = 0 Then key = keys(0)
            Dim rr = CInt(key \ (Worksheet.MAX_COLUMN + 1)), cc = CInt(key Mod (Worksheet.MAX_COLUMN + 1))
            Return New Range(Worksheet, {New Integer() {rr, cc, rr, cc}}.ToList)
        End Function

        Public Sub Activate()
            Worksheet.Activate()
            Application.Selection = Me
        End Sub

        Public Sub [Select]()
            ' Excel raises an error when selecting a range on a sheet that is not active; here the
            ' sheet is activated first.
            Activate()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return cells_of().GetEnumerator
        End Function

        Private Iterator Function cells_of() As IEnumerable(Of Range)
            For Each a In areas
                For r As Integer = a(0) To a(2)
                    For c As Integer = a(1) To a(3)
                        Yield New Range(Worksheet, {New Integer() {r, c, r, c}}.ToList)
                    Next
                Next
            Next
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>A drawing on a sheet. The stand-in's sheets hold none.</summary>
    Public Class Shape
        Public Property Name As String
        Public Property Type As Global.Microsoft.Office.Core.MsoShapeType
        Public ReadOnly Property GroupItems As New List(Of Shape)
        Public Property TopLeftCell As Range
        Public Property BottomRightCell As Range
        Public ReadOnly Property TextFrame As New TextFrame
    End Class

    Public Class TextFrame
        Private ReadOnly _characters As New Characters

        Public Function Characters() As Characters
            Return _characters
        End Function
    End Class

    Public Class Characters
        Public Property Text As String
    End Class

End Namespace
