''' <summary>
''' A settings dialog for the add-in. On Shown it persists the current My.Settings, lays out the
''' tabs, and loads the term dictionaries and translation memories from the server into check-box
''' grids, wrapped as GridInfo and sorted by GridInfoComparer. It fills the machine-translation API
''' grid, sorted by GridInfo機械翻訳Comparer, and the language combos. Save validates the language pair
''' and the non-blank API rows, then writes the unchecked dictionary ids, API rows, languages and
''' options into My.Settings and persists them. Closing reloads My.Settings, so edits that were not
''' saved are dropped. Backup and restore go through ModuleXML, and ComboBoxValueCell replaces the
''' API grid's combo cells under Mono.
''' </summary>
Public Class FormProperty
    Private Const DUMMY_PASSWORD As String = "******"

    ''' <summary>
    ''' True only after ButtonSave_Click saved successfully and closed the form; set_screen resets
    ''' it to False each time the form is shown.
    ''' </summary>
    Public ReadOnly Property saved() As Boolean
        Get
            Return Me._saved
        End Get
    End Property
    Private _saved As Boolean = False

    Public ReadOnly Property restart() As Boolean
        Get
            Return Me._restart
        End Get
    End Property
    Private _restart As Boolean = False

    ''' <summary>
    ''' Row object bound to the term and translation-memory grids. It pairs a dictionary with its
    ''' "use" check state and exposes the language and name columns through late binding on the
    ''' untyped dic_info.
    ''' </summary>
    Private Class GridInfo
        Property dic_info As Object
        Property dic_info_term As ModuleBean.TermDicInfo
        Property dic_info_taiyaku As ModuleBean.TaiyakuDicInfo
        Property [checked] As Boolean

        ''' <summary>
        ''' Fills the typed property that matches the runtime type and leaves the other one Nothing.
        ''' dic_info itself is always kept, so the late-bound members below work for either
        ''' dictionary kind.
        ''' </summary>
        Public Sub New(ByVal dic_info As Object, ByVal [checked] As Boolean)
            If TypeOf ([dic_info]) Is ModuleBean.TermDicInfo Then Me._dic_info_term = dic_info
            If TypeOf ([dic_info]) Is ModuleBean.TaiyakuDicInfo Then Me._dic_info_taiyaku = dic_info
            Me._dic_info = [dic_info]
            Me._checked = [checked]
        End Sub

        Public ReadOnly Property source_language() As ModuleConstants.Language
            Get
                Return Me._dic_info.source_language
            End Get
        End Property

        Public ReadOnly Property target_language() As ModuleConstants.Language
            Get
                Return Me._dic_info.target_language
            End Get
        End Property


        ''' <summary>
        ''' Display text for the language column. A dictionary with no language on either side shows
        ''' "--", and any other pair goes through ModuleConstants.get_language_direction joined by
        ''' an arrow.
        ''' </summary>
        Public ReadOnly Property language() As String
            Get
                If Me._dic_info.source_language = ModuleConstants.Language.none AndAlso
                   Me._dic_info.target_language = ModuleConstants.Language.none Then
                    Return "--"
                Else
                    Return ModuleConstants.get_language_direction(Me._dic_info.source_language, Me._dic_info.target_language, " → ")
                End If
            End Get
        End Property

        Public ReadOnly Property name() As String
            Get
                Return Me.dic_info.name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Sort order for dictionary rows. The configured pair comes first, then dictionaries from the
    ''' configured source language, then the rest by Language enum value.
    ''' </summary>
    Private Class GridInfoComparer
        Implements IComparer(Of FormProperty.GridInfo)

        Private _lang1 As ModuleConstants.Language
        Private _lang2 As ModuleConstants.Language

        Public Sub New(Optional ByVal lang1 As ModuleConstants.Language = ModuleConstants.Language.none,
                       Optional ByVal lang2 As ModuleConstants.Language = ModuleConstants.Language.none)
            ' A none argument falls back to the saved settings, so New GridInfoComparer() sorts by
            ' the user's current language pair.
            Me._lang1 = If(lang1 <> ModuleConstants.Language.none, lang1, My.Settings.lang_org)
            Me._lang2 = If(lang2 <> ModuleConstants.Language.none, lang2, My.Settings.lang_trans)
        End Sub

        Public Function Compare(ByVal dic1 As FormProperty.GridInfo,
                                ByVal dic2 As FormProperty.GridInfo) As Integer _
                 Implements IComparer(Of FormProperty.GridInfo).Compare

            Dim from1 As ModuleConstants.Language = dic1.source_language
            Dim to1 As ModuleConstants.Language = dic1.target_language
            Dim from2 As ModuleConstants.Language = dic2.source_language
            Dim to2 As ModuleConstants.Language = dic2.target_language

            ' Rows with the same language pair are equal here, so their relative order after
            ' List.Sort is not fixed.
            If from1 = from2 AndAlso to1 = to2 Then Return 0
            ' Example with lang1=ja and lang2=en: comparing en→ja with ja→en, neither the pairs
            ' nor the first row match, but the second row is ja→en, so the result is 1 and en→ja
            ' sorts after it.
            If from1 = Me._lang1 AndAlso to1 = Me._lang2 Then Return -1
            If from2 = Me._lang1 AndAlso to2 = Me._lang2 Then Return 1
            ' Same source but different targets: the difference of the target enum values orders
            ' them ascending.
            If from1 = from2 Then Return to1 - to2
            If from1 = Me._lang1 Then Return -1
            If from2 = Me._lang1 Then Return 1
            ' Neither source is the preferred one, so the rows order by source enum value.
            Return from1 - from2
        End Function
    End Class

    ''' <summary>
    ''' Sort order for machine-translation API rows. The configured pair comes first, then its
    ''' reverse, then rows from the configured source language, then the rest by enum value. Ties on
    ''' the pair are broken by name.
    ''' </summary>
    Private Class GridInfo機械翻訳Comparer
        Implements IComparer(Of ModuleBean.AutoTransAPIInfo)

        Private _lang1 As ModuleConstants.Language
        Private _lang2 As ModuleConstants.Language

        Public Sub New()
            Me._lang1 = My.Settings.lang_org
            Me._lang2 = My.Settings.lang_trans
        End Sub

        Public Function Compare(ByVal dic1 As ModuleBean.AutoTransAPIInfo,
                                ByVal dic2 As ModuleBean.AutoTransAPIInfo) As Integer _
                Implements IComparer(Of ModuleBean.AutoTransAPIInfo).Compare

            Dim from1 As ModuleConstants.Language = dic1.lang_org
            Dim to1 As ModuleConstants.Language = dic1.lang_trans
            Dim from2 As ModuleConstants.Language = dic2.lang_org
            Dim to2 As ModuleConstants.Language = dic2.lang_trans

            ' Equal pairs order by name, so APIs for one direction appear alphabetically.
            If from1 = from2 AndAlso to1 = to2 Then Return dic1.name.CompareTo(dic2.name)
            If from1 = Me._lang1 AndAlso to1 = Me._lang2 Then Return -1
            If from2 = Me._lang1 AndAlso to2 = Me._lang2 Then Return 1
            ' The reverse direction of the configured pair ranks right after the exact pair.
            If from1 = Me._lang2 AndAlso to1 = Me._lang1 Then Return -1
            If from2 = Me._lang2 AndAlso to2 = Me._lang1 Then Return 1
            If from1 = from2 Then Return to1 - to2
            If from1 = Me._lang1 Then Return -1
            If from2 = Me._lang1 Then Return 1
            Return from1 - from2
        End Function
    End Class

    ''' <summary>
    ''' Languages captured when the form is created, before any edits in the language tab.
    ''' </summary>
    Private _lang_org_init As ModuleConstants.Language = My.Settings.lang_org
    Private _lang_trans_init As ModuleConstants.Language = My.Settings.lang_trans

    ''' <summary>
    ''' Set by the caller before showing the form to choose the tab selected first. Left Nothing,
    ''' the first visible tab is selected.
    ''' </summary>
    Friend Property init_tab_panel As TabPage = Nothing

    ''' <summary>
    ''' Every tab page in designer order, kept so select_property_panel can restore pages after
    ''' removing them from the TabControl.
    ''' </summary>
    Private _list_tab_page As List(Of TabPage) = New List(Of TabPage)

    Friend Enum パネル
        用語集
        翻訳メモリ
        機械翻訳
        言語
        検索サイト
        バックアップ
    End Enum

    Public Sub New()

        InitializeComponent()

        For Each tp In Me.TabControlProperty.TabPages
            Me._list_tab_page.Add(tp)
        Next

    End Sub

    ''' <summary>
    ''' Discards any My.Settings change not persisted by Save, so leaving without saving leaves the
    ''' settings as they were when the form opened.
    ''' </summary>
    Private Sub FormProperty_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        My.Settings.Reload()

    End Sub

    Private Sub FormProperty_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' The cursor stays busy while the grids load, including the two server requests in
        ' set_screen.
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Persists the settings as they stand on entry, so that the Reload done on closing returns
        ' to this state and not to an older file.
        My.Settings.Save()

        Me.set_screen()

        Me.LabelVersion.Text = ModuleConstants.APPLICATION_NAME + " " + My.Resources.mes_0401 + " [" + Me.get_TexTraExcelAddin_version() + "]"

        ' Calls to ModuleControl.set_check_data_grid_view come after set_screen has bound and
        ' filled the three grids.
        Call ModuleControl.set_check_data_grid_view(Me.DataGridView用語集)
        Call ModuleControl.set_check_data_grid_view(Me.DataGridView翻訳メモリ)
        Call ModuleControl.set_check_data_grid_view(Me.DataGridView機械翻訳)

        Me.checkBox繁簡.Checked = My.Settings.繁簡自動変換
        Me.Numeric翻訳制限長.Value = My.Settings.翻訳制限長

    End Sub

    Private Function get_TexTraExcelAddin_version() As String
        Dim versions As String() = Split(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileVersion, ".")
        Return Join(New String() {versions(0), versions(1), versions(2)}, ".")
    End Function

    ''' <summary>
    ''' Rebuilds the visible tabs. All pages are removed first, then pages are added in the order of
    ''' list_target. A list that ModuleUtils.is_empty reports empty restores all pages in designer
    ''' order.
    ''' </summary>
    Friend Sub select_property_panel(ByVal list_target As List(Of パネル))

        With Me.TabControlProperty
            ' The pages are copied to an array first because the collection is modified inside the
            ' loop.
            For Each tp In .TabPages.Cast(Of TabPage).ToArray
                .TabPages.Remove(tp)
            Next

            If ModuleUtils.is_empty(list_target) Then
                For Each tp As TabPage In Me._list_tab_page
                    .TabPages.Add(tp)
                Next
                Return
            End If

            For Each panel In list_target
                Select Case panel
                    Case パネル.用語集
                        .TabPages.Add(Me.TabPage用語集)
                    Case パネル.翻訳メモリ
                        .TabPages.Add(Me.TabPage翻訳メモリ検索)
                    Case パネル.機械翻訳
                        .TabPages.Add(Me.TabPage機械翻訳)
                    Case パネル.言語
                        .TabPages.Add(Me.TabPage言語)
                    Case パネル.バックアップ
                        .TabPages.Add(Me.TabPageバックアップ)
                End Select
            Next
        End With
    End Sub

    ''' <summary>
    ''' Builds the whole screen. Columns are fixed before binding, tabs are chosen, the layout is
    ''' placed, the grids are loaded, and the form size is set from the button panel's final
    ''' position.
    ''' </summary>
    Private Sub set_screen()

        ' Turned off before any DataSource is set, so the grids keep only their designer columns
        ' instead of adding one for each GridInfo property.
        Me.DataGridView用語集.AutoGenerateColumns = False
        Me.DataGridView翻訳メモリ.AutoGenerateColumns = False
        Me.DataGridView機械翻訳.AutoGenerateColumns = False

        Call Me.select_property_panel({パネル.言語, パネル.用語集, パネル.翻訳メモリ, パネル.機械翻訳, パネル.バックアップ}.ToList)

        With Me.TabControlProperty
            .Top = 2
            .Left = 2
        End With

        ' The button panel sits 5 pixels under the tab control, with its right edge aligned to the
        ' tab control's width plus 25.
        With Me.PanelButton
            .Top = Me.TabControlProperty.Bottom + 5
            .Left = Me.TabControlProperty.Width - .Width + 25
        End With

        Me.ButtonHelp.URLKey = ""

        Call Me.set_check_dic_list_term()
        Call Me.set_check_dic_list_taiyaku()

        Call Me.set_auto_trans()

        ' The form size is derived from the panel's right and bottom edges, so it follows the tab
        ' control size set in the designer.
        With Me.PanelButton
            Me.Width = .Right + 20
            Me.Height = .Bottom + 38
        End With

        Me.TabControlProperty.SelectedTab = If(Not IsNothing(Me._init_tab_panel), Me._init_tab_panel, Me.TabControlProperty.TabPages(0))

        ' The combos start from the saved settings. Edits go back to My.Settings only through
        ' save_lang.
        Me.ComboBoxLangOrg.SelectedLanguage = CType(My.Settings.lang_org, Language)
        Me.ComboBoxLangTrans.SelectedLanguage = CType(My.Settings.lang_trans, Language)

        Me._saved = False

    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click

        Call Me.Close()

    End Sub

    ''' <summary>
    ''' A failed validation returns False without writing anything, so the form stays open for
    ''' correction.
    ''' </summary>
    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click

        If Me.save_settings Then
            MsgBox(My.Resources.mes_0309)
            Me._saved = True
            Call Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Validation runs first, so an invalid form leaves My.Settings untouched. The other values are
    ''' written only in memory until the final Save persists them all at once.
    ''' </summary>
    Private Function save_settings() As Boolean

        If Not Me.check_before_save() Then Return False

        Call Me.save_dic_info(ModuleConstants.翻訳補助情報.辞書候補)
        Call Me.save_dic_info(ModuleConstants.翻訳補助情報.翻訳メモリ)
        Call Me.save_機械翻訳()
        Call Me.save_lang()

        My.Settings.繁簡自動変換 = Me.checkBox繁簡.Checked
        My.Settings.翻訳制限長 = Me.Numeric翻訳制限長.Value

        My.Settings.Save()

        Return True

    End Function

    ''' <summary>
    ''' Rejects an identical source and target language. It then checks the API rows in order and
    ''' stops at the first problem, switching to the offending tab and selecting a cell before
    ''' showing the message.
    ''' </summary>
    Private Function check_before_save() As Boolean

        If Me.ComboBoxLangOrg.SelectedLanguage = Me.ComboBoxLangTrans.SelectedLanguage Then
            Me.TabControlProperty.SelectedTab = Me.TabPage言語
            MsgBox(My.Resources.mes_0004, MsgBoxStyle.Exclamation)
            Return False
        End If

        Dim cell As DataGridViewCell = Nothing
        Dim message As String = Nothing
        For Each row As DataGridViewRow In Me.DataGridView機械翻訳.Rows
            ' The grid's blank new-entry row is never validated.
            If row.IsNewRow Then Continue For

            ' Rows with all four cells blank are skipped here and also dropped by save_機械翻訳, so an
            ' empty row is allowed.
            If Not (String.IsNullOrWhiteSpace(row.Cells("名前").Value) AndAlso
                    String.IsNullOrWhiteSpace(row.Cells("原言語").Value) AndAlso
                    String.IsNullOrWhiteSpace(row.Cells("訳言語").Value) AndAlso
                    String.IsNullOrWhiteSpace(row.Cells("URL").Value)) Then
                cell = row.Cells("名前")
                If String.IsNullOrWhiteSpace(cell.Value) Then
                    message = get_message(1, 402)
                    Exit For
                End If
                ' For missing or identical languages, cell still refers to the name cell set
                ' above, so that cell is the one selected.
                If IsNothing(row.Cells("原言語").Value) Then
                    message = get_message(1, 410)
                    Exit For
                End If
                If IsNothing(row.Cells("訳言語").Value) Then
                    message = get_message(1, 411)
                    Exit For
                End If
                If row.Cells("原言語").Value = row.Cells("訳言語").Value Then
                    message = My.Resources.mes_0004
                    Exit For
                End If
                cell = row.Cells("URL")
                If String.IsNullOrWhiteSpace(cell.Value) Then
                    message = get_message(1, 403)
                    Exit For
                End If
            End If
        Next
        If Not String.IsNullOrWhiteSpace(message) Then
            Me.TabControlProperty.SelectedTab = Me.TabPage機械翻訳
            cell.Selected = True
            MsgBox(message, MsgBoxStyle.Exclamation)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes the unchecked dictionaries of one grid as TSV rows of source language code, target
    ''' language code and dictionary id. Checked rows are left out, and the result replaces the
    ''' whole setting.
    ''' </summary>
    Private Sub save_dic_info(ByVal dic_type As ModuleConstants.翻訳補助情報)

        Dim grid As DataGridView = Nothing
        Dim tsv_setting As String = Nothing
        Select Case dic_type
            Case ModuleConstants.翻訳補助情報.辞書候補
                grid = Me.DataGridView用語集
                tsv_setting = My.Settings.dic_word_dont_use
            Case ModuleConstants.翻訳補助情報.翻訳メモリ
                grid = Me.DataGridView翻訳メモリ
                tsv_setting = My.Settings.dic_taiyaku_dont_use
        End Select

        Dim list_no_use = ModuleText.get_tsv_unescaped(tsv_setting)

        Dim dic_info = New List(Of List(Of String))
        Dim source As String = ModuleConstants.get_lang_cd(Me._lang_org_init)
        Dim target As String = ModuleConstants.get_lang_cd(Me._lang_trans_init)


        With grid
            For i As Integer = 0 To .Rows.Count - 1
                ' Each row's DataBoundItem is the GridInfo bound by set_check_dic_list_term or
                ' set_check_dic_list_taiyaku.
                Dim d_info As GridInfo = .Rows(i).DataBoundItem
                If Not d_info.checked Then
                    dic_info.Add(New String() {
                        ModuleConstants.get_lang_cd(d_info.source_language), ModuleConstants.get_lang_cd(d_info.target_language), d_info.dic_info.id}.ToList)
                End If
            Next
        End With

        Dim tsv As String = ModuleText.create_TSV(dic_info)

        Select Case dic_type
            Case ModuleConstants.翻訳補助情報.辞書候補
                My.Settings.dic_word_dont_use = tsv
            Case ModuleConstants.翻訳補助情報.翻訳メモリ
                My.Settings.dic_taiyaku_dont_use = tsv
        End Select

    End Sub

    ''' <summary>
    ''' Serialises each non-blank API row as use flag (1 or 0), name, source, target and URL, in
    ''' grid order, and replaces the stored API list.
    ''' </summary>
    Private Sub save_機械翻訳()

        Dim dic_info = New List(Of List(Of String))

        For Each row As DataGridViewRow In Me.DataGridView機械翻訳.Rows
            If row.IsNewRow Then Continue For

            If Not (String.IsNullOrWhiteSpace(row.Cells("名前").Value) AndAlso
                    String.IsNullOrWhiteSpace(row.Cells("原言語").Value) AndAlso
                    String.IsNullOrWhiteSpace(row.Cells("訳言語").Value) AndAlso
                    String.IsNullOrWhiteSpace(row.Cells("URL").Value)) Then
                dic_info.Add(New String() {
                            If(CType(row.Cells("使用").Value, Boolean), 1, 0),
                            row.Cells("名前").Value,
                            row.Cells("原言語").Value,
                            row.Cells("訳言語").Value,
                            row.Cells("URL").Value}.ToList)
            End If
        Next

        My.Settings.API_自動翻訳 = ModuleText.create_TSV(dic_info, True)

    End Sub

    Private Sub save_lang()

        My.Settings.lang_org = Me.ComboBoxLangOrg.SelectedLanguage
        My.Settings.lang_trans = Me.ComboBoxLangTrans.SelectedLanguage

    End Sub

    ''' <summary>
    ''' Loads the term dictionaries for the saved language pair. A dictionary starts checked unless
    ''' its id appears as the third field of a row in dic_word_dont_use, the layout that
    ''' save_dic_info writes.
    ''' </summary>
    Private Sub set_check_dic_list_term()
        Dim tsv As List(Of String()) = ModuleText.get_tsv_unescaped(My.Settings.dic_word_dont_use)
        Dim not_use_list = New List(Of String)
        For Each line In tsv
            not_use_list.Add(line(2))
        Next

        ' サーバにリクエスト
        Dim api_res As ServerAccessor.APIResponseBean =
            ServerAccessor.search_dic_term(New ModuleBean.SearchDicInfo() With {.language_source = My.Settings.lang_org,
                                                                                .language_target = My.Settings.lang_trans})
        ' When the server reports an error, a message is shown, the form is closed, and the grid
        ' is left without data.
        If api_res.is_error Then
            ModuleUtils.show_error_message_from_server(Nothing, My.Resources.mes_0408, api_res)
            Me.Close()
            Return
        End If
        Dim dic_list_obj = CType(api_res.value, List(Of ModuleBean.TermDicInfo))

        Dim data_source = New List(Of GridInfo)

        For Each d_info In dic_list_obj
            data_source.Add(New GridInfo(d_info, Not not_use_list.Contains(d_info.id)))
        Next
        ' The configured pair is passed explicitly, so the dictionaries for the user's direction
        ' are listed first.
        data_source.Sort(New GridInfoComparer(My.Settings.lang_org, My.Settings.lang_trans))

        Me.DataGridView用語集.DataSource = data_source
    End Sub

    ''' <summary>
    ''' Fills the machine-translation grid. Both language columns get a blank item followed by every
    ''' Language except none. The rows come from ModuleBean.AutoTransAPIInfo.get_auto_trans_info,
    ''' which receives init=True when the reset button is pressed.
    ''' </summary>
    Private Sub set_auto_trans(Optional ByVal init As Boolean = False)
        Dim lang_list = New List(Of ModuleBean.ComboItem)
        ' The first entry is an empty ComboItem, so a row can show no language selected.
        lang_list.Add(New ModuleBean.ComboItem())
        For Each lang In [Enum].GetValues(GetType(Language))
            If Not lang = Language.none Then
                lang_list.Add(New ModuleBean.ComboItem(CType(lang, Integer), get_言語名(CType(lang, Language))))
            End If
        Next

        With Me.DataGridView機械翻訳
            Dim combo_columns = {.Columns("原言語"), .Columns("訳言語")}
            For Each combo In combo_columns
                With CType(combo, DataGridViewComboBoxColumn)
                    ' Running under Mono swaps in ComboBoxValueCell for the cells of these
                    ' columns.
                    If Type.GetType("Mono.Runtime") IsNot Nothing Then .CellTemplate = New ComboBoxValueCell
                    ' Each column gets its own copy of the list instead of sharing one list
                    ' instance.
                    .DataSource = New List(Of ModuleBean.ComboItem)(lang_list)
                    .ValueMember = "id"
                    .DisplayMember = "text"
                End With
            Next
        End With

        Dim data_source = ModuleBean.AutoTransAPIInfo.get_auto_trans_info(init)
        data_source.Sort(New GridInfo機械翻訳Comparer)

        With Me.DataGridView機械翻訳
            ' The grid is cleared first, so a reset replaces the rows instead of appending to
            ' them.
            .Rows.Clear()
            For Each d_info In data_source
                ' Values follow the column order. Languages are stored as Integer to match the
                ' combo's ValueMember "id".
                .Rows.Add(New Object() {d_info.use, d_info.name, CInt(d_info.lang_org), CInt(d_info.lang_trans), d_info.url})
            Next
        End With

    End Sub

    ''' <summary>
    ''' Same flow as set_check_dic_list_term, but for translation memories, using
    ''' dic_taiyaku_dont_use and search_dic_taiyaku.
    ''' </summary>
    Private Sub set_check_dic_list_taiyaku()
        Dim tsv As List(Of String()) = ModuleText.get_tsv_unescaped(My.Settings.dic_taiyaku_dont_use)
        Dim not_use_list = New List(Of String)
        For Each line In tsv
            not_use_list.Add(line(2))
        Next

        ' サーバにリクエスト
        Dim api_res As ServerAccessor.APIResponseBean =
            ServerAccessor.search_dic_taiyaku(New ModuleBean.SearchTaiyakuDicInfo() With {.language_source = My.Settings.lang_org,
                                                                                         .language_target = My.Settings.lang_trans})
        If api_res.is_error Then
            ModuleUtils.show_error_message_from_server(Nothing, My.Resources.mes_0409, api_res)
            Me.Close()
            Return
        End If
        Dim dic_list_obj = CType(api_res.value, List(Of ModuleBean.TaiyakuDicInfo))

        Dim data_source = New List(Of GridInfo)
        For Each d_info In dic_list_obj
            data_source.Add(New GridInfo(d_info, Not not_use_list.Contains(d_info.id)))
        Next
        data_source.Sort(New GridInfoComparer(My.Settings.lang_org, My.Settings.lang_trans))

        Me.DataGridView翻訳メモリ.DataSource = data_source
    End Sub

    Private Sub TabControlProperty_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControlProperty.SelectedIndexChanged

        If Me.TabControlProperty.TabCount = 0 Then Return

        Select Case Me.TabControlProperty.SelectedTab.Name
            Case "TabPage用語集"

                With Me.DataGridView用語集
                End With

            Case "TabPage翻訳メモリ検索"

                With Me.DataGridView翻訳メモリ
                End With

        End Select

    End Sub

    ''' <summary>
    ''' Settings are saved and validated before the file dialog opens. An invalid form or a
    ''' cancelled dialog writes no backup file.
    ''' </summary>
    Private Sub ButtonBackUp_Click(sender As Object, e As EventArgs) Handles ButtonBackUp.Click

        With Me.SaveFileDialogBackup

            If Not Me.save_settings() OrElse .ShowDialog() <> Windows.Forms.DialogResult.OK Then Return

            If ModuleXML.save_my_setup(.FileName) Then MsgBox(My.Resources.mes_0404 & vbCrLf & vbCrLf & .FileName, MsgBoxStyle.Information)

        End With
    End Sub

    ''' <summary>
    ''' Yes first runs the full backup flow through PerformClick, No goes straight to restoring, and
    ''' Cancel does nothing.
    ''' </summary>
    Private Sub ButtonReCover_Click(sender As Object, e As EventArgs) Handles ButtonReCover.Click

        Dim result As MsgBoxResult = MsgBox(My.Resources.mes_0405, MsgBoxStyle.YesNoCancel)

        If result = MsgBoxResult.Cancel Then Return

        If result = MsgBoxResult.Yes Then Me.ButtonBackUp.PerformClick()

        With Me.OpenFileDialogBackup

            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then Return

            If ModuleXML.load_my_setup(.FileName) Then MsgBox(My.Resources.mes_0407, MsgBoxStyle.Information)

            ' The form closes after any confirmed file choice, whatever load_my_setup returned.
            Me.Close()

        End With

    End Sub

    Private Sub ButtonSwapLangLang_Click(sender As Object, e As EventArgs) Handles ButtonSwapLangLang.Click

        Call ModuleControl.swap_lang_combo(Me.ComboBoxLangOrg, Me.ComboBoxLangTrans)

    End Sub

    Private Sub ButtonDeleteAutoTrans_Click(sender As Object, e As EventArgs) Handles ButtonDeleteAutoTrans.Click

        With Me.DataGridView機械翻訳
            Dim row As DataGridViewRow = Nothing
            ' Returns when ModuleControl.get_selected_row yields no row, so nothing is removed
            ' without a selection.
            If Not ModuleControl.get_selected_row(Me.DataGridView機械翻訳, row, False) Then Return
            .Rows.Remove(row)
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the API grid from get_auto_trans_info(True). The result is kept only if the user
    ''' then saves.
    ''' </summary>
    Private Sub ButtonInitAutoTrans_Click(sender As Object, e As EventArgs) Handles ButtonInitAutoTrans.Click
        Call Me.set_auto_trans(True)
    End Sub

End Class

''' <summary>
''' Mono's combo cell shows its value itself, opens its list on the first item and keeps the text of
''' the item chosen (an Integer cell fails to parse it). This one shows the text of the item that
''' holds the value, opens the list on it and stores the value of the item chosen, as on Windows.
''' </summary>
Friend Class ComboBoxValueCell
    Inherits DataGridViewComboBoxCell

    ''' <summary>The to_member of the list's item whose from_member equals value, or Nothing.</summary>
    Private Function find(ByVal from_member As String, ByVal value As Object, ByVal to_member As String) As Object
        ' ListBindingHelper.GetList resolves DataSource, a list or a list source, to the sequence
        ' of items. The members are looked up by name through TypeDescriptor on each item.
        For Each item In CType(ListBindingHelper.GetList(Me.DataSource), IEnumerable)
            Dim properties = ComponentModel.TypeDescriptor.GetProperties(item)
            ' Object.Equals compares boxed values by type and value, so an Integer 3 matches an
            ' item whose id is Integer 3. A Nothing value can only match a member that is also
            ' Nothing.
            If Object.Equals(properties(from_member).GetValue(item), value) Then Return properties(to_member).GetValue(item)
        Next
        Return Nothing
    End Function

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As ComponentModel.TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' Value to text. A value held by no item shows as an empty string rather than as the
        ' number.
        Return If(Me.find(Me.ValueMember, value, Me.DisplayMember), "")
    End Function

    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As ComponentModel.TypeConverter, ByVal valueTypeConverter As ComponentModel.TypeConverter) As Object
        ' Text to value, the inverse of GetFormattedValue. Text that no item displays parses to
        ' Nothing.
        Return Me.find(Me.DisplayMember, formattedValue, Me.ValueMember)
    End Function

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        ' The list binds in a context of its own: a form's first one, made on binding, ends the edit.
        Me.DataGridView.EditingControl.BindingContext = New BindingContext
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' Setting the combo's Text after the base call selects the item with that text, so the
        ' list opens on the current choice.
        Me.DataGridView.EditingControl.Text = initialFormattedValue
    End Sub

End Class
