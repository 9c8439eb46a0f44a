''' <summary>
''' Lets the user pick a source and target language, fetch the matching parallel dictionaries from
''' the server, and choose one from a grid. When the form is shown, the language combos are filled
''' from saved settings, and pressing Enter in the search panel runs the search button. A search
''' wraps each returned dictionary in a numbered row object and binds the list to the grid. Choosing
''' a row, by button or double-click, stores its dictionary in selected_bunsho, sets selected to
''' True and closes the form.
''' </summary>
Public Class Form検索_対訳辞書

    ''' <summary>
    ''' Grid row that shows the dictionary name and keeps the whole dictionary info, so the
    ''' selection handler can get it back from DataBoundItem.
    ''' </summary>
    Private Class GridInfoSearchResult
        ''' <summary>
        ''' 一覧の行番号
        ''' </summary>
        ''' <returns></returns>
        Public Property row_num As Integer
        Private _dic_info As ModuleBean.TaiyakuDicInfo

        Sub New(dic_info As ModuleBean.TaiyakuDicInfo)
            Me._dic_info = dic_info
        End Sub

        Public ReadOnly Property name As String
            Get
                Return Me._dic_info.name
            End Get
        End Property

        Public Property dic_info As ModuleBean.TaiyakuDicInfo
            Get
                Return Me._dic_info
            End Get
            Set(value As ModuleBean.TaiyakuDicInfo)
                Me._dic_info = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' 選択された文書情報
    ''' </summary>
    ''' <returns></returns>
    Friend Property selected_bunsho As ModuleBean.TaiyakuDicInfo

    ''' <summary>
    ''' Set to True only by ButtonSelect_Click; it stays False when the form is closed with the
    ''' close button.
    ''' </summary>
    Friend Property selected As Boolean = False


    Private Sub Form検索_対訳辞書_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        '言語の初期選択
        Me.ComboBoxLangOrg.SelectedLanguage = CType(My.Settings.lang_org, ModuleConstants.Language)
        Me.ComboBoxLangTrans.SelectedLanguage = CType(My.Settings.lang_trans, ModuleConstants.Language)

        ' With auto-generation off, only the columns already defined on the grid are shown, not
        ' every public property of the row object.
        GridViewSearchResult.AutoGenerateColumns = False

        '検索条件でEnter押下時の処理
        ModuleControl.add_enter_event(PanelSearch, ButtonSearch)

    End Sub

    ''' <summary>
    ''' 検索開始
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ButtonSearch_Click(sender As Object, e As EventArgs) Handles ButtonSearch.Click

        Dim api_res = ServerAccessor.search_dic_taiyaku(New ModuleBean.SearchTaiyakuDicInfo() With {
            .language_source = ComboBoxLangOrg.SelectedLanguage,
            .language_target = ComboBoxLangTrans.SelectedLanguage
        })
        ' When the helper returns False, the handler stops before the grid is touched, so earlier
        ' results stay on screen.
        If Not ModuleUtils.show_error_message_from_server(Nothing, My.Resources.mes_1601, api_res) Then
            Exit Sub
        End If

        '元の文書情報リスト
        Dim bunsho_list = DirectCast(api_res.value, List(Of ModuleBean.TaiyakuDicInfo))

        '一覧の元項目
        Dim grid_list = New List(Of GridInfoSearchResult)

        ' Numbers start at 1 and follow the server's order, e.g. three results get 1, 2 and 3.
        Dim row_num = 1
        For Each bunsho_info In bunsho_list
            '一覧情報の作成
            Dim grid_info As New GridInfoSearchResult(bunsho_info)
            grid_list.Add(grid_info)

            '行番号
            grid_info.row_num = row_num
            row_num += 1
        Next
        ' Binding replaces the previous list entirely, and an empty result leaves an empty grid.
        GridViewSearchResult.DataSource = grid_list

    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub ButtonSwapLang_Click(sender As Object, e As EventArgs) Handles ButtonSwapLang.Click
        ModuleControl.swap_lang_combo(ComboBoxLangOrg, ComboBoxLangTrans)
    End Sub

    ''' <summary>
    ''' セルダブルクリック（文書選択ボタンイベント発行）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub GridViewSearchResult_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridViewSearchResult.CellDoubleClick
        ' RowIndex is -1 for a header click, so those clicks are ignored.
        If e.RowIndex < 0 Then Return

        '選択ボタンをクリック
        ButtonSelect.PerformClick()
    End Sub

    ''' <summary>
    ''' 文書選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ButtonSelect_Click(sender As Object, e As EventArgs) Handles ButtonSelect.Click

        With GridViewSearchResult
            '必須入力チェック
            If .SelectedCells.Count = 0 Then
                MsgBox(My.Resources.mes_1602, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            '選択された行
            Dim grid_info As GridInfoSearchResult = DirectCast(.Rows(.SelectedCells(0).RowIndex).DataBoundItem, GridInfoSearchResult)
            Me._selected_bunsho = grid_info.dic_info
            ' The choice is recorded before the close, so it is already in place when the form has
            ' closed.
            Me._selected = True

            'フォームを閉じる
            ButtonClose.PerformClick()

        End With

    End Sub

End Class
