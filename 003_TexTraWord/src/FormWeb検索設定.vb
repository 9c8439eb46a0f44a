' Edits the list of web search sites, which is kept as one serialized string in
' My.Settings.WEB検索設定, through a grid with use, site name, language, comment and URL columns. When
' the form is shown, the grid is wired up and its language combo column is bound to the Language
' enum. Rows are then loaded from the setting, or from the default list when the setting is blank.
' _last_保存設定 holds the serialized grid as it was last loaded; closing compares it with the current
' grid and offers to save. Saving validates the rows, writes and saves the setting, and reloads
' the grid so the snapshot matches again.
Imports TexTraWord.ModuleConstants
Imports TexTraWord.ModuleBean
Imports TexTraWord.ModuleControl
Imports System.Text.RegularExpressions

Public Class FormWeb検索設定

    Private _last_保存設定 As String

    ''' <summary>起動時処理・フォーム表示後処理</summary>
    Private Sub FormWeb検索設定_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Me.DataGridSearchSite.AutoGenerateColumns = False

        '検索サイト小カラムイベント追加
        set_check_data_grid_view(Me.DataGridSearchSite)
        add_common_key_press_event(Me)
        add_combo_one_click(DataGridSearchSite)
        ' The language column gets its value items here, before any rows are filled, so the codes
        ' that set_search_sites writes into that column have matching entries.
        Call Me.set_language_for_site_grid()

        ' A blank setting makes the default button write the default list into the setting and
        ' load it.
        If String.IsNullOrWhiteSpace(My.Settings.WEB検索設定) Then
            'Web検索設定が無い場合は既定値設定
            ButtonDefaultSite.PerformClick()
        Else
            'Web検索設定変更取得
            Call Me.set_search_sites()
        End If

    End Sub

    ''' <summary>終了前処理</summary>
    Private Sub FormWeb検索設定_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '設定に変更ある場合は確認メッセージ表示・保存処理
        If Not _last_保存設定 = get_save_data() Then
            ' Yes validates and saves, No lets the form close and drops the edits, and Cancel
            ' keeps the form open.
            Dim dlg = MsgBox(My.Resources.mes_0301, MsgBoxStyle.Information Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton1)

            Select Case dlg

                Case MsgBoxResult.Cancel

                    e.Cancel = True

                Case MsgBoxResult.Yes

                    'チェックメソッド呼び出し
                    If (check_save_data() = False) Then
                        ' Failed validation keeps the form open, with the offending row selected
                        ' for correction.
                        e.Cancel = True

                    Else

                        'データ保存処理
                        Call save_data()

                    End If
                Case MsgBoxResult.No

                    Return

            End Select


        End If

    End Sub

#Region "ボタン処理"

    ''' <summary>デフォルト検索サイト一覧</summary>
    Private Sub ButtonDefaultSite_Click(sender As Object, e As EventArgs) Handles ButtonDefaultSite.Click

        ' The defaults go only into the in-memory setting here, and the reload resets _last_保存設定,
        ' so the close check reports no change until the user edits something.
        My.Settings.WEB検索設定 = SearchSiteInfo.serialize(LIST_DEFAULT_SEARCH_SITE)

        Call Me.set_search_sites()

    End Sub

    ''' <summary>選択された設定を作業画面にセットする</summary>
    Private Sub set_search_sites()

        Dim _rows = DataGridSearchSite.Rows
        ' Rows are rebuilt from scratch; when the setting is blank the grid stays empty and the
        ' snapshot is left as it was.
        _rows.Clear()
        If (Not String.IsNullOrWhiteSpace(My.Settings.WEB検索設定)) Then

            For Each _bean As SearchSiteInfo In SearchSiteInfo.deserialize(My.Settings.WEB検索設定)
                Dim _row = _rows(_rows.Add())
                With _bean
                    _row.Cells("使用").Value = .use
                    _row.Cells("サイト名").Value = .name
                    ' The enum is stored as a code matching the combo column's values, and
                    ' get_save_data turns it back with get_language_from_cd.
                    _row.Cells("言語").Value = get_lang_cd(.language)
                    _row.Cells("コメント").Value = .comment
                    _row.Cells("ＵＲＬ").Value = .url
                End With
            Next

            ' The snapshot is serialized from the grid rather than copied from the setting, so
            ' FormClosing compares two strings produced the same way.
            _last_保存設定 = get_save_data()

        End If

    End Sub

    ''' <summary>上へ・下へボタン処理</summary>
    Private Sub ButtonSiteUp_Click(sender As Object, e As EventArgs) Handles ButtonSiteUp.Click, ButtonSiteDown.Click

        With Me.DataGridSearchSite
            If .SelectedCells.Count = 0 Then Return

            Dim _index As Integer = .SelectedCells(0).RowIndex
            ' Removing the row drops its cells from the selection, so the column is kept here.
            Dim _column As Integer = .SelectedCells(0).ColumnIndex
            Dim _row = .Rows(_index)
            ' One handler serves both buttons, and the sender picks the direction.
            Dim _moveUp As Boolean = sender Is ButtonSiteUp

            Dim _insertPos As Integer = If(_moveUp, _index - 1, _index + 1)
            ' Example: with data rows 0 to 2 and the new row at 3, moving row 2 down targets 3,
            ' the new row, so nothing happens; moving row 0 up targets -1 and also returns.
            If _row.IsNewRow OrElse _insertPos < 0 OrElse _insertPos >= .Rows.Count OrElse .Rows(_insertPos).IsNewRow Then Return

            ' Example: moving row 1 down removes it, so the old row 2 shifts to index 1, and
            ' inserting at 2 places the moved row after it.
            .Rows.Remove(_row)

            .Rows.Insert(_insertPos, _row)
            ' Making the moved cell current keeps the selection on the same row, so repeated
            ' clicks keep moving it.
            .CurrentCell = .Rows(_insertPos).Cells(_column)

        End With

    End Sub

    ''' <summary>選択された列を削除</summary>
    Private Sub ButtonDeleteSite_Click(sender As Object, e As EventArgs) Handles ButtonDeleteSite.Click

        Dim _row As DataGridViewRow = Nothing
        If (get_selected_row(Me.DataGridSearchSite, _row, False) = True) Then
            Me.DataGridSearchSite.Rows.Remove(_row)
        End If

    End Sub

    ''' <summary>保存ボタン処理</summary>
    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        '入力チェック
        If Not check_save_data() Then Return

        Call save_data()

    End Sub

    ''' <summary>保存時入力チェック</summary>
    Private Function check_save_data() As Boolean

        Dim _対象行 As DataGridViewRow = Nothing
        Dim _message As String = Nothing

        With DataGridSearchSite
            ' The loop stops at the first invalid row, and _対象行 is left pointing at that row.
            For Each _row As DataGridViewRow In .Rows

                If _row.IsNewRow() Then Continue For

                '対象行セット
                _対象行 = _row

                '言語必須
                If _row.Cells("言語").Value Is Nothing Then
                    _message = get_message(1, 1501)
                    Exit For
                End If

                'ＵＲＬ必須
                If String.IsNullOrWhiteSpace(_row.Cells("ＵＲＬ").Value) Then
                    _message = get_message(1, 1502)
                    Exit For
                End If

            Next

        End With

        ' Only that first failing row is selected; message 1501 means a missing language and 1502
        ' a missing URL.
        If _message IsNot Nothing Then
            _対象行.Selected = True
            MsgBox(_message, MsgBoxStyle.Exclamation)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>データ保存処理</summary>
    Private Sub save_data()

        '設定保存
        My.Settings.WEB検索設定 = Me.get_save_data

        ' Writes the settings to storage; the reload that follows resets the snapshot, so closing
        ' right after a save asks nothing.
        My.Settings.Save()

        '再表示
        Call Me.set_search_sites()

        MsgBox(My.Resources.mes_0309, MsgBoxStyle.Information)

    End Sub

    ''' <summary>設定保存値取得</summary>
    Private Function get_save_data() As String

        Const COL_NM_USE As String = "使用"
        Const COL_NM_SITE As String = "サイト名"
        Const COL_NM_LANG As String = "言語"
        Const COL_NM_URL As String = "ＵＲＬ"
        Const COL_NM_COM As String = "コメント"

        Dim _beanList As New List(Of SearchSiteInfo)

        ' The new-row placeholder is skipped, and cell values are passed on as they are, even when
        ' empty.
        For Each _row As DataGridViewRow In DataGridSearchSite.Rows
            If (_row.IsNewRow) Then Continue For

            Dim _bean As New SearchSiteInfo(_row.Cells(COL_NM_USE).Value, _
                                            _row.Cells(COL_NM_SITE).Value, _
                                            get_language_from_cd(_row.Cells(COL_NM_LANG).Value), _
                                            _row.Cells(COL_NM_URL).Value, _
                                            _row.Cells(COL_NM_COM).Value)
            _beanList.Add(_bean)

        Next

        ' The same serializer builds the default list, so saved and default settings share one
        ' format.
        Return SearchSiteInfo.serialize(_beanList)

    End Function

#End Region

#Region "DataGridView処理"

    ''' <summary>言語コードマスタの値を検索サイト設定DataGridに反映</summary>
    Private Sub set_language_for_site_grid()

        Dim _dt As New DataTable
        With _dt
            .Columns.Add("value", GetType(String))
            .Columns.Add("label", GetType(String))

            ' The table gets one row per Language member, with its display name from get_言語名 as
            ' the label.
            For Each _code In System.Enum.GetValues(GetType(Language))

                .Rows.Add(_code, get_言語名(_code))

            Next

        End With

        With CType(DataGridSearchSite.Columns("言語"), DataGridViewComboBoxColumn)
            ' On the Mono runtime the column uses ComboBoxValueCell as its cell template;
            ' otherwise the default template stays.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then .CellTemplate = New ComboBoxValueCell
            .DataSource = _dt
            .ValueMember = "value"
            .DisplayMember = "label"
        End With

    End Sub

    ''' <summary>サイトを開く</summary>
    Private Sub ButtonOpenSite_Click(sender As Object, e As EventArgs) Handles ButtonOpenSite.Click

        With DataGridSearchSite

            If .SelectedCells.Count = 0 Then
                MsgBox(My.Resources.mes_1503, MsgBoxStyle.Exclamation)
                Return
            End If

            ' The row is taken from the first selected cell.
            Dim _row As DataGridViewRow = .Rows(.SelectedCells(0).RowIndex)

            If _row.IsNewRow OrElse _row.Index < 0 Then Return

            Dim _url As String = _row.Cells("ＵＲＬ").Value

            If (String.IsNullOrWhiteSpace(_url)) Then
                MsgBox(get_message(1, 1502), MsgBoxStyle.Exclamation)
                Return
            End If
            ' Every "***" in the URL is replaced by the sample keyword text, taken literally.
            _url = Replace(_url, "***", ComboBoxKeyWord.Text)

            Try
                ' Process.Start hands the URL to the system's default handler, and any failure
                ' shows mes_1504.
                Process.Start(_url)

            Catch ex As Exception
                MsgBox(My.Resources.mes_1504, MsgBoxStyle.OkOnly)

            End Try

        End With

    End Sub

#End Region

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click

        ' Closing raises FormClosing, which runs the unsaved-changes check.
        Me.Close()

    End Sub

End Class
