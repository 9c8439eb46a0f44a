' The host stand-in's window: the ribbon's controls as real controls, each forwarding to the
' ribbon control and reflecting its state back, a choice of the open documents, and a plain view
' of the active document whose selection is the application's selection. The view is refreshed
' after each ribbon action, and after each click or key in a menu or a dialog of the add-in.
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Word = Microsoft.Office.Interop.Word

Public Class HostForm
    Inherits Form
    Implements IMessageFilter

    Private ReadOnly _loaded As AddinHost.LoadedAddin
    Private ReadOnly _ribbon_panel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True}
    Private ReadOnly _view As New Panel With {.Dock = DockStyle.Fill}
    ''' <summary>Copies each ribbon control's state to its window control.</summary>
    Private ReadOnly _sync As New List(Of Action)
    Private _refresh_view As Action
    Private _updating As Boolean
    Private ReadOnly _documents As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>Set by a click or key outside this window: the view is refreshed when this window's thread is idle (Mono raises Idle on every thread's message loop).</summary>
    Private _acted As Boolean

    Public Sub New(ByVal loaded As AddinHost.LoadedAddin)
        _loaded = loaded
        ClientSize = New Size(1200, 720)
        Controls.Add(_view)
        Controls.Add(_ribbon_panel)
        For Each rtab In loaded.Ribbon.Tabs
            For Each group In rtab.Groups
                Dim box As New FlowLayoutPanel With {.AutoSize = True, .BorderStyle = BorderStyle.FixedSingle, .MaximumSize = New Size(1150, 0)}
                box.Controls.Add(New Label With {.Text = rtab.Label & " / " & group.Label, .AutoSize = True})
                For Each ctl In group.Items
                    Dim c = make_control(ctl)
                    If c IsNot Nothing Then box.Controls.Add(c)
                Next
                _ribbon_panel.Controls.Add(box)
            Next
        Next
        Dim save As New Button With {.Text = "Save", .AutoSize = True}
        AddHandler save.Click, Sub() save_document()
        _ribbon_panel.Controls.Add(save)
        Select Case loaded.Kind
            Case "excel" : build_excel_view()
            Case "word" : build_word_view()
            Case "powerpoint" : build_powerpoint_view()
        End Select
        _view.Controls.Add(_documents)
        AddHandler _documents.SelectedIndexChanged, Sub() If Not _updating Then run(Sub() documents()(_documents.SelectedIndex).Activate())
        after_action()
        Application.AddMessageFilter(Me)
        AddHandler Application.Idle, Sub() If _acted AndAlso Not InvokeRequired Then _acted = False : after_action()
        AddHandler FormClosing, Sub() _loaded.Ribbon.RaiseClose()
    End Sub

    ''' <summary>Notes a click or key in another window (a menu of the ribbon, a dialog).</summary>
    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Const WM_KEYUP As Integer = &H101, WM_LBUTTONUP As Integer = &H202
        If m.Msg = WM_KEYUP OrElse m.Msg = WM_LBUTTONUP Then
            Dim target = Control.FromHandle(m.HWnd)
            If target Is Nothing OrElse target.FindForm() IsNot Me Then _acted = True
        End If
        Return False
    End Function

    ''' <summary>The application's open documents; the active one is the last.</summary>
    Private Function documents() As List(Of Object)
        Select Case _loaded.Kind
            Case "excel" : Return CType(_loaded.Application, Excel.Application).Workbooks.Cast(Of Object).ToList
            Case "word" : Return CType(_loaded.Application, Word.Application).Documents.Cast(Of Object).ToList
            Case Else : Return CType(_loaded.Application, PowerPoint.Application).Presentations.Cast(Of Object).ToList
        End Select
    End Function

    Private Function make_control(ByVal ctl As RibbonControl) As Control
        If TypeOf ctl Is RibbonButton Then
            Dim rb = CType(ctl, RibbonButton)
            Dim b As New Button With {.AutoSize = True, .Name = rb.Name, .Image = rb.Image, .TextImageRelation = TextImageRelation.ImageAboveText}
            AddHandler b.Click, Sub() run(AddressOf rb.RaiseClick)
            _sync.Add(Sub() b.Text = rb.Label)
            Return b
        ElseIf TypeOf ctl Is RibbonCheckBox Then
            Dim rc = CType(ctl, RibbonCheckBox)
            Dim c As New CheckBox With {.AutoSize = True, .Name = rc.Name, .AutoCheck = False}
            AddHandler c.Click, Sub() run(AddressOf rc.RaiseClick)
            _sync.Add(Sub()
                          c.Text = rc.Label
                          c.Checked = rc.Checked
                      End Sub)
            Return c
        ElseIf TypeOf ctl Is RibbonDropDown Then
            Dim rd = CType(ctl, RibbonDropDown)
            Dim c As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Name = rd.Name, .Width = 150}
            AddHandler c.SelectedIndexChanged, Sub() If Not _updating Then run(Sub() rd.RaiseSelectionChanged(c.SelectedIndex))
            _sync.Add(Sub()
                          c.Items.Clear()
                          c.Items.AddRange(rd.Items.Select(Function(i) CObj(i.Label)).ToArray)
                          c.SelectedIndex = rd.SelectedItemIndex
                      End Sub)
            Return labelled(rd, c)
        ElseIf TypeOf ctl Is RibbonComboBox Then
            Dim rc = CType(ctl, RibbonComboBox)
            Dim c As New ComboBox With {.Name = rc.Name, .Width = 60}
            AddHandler c.TextChanged, Sub() If Not _updating Then run(Sub() rc.RaiseTextChanged(c.Text))
            _sync.Add(Sub()
                          c.Items.Clear()
                          c.Items.AddRange(rc.Items.Select(Function(i) CObj(i.Label)).ToArray)
                          c.Text = rc.Text
                      End Sub)
            Return labelled(rc, c)
        End If
        Return New Label With {.Text = "|", .AutoSize = True}
    End Function

    Private Function labelled(ByVal ctl As RibbonControl, ByVal c As Control) As Control
        Dim p As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        Dim l As New Label With {.AutoSize = True}
        _sync.Add(Sub() l.Text = ctl.Label)
        p.Controls.Add(l)
        p.Controls.Add(c)
        Return p
    End Function

    ''' <summary>Runs a ribbon action, then shows its effects.</summary>
    Private Sub run(ByVal action As Action)
        Try
            action()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, Text)
        End Try
        after_action()
    End Sub

    Private Sub after_action()
        _updating = True
        For Each s In _sync
            s()
        Next
        Dim docs = documents()
        _documents.Items.Clear()
        _documents.Items.AddRange(docs.Select(Function(d) CObj(d.Name)).ToArray)
        _documents.SelectedIndex = docs.Count - 1
        Dim path As String = docs.Last.FullName
        Text = _loaded.Kind & " - " & If(String.IsNullOrEmpty(path), docs.Last.Name, path)
        _refresh_view()
        _updating = False
    End Sub

    Private Sub save_document()
        Dim doc As Object = documents().Last
        Dim path As String = doc.FullName
        If String.IsNullOrEmpty(path) Then
            Using sfd As New SaveFileDialog With {.FileName = doc.Name & ".txt"}
                If sfd.ShowDialog(Me) <> DialogResult.OK Then Return
                path = sfd.FileName
            End Using
        End If
        doc.save(path)
        doc.FullName = path
    End Sub

#Region "document views"
    Private Sub build_excel_view()
        Dim app = CType(_loaded.Application, Excel.Application)
        Dim sheets As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
        Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
        _view.Controls.Add(grid)
        _view.Controls.Add(sheets)
        AddHandler sheets.SelectedIndexChanged, Sub() If Not _updating Then run(Sub() app.Sheets(sheets.SelectedIndex + 1).Activate())
        AddHandler grid.CellEndEdit, Sub(s, e) app.ActiveSheet.Cells(e.RowIndex + 1, e.ColumnIndex + 1).Value = grid(e.ColumnIndex, e.RowIndex).Value
        AddHandler grid.SelectionChanged,
            Sub()
                If _updating OrElse grid.SelectedCells.Count = 0 Then Return
                Dim cells = grid.SelectedCells.Cast(Of DataGridViewCell).OrderBy(Function(c) c.RowIndex).ThenBy(Function(c) c.ColumnIndex)
                Dim sheet As Excel.Worksheet = app.ActiveSheet
                Dim sel As Excel.Range = Nothing
                For Each c In cells
                    Dim cell = sheet.Cells(c.RowIndex + 1, c.ColumnIndex + 1)
                    sel = If(sel Is Nothing, cell, app.Union(sel, cell))
                Next
                app.Selection = sel
            End Sub
        _refresh_view =
            Sub()
                Dim sheet As Excel.Worksheet = app.ActiveSheet
                sheets.Items.Clear()
                For Each s As Excel.Worksheet In app.Sheets
                    sheets.Items.Add(s.Name)
                Next
                sheets.SelectedIndex = sheet.Index - 1
                Dim used = sheet.UsedRange
                ' Unlike Excel, which shows the whole sheet, the grid reaches only two columns and
                ' five rows past the used range, with at least 8 columns and 20 rows: data in
                ' A1:C10 gives max(1+3+2, 8) = 8 columns and max(1+10+5, 20) = 20 rows.
                grid.ColumnCount = Math.Max(used.Column + used.Columns.Count + 2, 8)
                grid.RowCount = Math.Max(used.Row + used.Rows.Count + 5, 20)
                For c As Integer = 0 To grid.ColumnCount - 1
                    grid.Columns(c).HeaderText = sheet.Cells(1, c + 1).Address().Split("$"c)(1)
                    grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                For r As Integer = 0 To grid.RowCount - 1
                    grid.Rows(r).HeaderCell.Value = (r + 1).ToString
                    For c As Integer = 0 To grid.ColumnCount - 1
                        grid(c, r).Value = sheet.Cells(r + 1, c + 1).Value
                    Next
                Next
                ' The application's selection, as far as the grid shows it.
                Dim sel = TryCast(app.Selection, Excel.Range)
                If sel Is Nothing OrElse sel.Worksheet IsNot sheet Then Return
                Dim shown = app.Intersect(sel, sheet.Range("A1:" & sheet.Cells(grid.RowCount, grid.ColumnCount).Address()))
                If shown Is Nothing Then Return
                grid.CurrentCell = grid(shown.Column - 1, shown.Row - 1)
                For Each cell As Excel.Range In shown
                    grid(cell.Column - 1, cell.Row - 1).Selected = True
                Next
            End Sub
    End Sub

    Private Sub build_word_view()
        Dim app = CType(_loaded.Application, Word.Application)
        ' Unlike Word, the text can't be edited here; only a selection made in it reaches the
        ' document, on each mouse or key release.
        Dim text As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .HideSelection = False}
        Dim comments As New ListBox With {.Dock = DockStyle.Bottom, .Height = 150}
        _view.Controls.Add(text)
        _view.Controls.Add(comments)
        ' The box shows each paragraph end "\r" as a line break of two characters.
        Dim to_doc = Function(p As Integer) p - text.Text.Substring(0, p).Split(vbLf).Length + 1
        Dim select_doc = Sub()
                             If _updating Then Return
                             Dim s = to_doc(text.SelectionStart)
                             app.ActiveDocument.Range(s, s + to_doc(text.SelectionStart + text.SelectionLength) - s).Select()
                         End Sub
        AddHandler text.MouseUp, Sub() select_doc()
        AddHandler text.KeyUp, Sub() select_doc()
        _refresh_view =
            Sub()
                Dim doc = app.ActiveDocument
                Dim content = doc.Range.Text
                text.Text = content.Replace(vbCr, vbCrLf)
                Dim sel = app.Selection.Range
                Dim from_doc = Function(p As Integer) p + content.Substring(0, p).Count(Function(ch) ch = vbCr)
                text.Select(from_doc(sel.Start), from_doc(sel.End) - from_doc(sel.Start))
                comments.Items.Clear()
                For Each c As Word.Comment In doc.Comments
                    comments.Items.Add(c.Author & ": " & c.Range.Text & "  [" & c.Scope.Text & "]")
                Next
            End Sub
    End Sub

    Private Sub build_powerpoint_view()
        Dim app = CType(_loaded.Application, PowerPoint.Application)
        Dim slides As New ListBox With {.Dock = DockStyle.Left, .Width = 150, .SelectionMode = SelectionMode.MultiExtended}
        ' Unlike PowerPoint's slide view, the shapes of the selected slides are shown only as
        ' text: each table row as "| a | b |", group members indented by two spaces, and each tag
        ' as "[name] value".
        Dim shapes As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both}
        _view.Controls.Add(shapes)
        _view.Controls.Add(slides)
        Dim show_shapes =
            Sub()
                Dim sb As New Text.StringBuilder
                For Each sld As PowerPoint.Slide In app.ActiveWindow.Selection.SlideRange
                    If sld.Parent IsNot app.ActivePresentation Then Continue For
                    sb.AppendLine("--- " & sld.SlideIndex)
                    For Each shp As PowerPoint.Shape In sld.Shapes
                        describe(sb, shp, "")
                    Next
                Next
                shapes.Text = sb.ToString
            End Sub
        AddHandler slides.SelectedIndexChanged,
            Sub()
                If _updating Then Return
                Dim all = app.ActivePresentation.Slides
                app.ActiveWindow.Selection.SlideRange = New PowerPoint.SlideRange(slides.SelectedIndices.Cast(Of Integer).Select(Function(i) all(i + 1)).ToList)
                show_shapes()
            End Sub
        _refresh_view =
            Sub()
                Dim all = app.ActivePresentation.Slides
                slides.Items.Clear()
                For i As Integer = 1 To all.Count
                    slides.Items.Add(i & ": " & String.Join(" ", (From s As PowerPoint.Shape In all(i).Shapes Where Not s.HasTable Select s.TextFrame.TextRange.Text).ToArray).Replace(vbCr, " "))
                Next
                For Each sld As PowerPoint.Slide In app.ActiveWindow.Selection.SlideRange
                    If sld.SlideIndex > 0 AndAlso sld.Parent Is app.ActivePresentation Then slides.SelectedIndices.Add(sld.SlideIndex - 1)
                Next
                show_shapes()
            End Sub
    End Sub

    Private Shared Sub describe(ByVal sb As Text.StringBuilder, ByVal shp As PowerPoint.Shape, ByVal indent As String)
        If shp.HasTable Then
            For Each r As PowerPoint.Row In shp.Table.Rows
                sb.AppendLine(indent & "| " & String.Join(" | ", (From c As PowerPoint.Cell In r.Cells Select c.Shape.TextFrame.TextRange.Text).ToArray))
            Next
        ElseIf shp.GroupItems.Count > 0 Then
            For Each s In shp.GroupItems
                describe(sb, s, indent & "  ")
            Next
        Else
            sb.AppendLine(indent & shp.TextFrame.TextRange.Text.Replace(ChrW(11), " / "))
        End If
        For i As Integer = 1 To shp.Tags.Count
            sb.AppendLine(indent & "  [" & shp.Tags.Name(i) & "] " & shp.Tags.Value(i))
        Next
    End Sub
#End Region
End Class
