' Lets the user fill a grid with source and target text pairs and send each pair to the server
' under a dictionary chosen in the combo box. Pairs reach the grid only through set_list_on_grid,
' either from Excel via ModuleExcel or from set_text_info. Dictionary choices come from set_dic or
' from the search dialog. ButtonRegist_Click runs check_regist first, then sends the rows one by
' one behind a progress form. _registed and _flg_text_from_editor carry state between these steps
' and steer the checks in check_regist.
Imports TexTraWord.ModuleBean

Public Class Form登録_対訳
    ''' <summary>
    ''' True only after every row of the current grid was sent without error, so check_regist asks
    ''' before the same rows are sent again.
    ''' </summary>
    Private _registed As Boolean = False
    ''' <summary>
    ''' Set only by set_list_on_grid and True only for lists from set_text_info; it makes
    ''' check_regist compare languages with My.Settings instead of detecting them from text.
    ''' </summary>
    Private _flg_text_from_editor As Boolean = False

    Private Sub Form登録_対訳_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Keeps the designer columns "原文" and "翻訳文", which set_column_lang looks up by name,
        ' instead of adding one for each property of TaiyakuInfo.
        Me.GridViewTaiyaku.AutoGenerateColumns = False
        ' Gives the columns the same half-width sizing a resize would, once the form is first
        ' shown.
        GridViewTaiyaku_SizeChanged(Nothing, Nothing)
    End Sub

    Private Sub ButtonRegist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRegist.Click

        If check_regist() = False Then
            Return
        End If

        ' check_regist has already confirmed that a ComboItem is selected and that its id holds a
        ' TaiyakuDicInfo.
        Dim info As TaiyakuDicInfo = ComboBoxBunsho.SelectedItem.id
        If MsgBoxResult.Ok <> MsgBox(get_message(1701, info.name) + vbNewLine + vbNewLine + My.Resources.mes_1712, MsgBoxStyle.Information Or MsgBoxStyle.OkCancel) Then
            Return
        End If

        ' Cleared before sending, so an aborted run leaves the flag False.
        Me._registed = False

        Dim progress As New FormProgress
        Try
            progress.show(Me)
            progress.title = Me.Text
            progress.progress = 0
            Dim all As Integer = Me.GridViewTaiyaku.Rows.Count
            Dim i As Integer = 0
            For Each row As DataGridViewRow In Me.GridViewTaiyaku.Rows
                Dim taiyaku_info As TaiyakuInfo = row.DataBoundItem
                Dim info_regist As New RegistTaiyaku
                info_regist.pid = info.id
                info_regist.text_s = taiyaku_info.source
                info_regist.text_t = taiyaku_info.target

                Dim response As ServerAccessor.APIResponseBean = ServerAccessor.regist_taiyaku(info_regist)
                ' The Return still runs the Finally and closes the progress form; rows sent before
                ' the failure stay registered.
                If Not show_error_message_from_server(Nothing, My.Resources.mes_1702, response) Then
                    '失敗したら中断
                    Return
                End If

                i = i + 1
                ' VB's / gives a Double, so with 4 rows, after the third row 3/4*100 gives 75
                ' rather than 0.
                progress.progress = CInt((i / all) * 100)
            Next
            Me._registed = True
            progress.progress = 100
            progress.show_message_on_dialog(My.Resources.mes_1703, MsgBoxStyle.Information)

        Finally
            progress.close_progress_form()
        End Try
    End Sub

    Private Function check_regist() As Boolean

        ' Checks run in this order: empty grid, repeat registration, dictionary chosen, then
        ' languages.
        If Me.GridViewTaiyaku.Rows.Count = 0 Then
            MsgBox(My.Resources.mes_1704, MsgBoxStyle.Exclamation)
            Return False
        End If

        If Me._registed Then
            If MsgBoxResult.Yes <> MsgBox(My.Resources.mes_1705, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation) Then
                Return False
            End If
        End If

        Dim combo_item As ComboItem = CType(Me.ComboBoxBunsho.SelectedItem, ComboItem)
        Dim info As TaiyakuDicInfo = If(IsNothing(combo_item), Nothing, combo_item.id)
        If IsNothing(info) Then
            MsgBox(My.Resources.mes_1706, MsgBoxStyle.Exclamation)
            Return False
        End If
        Dim dic_langs As Language = info.source_language
        Dim dic_langt As Language = info.target_language

        ' Text from the editor must match the settings' languages exactly; there is no prompt to
        ' go on anyway, and the blank-pair loop below is skipped.
        If Me._flg_text_from_editor Then
            If dic_langs = My.Settings.lang_org AndAlso dic_langt = My.Settings.lang_trans Then
                Return True
            End If
            MsgBox(My.Resources.mes_1707, MsgBoxStyle.Critical)
            Return False
        End If

        ' All trimmed texts are joined, so judge_language decides once for the whole source side
        ' and once for the whole target side, not once per row.
        Dim sbs As New System.Text.StringBuilder
        Dim sbt As New System.Text.StringBuilder
        For Each row As DataGridViewRow In Me.GridViewTaiyaku.Rows
            Dim taiyaku_info As TaiyakuInfo = row.DataBoundItem
            If String.IsNullOrWhiteSpace(ModuleText.trim(taiyaku_info.source)) OrElse String.IsNullOrWhiteSpace(ModuleText.trim(taiyaku_info.target)) Then
                ' Selects the first cell of the offending row so the user can see which pair is
                ' blank.
                row.Cells(0).Selected = True
                MsgBox(My.Resources.mes_1708, MsgBoxStyle.Exclamation)
                Return False
            End If
            sbs.Append(ModuleText.trim(taiyaku_info.source))
            sbt.Append(ModuleText.trim(taiyaku_info.target))
        Next

        Dim lang_s As Language = ModuleText.judge_language(sbs.ToString)
        ' A mismatch only warns; answering Yes goes on with the dictionary's languages.
        If dic_langs <> lang_s Then
            If MsgBoxResult.No = MsgBox(get_message(1709, My.Resources.mes_0028, get_言語名(dic_langs), get_言語名(lang_s)) + vbNewLine + vbNewLine + My.Resources.mes_1713, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) Then
                Return False
            End If
        End If
        Dim lang_t As Language = ModuleText.judge_language(sbt.ToString)
        If dic_langt <> lang_t Then
            If MsgBoxResult.No = MsgBox(get_message(1709, My.Resources.mes_0029, get_言語名(dic_langt), get_言語名(lang_t)) + vbNewLine + vbNewLine + My.Resources.mes_1713, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) Then
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub 登録用Excelを取得_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 登録用Excelを取得.Click
        ModuleExcel.create_対訳一覧(New Collections.Generic.List(Of TaiyakuInfo))
    End Sub

    Private Sub ButtonExcelから取り込む_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExcelから取り込む.Click
        Dim list_taiyaku As Collections.Generic.List(Of TaiyakuInfo) = ModuleExcel.load_対訳一覧()
        ' Nothing leaves the grid and both flags as they were.
        If list_taiyaku Is Nothing Then
            Return
        End If
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        set_list_on_grid(list_taiyaku)
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Button翻訳文を取込_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button翻訳文を取込.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        set_text_info(get_list_text_info())

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' 原文と訳文の組を対訳の一覧に入れる
    ''' </summary>
    Public Sub set_text_info(ByVal list As List(Of TextInfo))
        Dim list_taiyaku As New List(Of TaiyakuInfo)
        For Each t As TextInfo In list
            ' Pairs with a blank side are dropped, so the count check below counts only complete
            ' pairs.
            If String.IsNullOrWhiteSpace(t.text_org) OrElse String.IsNullOrWhiteSpace(t.text_trans) Then
                Continue For
            End If
            Dim info As New TaiyakuInfo
            list_taiyaku.Add(info)
            info.source = t.text_org
            info.target = t.text_trans
        Next

        ' Passing True makes check_regist use the settings-based language check.
        set_list_on_grid(list_taiyaku, True)

        If list_taiyaku.Count = 0 Then
            MsgBox(My.Resources.mes_1710, MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' 現在の言語で使える対訳辞書を選択肢に入れる
    ''' </summary>
    Public Sub set_dic()
        ' Cleared first so repeated calls don't duplicate entries; each add selects its item, so
        ' the last dictionary ends up selected.
        Me.ComboBoxBunsho.Items.Clear()
        For Each dic_info As TaiyakuDicInfo In CommonInfo.get_usable_taiyaku_dic()
            add_taiyaku_info_to_combo(dic_info)
        Next
    End Sub


    Private Sub GridViewTaiyaku_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridViewTaiyaku.SizeChanged
        With Me.GridViewTaiyaku
            For Each column In .Columns
                ' Each column gets half the grid width less 15; for example, a width of 600 gives
                ' 285 per column.
                column.width = .Width / 2 - 15
            Next
        End With
    End Sub

    Private Sub set_list_on_grid(ByVal list_taiyaku As Collections.Generic.List(Of TaiyakuInfo), Optional ByVal from_editor As Boolean = False)
        ' Replaces the grid's data rather than appending; an empty list leaves _registed
        ' unchanged.
        Me.GridViewTaiyaku.DataSource = list_taiyaku
        If list_taiyaku.Count > 0 Then
            _registed = False
        End If
        Me._flg_text_from_editor = from_editor
    End Sub

    Private Sub ButtonSearchBunsho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearchBunsho.Click
        Dim form As New Form検索_対訳辞書
        form.ShowDialog()
        ' If nothing was chosen, the combo box and the column headers stay as they were.
        If form.selected = False Then
            Return
        End If

        Dim selected_bunsho As TaiyakuDicInfo = form.selected_bunsho

        ' A new ComboItem is added each time, even for a dictionary already listed, and it becomes
        ' the selection.
        Me.add_taiyaku_info_to_combo(selected_bunsho)
        set_column_lang(selected_bunsho.source_language, selected_bunsho.target_language)
    End Sub

    Private Sub set_column_lang(Optional ByVal lang1 As Language = Language.none, Optional ByVal lang2 As Language = Language.none)
        With Me.GridViewTaiyaku
            ' The language suffix from get_message(32) is added only when a language is given, so
            ' a call with no arguments restores the plain captions.
            .Columns("原文").HeaderText = My.Resources.mes_0028 + If(lang1 <> Language.none, get_message(32, get_言語名(lang1)), "")
            .Columns("翻訳文").HeaderText = My.Resources.mes_0029 + If(lang2 <> Language.none, get_message(32, get_言語名(lang2)), "")
        End With
    End Sub

    Private Sub add_taiyaku_info_to_combo(ByVal dic_info As TaiyakuDicInfo)
        With Me.ComboBoxBunsho
            Dim add_item = New ComboItem(dic_info, dic_info.name)
            .Items.Add(add_item)
            .SelectedItem = add_item
        End With
    End Sub

    Private Sub Button原訳_入替え_Click(sender As System.Object, e As System.EventArgs) Handles Button原訳_入替え.Click
        ' The swap below edits the bound TaiyakuInfo objects in place and does not reset _registed
        ' or the column headers.
        Dim list As List(Of TaiyakuInfo) = Me.GridViewTaiyaku.DataSource
        If ModuleUtils.is_empty(list) Then
            MsgBox(My.Resources.mes_1711)
            Return
        End If
        For Each t As TaiyakuInfo In list
            Dim temp As String = t.source
            t.source = t.target
            t.target = temp
        Next
        ' Refresh redraws the grid so the swapped values show, since the list itself was not
        ' replaced.
        Me.GridViewTaiyaku.Refresh()
    End Sub

End Class
