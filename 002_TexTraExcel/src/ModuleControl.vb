' Shared WinForms helpers that forms call to add behaviour to their own controls. They add
' check-all and single-click toggling to grid checkbox columns and open grid combo cells on a
' click or F2. They make RichTextBox paste plain text only, move focus between grids with
' Shift+F2, and press a registered button from a key or Enter. They also fill language combos from
' the Language enum. Each setup method attaches handlers defined in this module with AddHandler
' and never removes them, so the behaviour lasts as long as the control does.
Imports Microsoft.Office.Interop


Public Module ModuleControl

    Public time_last_update_lang_list As DateTime

    ''' <summary>スクロールバーの方向</summary>
    Public Enum スクロール方向
        水平
        垂直
    End Enum

    ''' <summary>
    ''' P/Invoke to user32 GetScrollInfo; the direction values 0 and 1 match SB_HORZ and SB_VERT,
    ''' and the caller must set cbSize and fMask in the ByRef structure before calling; a zero
    ''' return means no information was retrieved.
    ''' </summary>
    Public Declare Function get_scroll_info Lib "user32" Alias "GetScrollInfo" (ByVal h_wnd As IntPtr, ByVal direction As スクロール方向, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByRef scroll_info As ScrollInfo) As Integer

    ''' <summary>Set status of scroll bar</summary>
    ''' <remarks></remarks>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> Public Structure ScrollInfo
        ' The size of the structure, in bytes.
        ' cbSize must be set before each call to GetScrollInfo.
        Public cbSize As Integer
        '  The fMask member is a combination of ScrollInfoMasks members that 
        ' specify which scroll parameters to retrieve.
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.I4)> Public fMask As ScrollInfoMasks
        ' The minimum scrolling position.
        Public nMin As Integer
        '  The maximum scrolling position.
        Public nMax As Integer
        '  The page size. A scroll bar uses this value
        '  to determine the appropriate size of the proportional thumb.
        Public nPage As Integer
        '  The position of the scroll box.
        Public nPos As Integer
        '  The immediate position of a scroll box that the user is dragging.
        Public nTrackPos As Integer
    End Structure

    ''' <summary>
    ''' https://msdn.microsoft.com/en-us/library/windows/desktop/bb787537(v=vs.85).aspx
    ''' The fMask member can be a combination of the following values: </summary>
    ''' <remarks></remarks>
    Public Enum ScrollInfoMasks
        '  The nMin and nMax members contain the minimum and maximum values of the scrolling range.
        SIF_RANGE = 1
        '  The nPage member contains the page size.
        SIF_PAGE = 2
        '  The nPos member contains the scroll box position.
        SIF_POS = 4
        '  Disables the scroll bar instead of removing it when the new parameters make it unnecessary.
        SIF_DISABLENOSCROLL = 8
        '  The nTrackPos member contains the current position of the scroll box while the user is dragging it.
        SIF_TRACKPOS = 16
        '  Same as specifying (SIF_RANGE | SIF_PAGE | SIF_POS | SIF_TRACKPOS)
        SIF_ALL = (SIF_RANGE Or SIF_PAGE Or SIF_POS Or SIF_TRACKPOS)
    End Enum

#Region "グリッド"

    ''' <summary>グリッドのチェックボックス、コンボを設定する</summary>
    ''' <param name="grid">設定するグリッド</param>
    ''' <remarks></remarks>
    Public Sub set_check_data_grid_view(ByVal grid As DataGridView)
        '' チェックボックスイベントを設定
        AddHandler grid.CellClick, AddressOf check_all_check_cell
        ' Mono raises no CellClick for a header click, only ColumnHeaderMouseClick.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then AddHandler grid.ColumnHeaderMouseClick, Sub(s, e) check_all_check_cell(s, New DataGridViewCellEventArgs(e.ColumnIndex, -1))
        '　コンボボックス編集イベントを設定
        AddHandler grid.KeyDown, AddressOf keydown_on_combo
        AddHandler grid.KeyUp, AddressOf keyup_on_combo
        ' Both CellClick handlers run for every click in attachment order, but one acts only on
        ' checkbox columns and the other only on combo columns, so at most one of them does
        ' anything for a given cell.
        AddHandler grid.CellClick, AddressOf open_combo_in_grid

        ' Only columns already in the grid get the tooltip; checkbox columns added after this call
        ' get none.
        For Each co As DataGridViewColumn In grid.Columns
            If TypeOf co Is DataGridViewCheckBoxColumn Then
                ''ツールチップ設定
                co.ToolTipText = My.Resources.Resources.mes_0801
            End If
        Next
    End Sub

    ''' <summary>
    ''' コンボボックスを編集状態にする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Sub open_combo_in_grid(sender As Object, e As DataGridViewCellEventArgs)
        Dim grid As DataGridView = sender

        ' AndAlso short-circuits, so the column index is checked before Columns is indexed; a
        ' header click arrives with RowIndex -1 and is filtered out before Rows is indexed.
        If e.ColumnIndex >= 0 AndAlso
            TypeOf grid.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn AndAlso
            e.RowIndex >= 0 AndAlso
            grid.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly = False Then
            ' BeginEdit(True) selects the cell text. Read-only cells and the header cells never
            ' enter edit.
            grid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' グリッド内のチェックボックスに、すべて選択、すべて解除機能を追加する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Sub check_all_check_cell(sender As Object, e As DataGridViewCellEventArgs)
        Dim grid As DataGridView = sender

        ' ColumnIndex is -1 for a click on the row header, which is ignored here.
        If e.ColumnIndex >= 0 AndAlso TypeOf grid.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
            ''ヘッダクリック
            If e.RowIndex < 0 Then
                ' True when at least one editable cell is unchecked; the second loop then checks
                ' every editable cell, otherwise it clears them all. Example: editable values
                ' True, False, True give True and all become checked; True, True, True give False
                ' and all become cleared. Read-only cells are neither read nor written.
                Dim val_not_all_check As Boolean = False
                For Each row As DataGridViewRow In grid.Rows
                    If Not row.IsNewRow Then
                        Dim cell As DataGridViewCell = row.Cells(e.ColumnIndex)
                        If cell.ReadOnly = False AndAlso cell.Value = False Then
                            val_not_all_check = True
                            Exit For
                        End If
                    End If
                Next

                ''While the grid is editing, a value set to the current cell is cancelled.
                ''Clear the current cell and restore it after all cells are set.
                Dim current_cell As DataGridViewCell = grid.CurrentCell
                grid.CurrentCell = Nothing

                ' The new-row placeholder is skipped in both loops so it is never given a value
                ' and committed as a real row.
                For Each row As DataGridViewRow In grid.Rows
                    If Not row.IsNewRow Then
                        Dim cell As DataGridViewCell = row.Cells(e.ColumnIndex)
                        If cell.ReadOnly = False Then
                            cell.Value = val_not_all_check
                        End If
                    End If
                Next

                grid.CurrentCell = current_cell
            Else
                ' A single click toggles the cell directly instead of waiting for the grid's own
                ' edit cycle.
                Dim check_cell As DataGridViewCheckBoxCell = grid.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If check_cell.ReadOnly = False Then
                    Dim checked As Boolean = False
                    ' Value is converted to a string for TryParse; Nothing or text that is not a
                    ' boolean leaves checked False, so such a cell becomes checked on the click.
                    Boolean.TryParse(check_cell.Value, checked)
                    ' The written value is always the negation of the parsed one; storing it is
                    ' left to set_clicked_check_value.
                    set_clicked_check_value(grid, check_cell, Not checked)
                End If
            End If
        End If
    End Sub

    Private Sub keydown_on_combo(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim grid As DataGridView = sender


        If e.KeyCode = Keys.F2 Then
            Dim cell As DataGridViewCell = get_selected_cell(grid)
            If IsNothing(cell) = False AndAlso cell.RowIndex >= 0 AndAlso TypeOf cell Is DataGridViewComboBoxCell Then
                ''codes when keydown in combo
            End If
        End If
    End Sub

    Private Sub keyup_on_combo(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim grid As DataGridView = sender

        If e.KeyCode = Keys.F2 Then
            Dim cell As DataGridViewCell = get_selected_cell(grid)
            ' F2 on an editable combo cell drops its list open; e.Handled stops the key from being
            ' processed further by the grid.
            If IsNothing(cell) = False AndAlso cell.RowIndex >= 0 AndAlso TypeOf cell Is DataGridViewComboBoxCell AndAlso Not cell.ReadOnly Then
                e.Handled = True

                ' BeginEdit must come first because EditingControl only exists while the cell is
                ' in edit mode; False leaves the cell text unselected.
                grid.BeginEdit(False)
                CType(grid.EditingControl, DataGridViewComboBoxEditingControl).DroppedDown = True
            End If
        End If
    End Sub

    'gr.SelectedCells は選択を解除すると補正されないのか範囲外の値が残る事があった。
    'gr.SelectedCells(0).Rowがぶっ飛び1800くらいだった。それでException
    'ガードする。
    ''' <summary>選択されたセルを返す。セルでない場合はNothingを返す</summary>
    ''' <param name="grid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function get_selected_cell(ByVal grid As DataGridView) As DataGridViewCell
        ''枠外に出たらNothingを返す必要あり。
        With grid
            ' With several cells selected only the first entry of SelectedCells is returned, which
            ' need not be the current cell.
            If .SelectedCells.Count = 0 Then
                Return Nothing
            ElseIf .Rows(.SelectedCells(0).RowIndex).Index < 0 Then
                Return Nothing
            Else
                '表の範囲内にいる
                Return .SelectedCells(0)
            End If
        End With
    End Function

#End Region

#Region "リンクラベル"

#End Region

#Region "ボタン"

#End Region

#Region "チェックボックス"

#End Region

#Region "テキストボックス"

    ''' <summary>リッチテキストボックスへの貼り付けを、書式なしのテキストだけにする。</summary>
    ''' <param name="rtb"></param>
    ''' <remarks></remarks>
    Public Sub inhibit_rtf_paste(ByVal rtb As RichTextBox)
        ' Ctrl+V is intercepted here, while the settings below stop the box from changing fonts
        ' for the UI language or turning typed URLs into links.
        AddHandler rtb.KeyDown, AddressOf RichTextBox_KeyDown
        rtb.LanguageOption = RichTextBoxLanguageOptions.UIFonts
        rtb.DetectUrls = False
    End Sub

    Private Sub RichTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim rtb As RichTextBox = CType(sender, RichTextBox)
        With rtb
            'Ctrl+V キーのチェック
            If Not .ReadOnly AndAlso .Enabled AndAlso e.KeyData = (Keys.V Or Keys.Control) Then
                ' Marking the key handled suppresses the control's own paste, which would keep the
                ' clipboard's rich formatting.
                e.Handled = True

                ' GetText takes only the clipboard's text, so formatting is dropped; if the
                ' clipboard holds no text it yields an empty string and the selected text is
                ' simply removed.
                .SelectedText = Clipboard.GetText
            End If
        End With
    End Sub


#End Region

#Region "その他"
    ''' <summary>テキストボックスの一件単位の行移動のように上下矢印をおした時の移動を表す。</summary>
    ''' <param name="index">現在のインデックス</param>
    ''' <param name="line">移動行数</param>
    ''' <remarks></remarks>
    Public Sub move_and_show_lines(ByVal index As Integer, ByVal line As Integer, ByVal tb As RichTextBox)

        With tb
            ' 現在の行から line行下に移動した行を求める
            Dim target_line As Integer = .GetLineFromCharIndex(index) + line
            ''全体の行数を得る
            Dim last_line As Integer = .Lines.Count

            ''行を範囲内に収める
            If last_line <= target_line Then
                ' An empty box has no lines, so target_line becomes -1 here and is then raised to
                ' 0 below.
                target_line = last_line - 1
            End If
            If target_line < 0 Then
                target_line = 0
            End If

            ' 移動先の行の先頭のインデックスを取得する
            Dim scroll_pos_on_line As Integer = .GetFirstCharIndexFromLine(target_line)

            .Select(index, 0)
            ' 移動先の行へ移動して表示させる
            .Select(scroll_pos_on_line, 0)
            ' 元の位置へもどす
            .Select(index, 0)
        End With

    End Sub

    ''' <summary>コンボに言語リストを設定する。Grid内と呼ばれていたが、単独コンボもそうした。</summary>
    ''' <param name="combo_box"></param>
    ''' <param name="for_org">Trueで原文用の言語</param>
    ''' <param name="selected_lang">初期選択値</param>
    ''' <param name="insert_blank"></param>
    ''' <param name="list_language">Nothingなら全て</param>
    Friend Sub set_lang_list_for_combo(combo_box As System.Windows.Forms.ComboBox,
                               Optional for_org As Boolean = False,
                               Optional ByVal selected_lang As Language = Int32.MinValue,
                               Optional ByVal insert_blank As Boolean = False,
                               Optional list_language As List(Of Language) = Nothing)

        ' Holds the optional blank entry followed by the origin-only languages in enum value
        ' order; list_for_org_key remembers which languages were taken so the general list can
        ' skip them.
        Dim list_for_org As New List(Of ComboItem)
        Dim list_for_org_key As New List(Of Language)

        If insert_blank Then
            list_for_org.Add(New ComboItem(Language.none, get_言語名(Language.none)))
        End If

        ''原文のリストの場合、まず原文専用を先に上げる
        For Each val As Language In [Enum].GetValues(GetType(Language))
            If LANGUAGE_FOR_ORG.Contains(val) Then
                list_for_org_key.Add(val)
                list_for_org.Add(New ComboItem(val, get_言語名(val)))
            End If
        Next

        ''一般用のリストを作る
        Dim list_for_not_org As New List(Of ComboItem)
        ' For an origin-language combo the general languages are left out entirely, so only the
        ' blank entry and LANGUAGE_FOR_ORG members are offered.
        If for_org = False Then
            For Each val As Language In [Enum].GetValues(GetType(Language))
                ' Language.none is left out of the general list, so the blank entry can come only
                ' from insert_blank.
                If Not list_for_org_key.Contains(val) AndAlso
                    Not val = Language.none Then
                    list_for_not_org.Add(New ComboItem(val, get_言語名(val)))
                End If
            Next

            ''名前順に変える
            list_for_not_org.Sort(New ComboNameComparer)
        End If

        ''そのあと、一般用の他言語を
        Dim list_for_org_not_org As New List(Of ComboItem)
        ' Final order is the blank entry, then origin-only languages, then the remaining languages
        ' sorted by display name.
        list_for_org_not_org.AddRange(list_for_org)
        list_for_org_not_org.AddRange(list_for_not_org)

        ''その為のリスト
        Dim list_combo_language As New List(Of ComboItem)

        ' The filter keeps this combined order, not the order of list_language. Duplicates in
        ' list_language collapse as dictionary keys, and languages not in the combined list are
        ' dropped. If insert_blank is set but list_language lacks Language.none, the blank entry
        ' is dropped too.
        If Not IsNothing(list_language) Then
            Dim dic_lang As New Dictionary(Of Language, String)
            For Each lang As Language In list_language
                dic_lang(lang) = Nothing
            Next
            ''渡されたリストにある言語だけを、言語リストの順番で設定
            For Each cmbitm As ComboItem In list_for_org_not_org
                If dic_lang.ContainsKey(cmbitm.id) Then
                    list_combo_language.Add(cmbitm)
                End If
            Next
        Else
            ''言語がリストに渡されていない場合、言語リストの順番に設定
            list_combo_language.AddRange(list_for_org_not_org)
        End If


        ' Setting DataSource replaces any previous items.
        combo_box.DataSource = list_combo_language

        ''現在のボックスの行にコンボの言語をあわせる
        If selected_lang <> Int32.MinValue Then
            ' Int32.MinValue is the default for selected_lang and means the selection is left as
            ' the data binding set it.
            set_item_index_by_lang(combo_box, selected_lang)
        End If
    End Sub

    Private Class ComboNameComparer
        Implements IComparer(Of ComboItem)

        Public Function Compare(ByVal x As ComboItem, ByVal y As ComboItem) As Integer Implements IComparer(Of ComboItem).Compare
            ' String.CompareTo compares using the current culture, so the order of language names
            ' follows that culture's collation.
            Return x.text.CompareTo(y.text)
        End Function
    End Class


    ''' <summary>指定の言語をコンボの選択に反映させる</summary>
    ''' <param name="combo_box"></param>
    Friend Sub set_item_index_by_lang(combo_box As ComboBox, language As Language)
        ' Linear scan of the bound items, reading id late-bound; the index counts items in
        ' DataSource order. Example: items none, ja, en with language en give SelectedIndex 2. If
        ' no item matches, the selection stays as it was.
        Dim i As Integer = 0
        For Each row In combo_box.DataSource
            If row.id = language Then
                ''見つかった場合は、見つかった行のインデックスを設定し、終了
                combo_box.SelectedIndex = i
                Return
            End If
            i += 1
        Next
    End Sub

    ''' <summary>Excel 対訳範囲指定段で、言語1と言語2の交換ボタン</summary>
    ''' <param name="combo1"></param>
    ''' <param name="combo2"></param>
    ''' <remarks></remarks>
    Public Sub swap_lang_combo(ByVal combo1 As ComboBoxLanguage, ByVal combo2 As ComboBoxLanguage)
        Dim lang1 As Language = combo1.SelectedLanguage
        Dim lang2 As Language = combo2.SelectedLanguage

        ' Swapping happens only if each combo can hold the other's language; otherwise a warning
        ' is shown and neither combo changes.
        If combo1.contain_language(lang2) = False OrElse
            combo2.contain_language(lang1) = False Then
            MsgBox(My.Resources.Resources.mes_0802, MsgBoxStyle.Exclamation, My.Resources.Resources.mes_0803)
            Return
        End If
        combo1.SelectedLanguage = lang2
        combo2.SelectedLanguage = lang1
    End Sub

    ''' <summary>選択行を添字から逆引きしてデータグリッドビューの行を返す。行を選択してなければnothingを返す</summary>
    ''' <param name="grid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks> 
    Public Function get_selected_row(ByVal grid As DataGridView) As DataGridViewRow

        ' grid.SelectedCells は選択を解除すると補正されないのか範囲外の値が残る事がある。
        'grid.SelectedCells(0).Rowがぶっ飛び1800くらいだった。それでException
        'ガードする必要がある。

        ''枠外に出たらNothingを返す必要あり。
        Dim row As DataGridViewRow = Nothing
        ' The new-row placeholder is never returned by this overload, because it passes
        ' allow_new_row as False.
        get_selected_row(grid, row, False)
        Return row
    End Function

    ''' <summary>選択行を添字から逆引きしてデータグリッドビューの行を返す。行を返した場合にTrue</summary>
    ''' <param name="grid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks> 
    Public Function get_selected_row(ByVal grid As DataGridView, ByRef row As DataGridViewRow, Optional ByVal allow_new_row As Boolean = False) As Boolean

        ' grid.SelectedCells は選択を解除すると補正されないのか範囲外の値が残る事がある。
        'grid.SelectedCells(0).Rowがぶっ飛び1800くらいだった。それでException
        'ガードする必要がある。
        With grid
            ''枠外に出たらNothingを返す必要あり。
            row = Nothing

            ' row is set to Nothing before any check, so every False result leaves the ByRef
            ' argument as Nothing rather than an earlier value.
            If .SelectedCells.Count = 0 Then
                '選択されていません。
                Return False
            ElseIf .SelectedCells(0).RowIndex < 0 Then
                Return False
            Else
                '表の範囲内にいる
                Dim r As DataGridViewRow = .Rows(.SelectedCells(0).RowIndex)

                ' The new-row placeholder is returned only when allow_new_row is True.
                If allow_new_row = False AndAlso r.IsNewRow = True Then
                    '新規行は選択されていません
                    Return False
                Else
                    row = r
                    Return True
                End If
            End If
        End With
    End Function

    ''' <summary>フォームに、Shift+F2でデータグリッド間のフォーカスを移動する機能を追加する。
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <remarks></remarks>
    Public Sub add_common_key_press_event(ByVal frm As Form)
        ''フォームのkey up 関数 ショートカットキー機能を設定する。
        AddHandler frm.KeyUp, AddressOf Form_KeyUp
        ' KeyPreview lets the form receive key events before the focused child control; without it
        ' the handler would fire only while the form itself has focus.
        frm.KeyPreview = True ' //フォームでキーボード操作許可
    End Sub

    ''' <summary>
    ''' フォーム上のキーアップイベントを全取得して、Shift+F2を捕まえた時、次のデータグリッドにフォーカスを移す。
    ''' </summary>
    ''' <param name="sender">A form</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.F2
                ' The modifier state is read from the keyboard at the time of the event, not from
                ' e.Modifiers.
                If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                    Dim lst_grid As New List(Of DataGridView)
                    ' Grids are collected depth-first in Controls collection order, and only
                    ' controls whose type is exactly DataGridView, not subclasses.
                    For Each ctrl As Control In get_controls_by_type(GetType(DataGridView), sender)
                        lst_grid.Add(ctrl)
                    Next
                    If is_empty(lst_grid) = False Then
                        Dim focused_grid As DataGridView = Nothing
                        ''focused_gridがnothingもあり。
                        For Each ctrl As Control In lst_grid
                            If ctrl.Focused Then
                                focused_grid = ctrl
                            End If
                        Next

                        ''２週にして移動先を循環
                        lst_grid.AddRange(lst_grid)

                        Dim index_grid As Integer = If(IsNothing(focused_grid) = False,
                                                        (lst_grid.IndexOf(focused_grid) + 1),
                                                        0)
                        Dim move_to_grid As DataGridView = lst_grid(index_grid)
                        ' With a single focused grid the list is A, A and index 1 is A again, so
                        ' Focus is not called.
                        If move_to_grid.Focused = False Then ''by cancel leave event
                            move_to_grid.Focus()
                        End If
                    End If
                End If
        End Select
    End Sub

    Private Function get_controls_by_type(ByVal typ As Type, ByVal cntner As Control) As List(Of Control)
        Dim ret As New List(Of Control)
        For Each ctrl As Control In cntner.Controls
            If ctrl.GetType = typ Then
                ret.Add(ctrl)
            End If
            ' Matching controls are also searched for children, so grids nested inside any
            ' container are found.
            If ctrl.HasChildren Then
                ret.AddRange(get_controls_by_type(typ, ctrl))
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' フォームに、指定のキーでボタンが動作する関数を追加する。
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <remarks></remarks>
    Public Sub add_key_press_event(ByVal frm As Form, ByVal btn As Button, ByVal ky As Keys)
        ''フォームのkey up 関数 ショートカットキー機能を設定する。
        AddHandler frm.KeyUp, Sub(sender As Object, e As KeyEventArgs)
                                  ' Only KeyCode is compared, so the key fires the button whatever
                                  ' modifiers are held.
                                  If e.KeyCode = ky Then
                                      ' Moving focus to the button first lets the previously
                                      ' focused control raise its Leave and validation events
                                      ' before the click runs.
                                      btn.Focus()
                                      btn.PerformClick()
                                  End If
                              End Sub
        frm.KeyPreview = True ' //フォームでキーボード操作許可
    End Sub

    ''' <summary>コントロール中央の座標を返す</summary>
    ''' <param name="ctrl"></param>
    Public Function get_center(ctrl As Control) As Point
        With ctrl
            ' Width / 2 is a Double that is converted to Integer with round-half-to-even: Left 10
            ' and Width 5 give 12.5, which becomes 12. The point is in the parent's coordinates
            ' because Left and Top are.
            Return New Point(.Left + .Width / 2, .Top + .Height / 2)
        End With
    End Function

    ''' <summary>グリッドのコンボボックスセルを、一回のクリックで開くようにする</summary>
    ''' <param name="grid"></param>
    Public Sub add_combo_one_click(ByVal grid As DataGridView)
        AddHandler grid.CellMouseUp, AddressOf Grid_CellMouseUp_combo_one_click
    End Sub

    Private Sub Grid_CellMouseUp_combo_one_click(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        ' Header clicks have a negative index and are ignored.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            With CType(sender, DataGridView)
                Dim cell As DataGridViewCell = .Rows(e.RowIndex).Cells(e.ColumnIndex)
                If TypeOf cell Is DataGridViewComboBoxCell AndAlso Not cell.ReadOnly Then
                    ''カレントセルの変更で横スクロールが戻らないように保持
                    Dim first_col As Integer = .FirstDisplayedScrollingColumnIndex
                    .CurrentCell = cell
                    If first_col > 0 Then
                        .FirstDisplayedScrollingColumnIndex = first_col
                    End If
                    ' BeginEdit creates the editing control, which must exist before it can be
                    ' cast and dropped down.
                    .BeginEdit(True)
                    Dim editing_combo As DataGridViewComboBoxEditingControl = CType(.EditingControl, DataGridViewComboBoxEditingControl)
                    ' Removing first keeps exactly one DropDownClosed subscription when this runs
                    ' again on the same editing control; removing a handler that is not attached
                    ' does nothing.
                    RemoveHandler editing_combo.DropDownClosed, AddressOf Grid_Cell_dropdown_closed
                    AddHandler editing_combo.DropDownClosed, AddressOf Grid_Cell_dropdown_closed
                    editing_combo.DroppedDown = True
                End If
            End With
        End If
    End Sub

    Private Sub Grid_Cell_dropdown_closed(ByVal sender As Object, ByVal e As EventArgs)
        Dim editing_combo As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)
        Dim grid As DataGridView = editing_combo.EditingControlDataGridView
        Dim row As DataGridViewRow = grid.Rows(editing_combo.EditingControlRowIndex)
        ' The combo's items must be DataRowView rows with a "value" column; the cast and the
        ' column lookup below depend on that.
        Dim selected_row As DataRowView = CType(editing_combo.SelectedItem, DataRowView)
        ' SelectedItem is Nothing when the list closes with nothing chosen, and the cell is then
        ' left unchanged.
        If Not IsNothing(selected_row) AndAlso Not IsNothing(grid.CurrentCell) Then
            ''選択した値をすぐにセルへ反映
            grid.CurrentCell.Value = selected_row.Row("value")
        End If
    End Sub

    ''' <summary>
    ''' リッチテキストボックス上でインプットメソッドがオンフラグを持つ。
    ''' オンの状態で入力すると、日本語変換中であります。
    ''' </summary>
    Public Class RichTextBoxIme : Inherits RichTextBox

        ''' <summary>
        ''' Backing field for OnIme, set by WndProc from IME messages and readable by code that must
        ''' ignore keys typed during composition.
        ''' </summary>
        Private _OnIme As Boolean

        ''' <summary>
        ''' リッチテキストボックス上でインプットメソッドがオンフラグ 日本語変換中などがTrue
        ''' </summary>
        Public Property OnIme() As Boolean
            Get
                Return Me._OnIme
            End Get
            Set(ByVal Value As Boolean)
                Me._OnIme = Value
            End Set
        End Property

        '' Defined message for keyboard.
        Private Const WM_IME_ENDCOMPOSITION As Integer = &H10E ''270 closed
        Private Const WM_IME_COMPOSITION As Integer = &H10D ''269 on-off

        ''' <summary>
        ''' 文字入力 インプットメソッドがonかoffか把握するため
        ''' </summary>
        ''' <param name="m"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

            '' Set a flag when Input Method Editior status (ON/OFF)
            Select Case (m.Msg)
                ' WM_IME_COMPOSITION arrives each time the composition string changes, so the flag
                ' stays True for the whole composition until WM_IME_ENDCOMPOSITION clears it.
                Case WM_IME_COMPOSITION
                    Me._OnIme = True
                Case WM_IME_ENDCOMPOSITION
                    Me._OnIme = False
            End Select

            ' The message is always passed on, so normal IME and text handling is unaffected by
            ' the flag tracking.
            MyBase.WndProc(m)
        End Sub
    End Class

    ''' <summary>エンターキーを押して、指定ボタンを押す機能を追加する。</summary>
    Public Sub add_enter_event(ByVal container As Object, perform_button As Button)
        ''コントロール上で エンターを押したとき指定のボタンを押す機能を追加する。
        container.Controls.Add(New Label With {.Tag = perform_button, .Name = "perform_button_info", .Visible = False})

        ' The hidden label named perform_button_info carries the target button in its Tag;
        ' Controls_KeyPress finds it by name on the nearest Panel or Form. If this runs twice on
        ' one container, the lookup by name returns the first such label.
        Dim con_objs As System.Windows.Forms.Control.ControlCollection = CType(container.Controls, System.Windows.Forms.Control.ControlCollection)
        ' Handlers are attached only to controls present now; controls added later do not trigger
        ' the button.
        add_enter_handler(con_objs)
    End Sub

    Private Sub add_enter_handler(ByVal controls As System.Windows.Forms.Control.ControlCollection)
        For Each ctrl As Control In controls
            ' Buttons and labels, including the hidden info label, get no handler. Leaf controls
            ' are found by reading their Controls property through reflection and counting it
            ' late-bound; controls with children are recursed into instead of receiving a handler.
            If (TypeOf ctrl Is Button) OrElse (TypeOf ctrl Is Label) Then
                '' 無視
            ElseIf ctrl.GetType().GetProperty("Controls").GetValue(ctrl, Nothing).count = 0 Then
                ''子コントロールが無いコントロールにキーハンドラを追加
                AddHandler ctrl.KeyPress, New KeyPressEventHandler(AddressOf Controls_KeyPress)
            Else
                ''グループならグループを基点に再帰
                add_enter_handler(ctrl.Controls)
            End If
        Next
    End Sub

    ''' <summary>エンター押下時、上位のパネルかフォームに登録されたボタンを押す</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Controls_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Enter arrives as KeyChar 13. e.Handled is not set, so the control still receives the
        ' character, for example a newline in a multiline box.
        If e.KeyChar = ChrW(Keys.Enter) Then
            Dim p As Object = sender
            Dim btn As Button = Nothing
            Do
                p = p.Parent
                ' The walk up the parents stops at the nearest Panel, including classes derived
                ' from Panel, or Form that carries the info label. A GroupBox is passed over, and
                ' the walk ends at the first Form even if that Form has no label.
                If TypeOf (p) Is Panel OrElse TypeOf (p) Is Form Then
                    If p.Controls.ContainsKey("perform_button_info") Then
                        btn = p.Controls("perform_button_info").tag
                        Exit Do
                    End If
                End If
            Loop While IsNothing(p) = False AndAlso Not TypeOf (p) Is Form

            ' No registered button was found, so Enter does nothing further here.
            If IsNothing(btn) = False Then
                btn.PerformClick()
            End If
        End If
    End Sub


#End Region

End Module
