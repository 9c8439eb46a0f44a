' Attaches shared WinForms behavior to forms, grids and rich text boxes through setup routines
' that callers run once per control, each adding event handlers. Grid setup makes a header click
' on a checkbox column set every editable row at once. It also opens combobox dropdowns on a
' single click or F2, and writes the chosen item's "value" column back to the cell when a dropdown
' closes. Form setup adds key shortcuts using KeyPreview, and Enter handling climbs the parent
' chain to a hidden label whose Tag holds the button to click. The helpers return the first
' selected cell or row, and treat a whole-row selection as no selection.
Imports System.Windows.Forms


Module ModuleControl

    ' Swap selected language
    Friend Sub swap_lang_combo(ByVal combo1 As ComboBoxLanguage, ByVal combo2 As ComboBoxLanguage)

        Dim lang1 As ModuleConstants.Language
        Dim lang2 As ModuleConstants.Language

        lang1 = combo1.SelectedLanguage
        lang2 = combo2.SelectedLanguage
        ' Both languages are read before either combo changes, and the check runs first, so a swap
        ' is all or nothing: if either combo cannot take the other's language, both keep their
        ' selections.
        If combo1.contain_language(lang2) = False OrElse combo2.contain_language(lang1) = False Then
            MsgBox(My.Resources.mes_0802)
            Exit Sub
        End If

        combo1.SelectedLanguage = lang2
        combo2.SelectedLanguage = lang1

    End Sub

    ''' <summary>
    ''' Call once per grid: every call adds the handlers again, and two check handlers would invert
    ''' a clicked cell twice, leaving it unchanged.
    ''' </summary>
    Sub set_check_data_grid_view(grid As DataGridView)
        ' A click on a column header arrives with RowIndex -1, which check_all_check_cell treats
        ' as "set the whole column".
        AddHandler grid.CellClick, AddressOf check_all_check_cell
        ' Mono raises no CellClick for a header click, only ColumnHeaderMouseClick.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then AddHandler grid.ColumnHeaderMouseClick, Sub(s, e) check_all_check_cell(s, New DataGridViewCellEventArgs(e.ColumnIndex, -1))
        'F2 press on combocell to open dropdown
        AddHandler grid.KeyDown, AddressOf keydown_on_combo
        AddHandler grid.KeyUp, AddressOf keyup_on_combo
        ' This second CellClick handler runs after check_all_check_cell because handlers fire in
        ' the order they were attached.
        AddHandler grid.CellClick, AddressOf open_combo_in_grid

        ' Only columns that exist at this moment get the tooltip; columns added later get none.
        For Each column As DataGridViewColumn In grid.Columns
            If TypeOf column Is DataGridViewCheckBoxColumn Then
                column.ToolTipText = My.Resources.mes_0801
            End If
        Next
    End Sub

    Sub open_combo_in_grid(sender As Object, e As DataGridViewCellEventArgs)
        With CType(sender, DataGridView)
            ' Both indexes must be checked, because -1 marks the header row or the row-header
            ' column, which cannot be edited.
            If e.ColumnIndex >= 0 _
            AndAlso TypeOf .Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn _
            AndAlso e.RowIndex >= 0 _
            AndAlso .Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly = False Then
                .BeginEdit(True)
            End If
        End With
    End Sub

    Private Sub check_all_check_cell(sender As Object, e As DataGridViewCellEventArgs)
        With CType(sender, DataGridView)
            ' A header click sets the whole column, while a body click inverts one cell; clicks
            ' outside checkbox columns are ignored.
            If e.ColumnIndex >= 0 AndAlso TypeOf .Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                If e.RowIndex < 0 Then
                    'check mode which will be create from mouse click or ctrll+mouseclick
                    Dim is_check_mode As Boolean = False
                    ' Decides the target value: if any editable, real row is unchecked, every
                    ' editable cell becomes checked; otherwise every one becomes unchecked. For
                    ' example, True, False, True gives all True, and a second header click then
                    ' gives all False.
                    For Each row As DataGridViewRow In .Rows
                        If row.IsNewRow = False Then
                            Dim cell As DataGridViewCell = row.Cells(e.ColumnIndex)
                            ' Read-only cells are skipped here and in the setting loop below, so
                            ' they neither affect the decision nor change. A cell with no value
                            ' compares equal to False, so it counts as unchecked.
                            If cell.ReadOnly = False AndAlso cell.Value = False Then
                                'one of unchecked
                                is_check_mode = True
                                Exit For
                            End If
                        End If
                    Next

                    'cancel CurrentCell for hide cell enable checkbox in checkbox column
                    Dim prev_selected_cell As DataGridViewCell = .CurrentCell
                    ' The previous current cell is kept and restored below; if it was Nothing, the
                    ' grid is left with no current cell.
                    .CurrentCell = Nothing

                    'SetAllCheckBoxColumn
                    For Each row As DataGridViewRow In .Rows
                        If row.IsNewRow = False
                            Dim cell As DataGridViewCell = row.Cells(e.ColumnIndex)
                            If cell.ReadOnly = False Then cell.Value = is_check_mode
                        End If
                    Next

                    'get back selected cell which hides by cancel CurrentCell
                    .CurrentCell = prev_selected_cell
                Else
                    'invert value on one cell
                    With CType(.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)
                        If .ReadOnly = False Then
                            Dim val As Boolean = False
                            ' When Value is empty or not a Boolean string, TryParse leaves val
                            ' False, so the click sets the cell to True.
                            Boolean.TryParse(.Value, val)
                            ' The inverted value and the exact cell are passed on; the cell's own
                            ' Value is not written here.
                            set_clicked_check_value(sender, CType(sender, DataGridView).Rows(e.RowIndex).Cells(e.ColumnIndex), Not val)
                        End If
                    End With
                End If
            End If
        End With
    End Sub

    Private Sub keydown_on_combo(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        With CType(sender, DataGridView)
            If e.KeyCode = Keys.F2  'make handler for F2
                Dim selected_cell As DataGridViewCell = get_selected_cell(CType(sender, DataGridView))
                If Not IsNothing(selected_cell) Then
                    If selected_cell.RowIndex >= 0 AndAlso TypeOf selected_cell Is DataGridViewComboBoxCell
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub keyup_on_combo(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        With CType(sender, DataGridView)
            ' Works on key release; marking the key handled keeps the grid from processing this F2
            ' further.
            If e.KeyCode = Keys.F2  'make handler for F2
                Dim selected_cell As DataGridViewCell = get_selected_cell(CType(sender, DataGridView))
                If Not IsNothing(selected_cell) Then
                    If selected_cell.RowIndex >= 0 AndAlso TypeOf selected_cell Is DataGridViewComboBoxCell AndAlso Not selected_cell.ReadOnly
                        e.Handled = True
                        ' BeginEdit(False) starts editing without selecting all text.
                        ' EditingControl exists only after editing has begun, so the dropdown is
                        ' opened afterwards.
                        .BeginEdit(False)
                        CType(.EditingControl, DataGridViewComboBoxEditingControl).DroppedDown = True
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub open_combo_cell_F2(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)

        With CType(sender, DataGridView)
            Dim selected_cell As DataGridViewCell = get_selected_cell(CType(sender, DataGridView))

            If Not IsNothing(selected_cell) Then
                If selected_cell.RowIndex >= 0 AndAlso TypeOf selected_cell Is DataGridViewComboBoxCell

                    If Not IsNothing(.EditingControl) _
                    AndAlso TypeOf .EditingControl Is DataGridViewComboBoxEditingControl Then
                        With CType(.EditingControl, DataGridViewComboBoxEditingControl)
                            ' The grid is stored in the editing control's Tag because the KeyUp
                            ' handler below receives only the editing control as sender.
                            .Tag = sender
                            AddHandler .KeyUp, AddressOf open_combo_cell_F2_keyup_dropdown
                        End With
                    End If
                End If
            End If

        End With
    End Sub

    Private Sub open_combo_cell_F2_keyup_dropdown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        e.Handled = True
        Dim editing_control As DataGridViewComboBoxEditingControl = sender
        With CType(editing_control.Tag, DataGridView)
            Dim selected_cell As DataGridViewCell = get_selected_cell(CType(editing_control.Tag, DataGridView))

            If Not IsNothing(selected_cell) Then
                If selected_cell.RowIndex >= 0 AndAlso TypeOf selected_cell Is DataGridViewComboBoxCell

                    ' Ending the edit first and then sending Alt+Down to the focused control opens
                    ' the list. The handler then detaches itself, so it fires once per attachment.
                    .EndEdit()
                    SendKeys.Send("%{DOWN}")
                    RemoveHandler editing_control.KeyUp, AddressOf open_combo_cell_F2_keyup_dropdown
                End If
            End If

        End With
    End Sub

    Sub inhibit_rtf_paste(rtb As RichTextBox)
        AddHandler rtb.KeyDown, AddressOf RichTextBox_KeyDown
        rtb.LanguageOption = RichTextBoxLanguageOptions.UIFonts
        ' Besides trapping Ctrl+V, the box uses UI fonts for language handling and stops turning
        ' URLs into links.
        rtb.DetectUrls = False
    End Sub

    'make ctrl+v only inserting plain text
    Private Sub RichTextBox_KeyDown(sender As Object, e As KeyEventArgs)
        Dim rtb As RichTextBox = CType(sender, RichTextBox)
        If Not rtb.ReadOnly AndAlso rtb.Enabled Then
            ' KeyData must equal Ctrl+V exactly, so Ctrl+Shift+V and other paste keys are not
            ' intercepted. Only the clipboard's plain text replaces the selection, so no
            ' formatting is pasted.
            If e.KeyData = (Keys.V Or Keys.Control) Then
                e.Handled = True
                Dim untag As String = Clipboard.GetText()
                rtb.SelectedText = untag
            End If
        End If
    End Sub

    Sub add_common_key_press_event(frm As Form)
        AddHandler frm.KeyUp, AddressOf Form_KeyUp
        frm.KeyPreview = True
        ' When the form closes, it calls APP_WD.Activate; any exception from that call is
        ' swallowed.
        AddHandler frm.FormClosed, Sub()
                                       Try
                                           APP_WD.Activate()
                                       Catch
                                       End Try
                                   End Sub
    End Sub

    Private Sub Form_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.F2
                'move focus to the next grid
                If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                    Dim ctrls As New List(Of DataGridView)
                    For Each ctrl As Control In get_controls_by_type(GetType(DataGridView), CType(sender, Control))
                        ctrls.Add(CType(ctrl, DataGridView))
                    Next
                    If Not is_empty(ctrls) Then
                        Dim current_active As DataGridView = Nothing
                        For Each ctrl As Control In ctrls
                            ' Focused is true only for the control that holds input focus itself.
                            ' If focus is inside a grid's editing control, no grid matches and the
                            ' first grid is chosen.
                            If ctrl.Focused Then
                                current_active = CType(ctrl, DataGridView)
                            End If
                        Next
                        ' The list is doubled so index + 1 can never run past the end. With grids
                        ' [A,B,C] the list becomes [A,B,C,A,B,C]; IndexOf returns the first match,
                        ' so a focused C (index 2) yields index 3, which is A.
                        ctrls.AddRange(ctrls)
                        Dim control_focus_on As DataGridView = ctrls.Item(If(Not IsNothing(current_active), ctrls.IndexOf(current_active) + 1, 0))
                        If Not control_focus_on.Focused Then control_focus_on.Focus()
                    End If
                End If
            Case Keys.F4
                'get focus for word windows and not reduce
                APP_WD.Activate()
        End Select
    End Sub

    ''' <summary>
    ''' Searches depth-first: each control is added before its own children, in the order of each
    ''' Controls collection. The match is on the exact type, so subclasses of typ are not returned.
    ''' </summary>
    Private Function get_controls_by_type(typ As Type, container As Control) As List(Of Control)
        Dim all_ctrls As New List(Of Control)

        For Each ctrl As Control In container.Controls
            If ctrl.GetType() = typ Then
                all_ctrls.Add(ctrl)
            End If
            If ctrl.HasChildren Then
                all_ctrls.AddRange(get_controls_by_type(typ, ctrl))
            End If
        Next
        Return all_ctrls
    End Function

    Sub add_key_press_event(frm As Form, btn As Button, ky As Keys)
        ' Because KeyPreview is on, the key is caught whichever child has focus. Modifiers are not
        ' checked, so Ctrl or Shift with ky also triggers the click.
        AddHandler frm.KeyUp, Sub(sender As Object, e As System.Windows.Forms.KeyEventArgs)
                                  If e.KeyCode = ky Then
                                      btn.Focus()
                                      btn.PerformClick()
                                  End If
                              End Sub
        frm.KeyPreview = True
    End Sub

    Function get_center(ctrl As Control) As Drawing.Point
        With ctrl
            ' The halves are Doubles converted to Integer with banker's rounding: Left 10 and
            ' Width 5 give 12.5, which becomes 12.
            Return New Point(.Left + .Width / 2, .Top + .Height / 2)
        End With
    End Function

    'return nothing if nothing selected, otherwise selected cell
    Public Function get_selected_cell(grid As DataGridView) As DataGridViewCell
        With grid
            ' Only the first entry of SelectedCells is examined, so with several cells selected
            ' the result need not be the current cell.
            If .SelectedCells.Count = 0 Then
                'condition when ther is no selected cells
                Return Nothing
            End If
            'selected cell of index is -1, when whole  row is selected
            If .SelectedCells(0).RowIndex < 0 Then
                Return Nothing
            End If
            Return .SelectedCells(0)
        End With
    End Function

    Sub add_combo_one_click(grid As DataGridView)
        AddHandler grid.CellMouseUp, AddressOf Grid_CellMouseUp_combo_one_click
    End Sub

    'for one_click, on combobox elements in data grid
    Private Sub Grid_CellMouseUp_combo_one_click(sender As Object, e As DataGridViewCellMouseEventArgs)
        With CType(sender, DataGridView)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then
                Return
            End If
            Dim cell As DataGridViewCell = .Rows(e.RowIndex).Cells(e.ColumnIndex)
            If TypeOf cell Is DataGridViewComboBoxCell AndAlso Not cell.ReadOnly Then
                ' Making a cell current can scroll the grid sideways, so the previous first
                ' visible column is restored; index 0 needs no restoring.
                Dim prev_displayed_index As Integer = .FirstDisplayedScrollingColumnIndex

                .CurrentCell = cell 'cell can be disabled
                If prev_displayed_index > 0 Then
                    'get back displayed column index if open combo for some cell scrollling column index to zero
                    .FirstDisplayedScrollingColumnIndex = prev_displayed_index
                End If

                .BeginEdit(True) 'also works with False in windows env
                ' The cast relies on BeginEdit on a combobox cell having produced a combobox
                ' editing control.
                Dim editing_control As DataGridViewComboBoxEditingControl = CType(.EditingControl, DataGridViewComboBoxEditingControl)
                ' Removing the handler before adding it keeps exactly one DropDownClosed handler
                ' on the editing control, however many clicks reach it.
                RemoveHandler editing_control.DropDownClosed, AddressOf Grid_Cell_dropdown_closed
                AddHandler editing_control.DropDownClosed, AddressOf Grid_Cell_dropdown_closed
                editing_control.DroppedDown = True
            End If
        End With
    End Sub

    Private Sub Grid_Cell_dropdown_closed(sender As Object, e As System.EventArgs)
        Dim editing_control As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)
        With editing_control
            Dim grid As DataGridView = .EditingControlDataGridView
            Dim row As DataGridViewRow = grid.Rows(.EditingControlRowIndex)

            ' SelectedItem is cast to DataRowView, so the combo must be bound to a data view with
            ' a "value" column. When nothing is selected, the cell is left unchanged.
            Dim row_view As DataRowView = CType(.SelectedItem, DataRowView)
            If Not IsNothing(row_view) AndAlso Not IsNothing(grid.CurrentCell) Then
                grid.CurrentCell.Value = row_view.Row.Item("value")
            End If
        End With
    End Sub

    'get current selected row
    Public Function get_selected_row(grid As DataGridView, ByRef row As DataGridViewRow, Optional allow_new_row As Boolean = False) As Boolean
        With grid
            ' row is reset first, so the caller receives Nothing whenever the result is False. The
            ' grid's new-row placeholder is rejected unless allow_new_row is True.
            row = Nothing
            If .SelectedCells.Count = 0 Then
                'condition when ther is no selected cells
                Return False
            End If
            'selected cell of index is -1, when whole  row is selected
            If .SelectedCells(0).RowIndex < 0 Then
                Return False
            End If
            Dim r As DataGridViewRow = .Rows(.SelectedCells(0).RowIndex)
            If allow_new_row = False AndAlso r.IsNewRow Then
                Return False
            End If
            row = r
            Return True
        End With
    End Function

    ''' <summary>
    ''' container is late-bound and must expose a Controls collection. Call once per container,
    ''' because each call adds another label and more KeyPress handlers.
    ''' </summary>
    Sub add_enter_event(container As Object, perform_button As Button)

        With container

            Dim btn_info As New Label
            btn_info.Tag = perform_button
            btn_info.Name = "perform_button_info"
            btn_info.Visible = False
            .Controls.Add(btn_info)

            ' Only controls present now get the handler. The hidden label just added is a Label,
            ' so the walk skips it.
            add_enter_handler(.Controls)
        End With
    End Sub

    Private Sub add_enter_handler(controls As System.Windows.Forms.Control.ControlCollection)
        For Each ctrl As Control In controls
            If Not TypeOf ctrl Is Button AndAlso Not TypeOf ctrl Is Label Then
                ' Leaf controls get the Enter handler, while containers with children are walked
                ' into and get none themselves. Buttons and labels are skipped, so Enter keeps its
                ' normal effect on a focused button.
                If ctrl.GetType().GetProperty("Controls").GetValue(ctrl, Nothing).count = 0 Then
                    AddHandler ctrl.KeyPress, AddressOf Controls_KeyPress
                Else
                    add_enter_handler(ctrl.Controls)
                End If
            End If
        Next
    End Sub

    Private Sub Controls_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = ControlChars.Cr Then
            Dim container As Object = sender
            Dim perf_button As Button = Nothing
            ' Climbs the parent chain and stops at the nearest Panel or Form that holds the label,
            ' so an inner panel's button wins over the form's. Any control deriving from Panel
            ' counts, but containers that do not derive from Panel are passed over.
            Do
                container = container.Parent
                If TypeOf container Is Panel OrElse TypeOf container Is Form Then
                    If container.Controls.ContainsKey("perform_button_info") Then
                        perf_button = container.Controls("perform_button_info").tag
                        Exit Do
                    End If
                End If
            Loop While Not IsNothing(container) AndAlso Not TypeOf container Is Form

            If Not IsNothing(perf_button) Then
                perf_button.PerformClick()
            End If
        End If
    End Sub

End Module
