' Adds an Excel ribbon that translates cell text through a server translation API. Selected cells
' go to trans_range, which uses check_before_translate to validate the languages and pick an
' output column. It then sends each non-blank, non-numeric cell to ServerAccessor.get_auto_trans
' and writes the joined result beside the cell, into a chosen column or over the cell, while a
' progress form runs. The combined button instead joins up to 15 cells into one request. The
' source and target languages live in My.Settings.lang_org and lang_trans; the dropdown handlers
' keep them different and save them, and closing the ribbon writes a timestamped settings backup.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class RibbonTexTra
    ''' <summary>
    ''' Fills the output-column combo with 23 letters, Chr(i + 64) giving "A" for i = 1 through "W"
    ''' for i = 23. localize then rebuilds the combo and both language dropdowns under Excel's UI
    ''' language.
    ''' </summary>
    Private Sub RibbonTexTra_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
        With Me.ComboBox訳文列
            For i As Integer = 1 To 23
                Dim dditem As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
                .Items.Add(dditem)
                dditem.Label = Chr(i + 64)
            Next
            .Text = .Items(0).Label
        End With

        localize()
        CommonInfo.get_app_language()
    End Sub

    Private Sub RibbonTexTra_Close(sender As Object, e As EventArgs) Handles Me.Close
        backup_settings()
    End Sub

    ''' <summary>
    ''' Clearing first means that calling this again from each localize does not duplicate the
    ''' letters. The text is reset to the first item, "A".
    ''' </summary>
    Private Sub set_items_ComboBox訳文列()

        With Me.ComboBox訳文列
            .Items.Clear()
            For i As Integer = 1 To 23
                Dim dditem As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
                .Items.Add(dditem)
                dditem.Label = Chr(i + 64)
            Next
            .Text = .Items(0).Label
        End With

    End Sub


    ''' <summary>
    ''' Both dropdowns get one item per Language value except none. The enum value is kept in Tag so
    ''' that selections can be matched against My.Settings.
    ''' </summary>
    Private Sub set_items_DropDownLang()
        Dim ar = {DropDownLang1, DropDownLang2}
        For Each dropdownlang As Microsoft.Office.Tools.Ribbon.RibbonDropDown In ar
            dropdownlang.Items.Clear()
            For Each lang As Object In System.Enum.GetValues(GetType(Language))
                If lang = Language.none Then Continue For
                Dim dditem As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
                dditem.Tag = lang
                dditem.Label = get_言語名(lang)
                dropdownlang.Items.Add(dditem)
            Next
        Next


        ' Equal stored languages, for example from fresh defaults, would leave nothing to
        ' translate, so the pair falls back to en to ja before the selections are made.
        If My.Settings.lang_org = My.Settings.lang_trans Then
            My.Settings.lang_org = Language.en
            My.Settings.lang_trans = Language.ja
        End If
        ' Selects the item whose Tag matches the stored language. If none matches, the dropdown
        ' keeps whatever selection it already had.
        For Each ddi As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem In Me.DropDownLang1.Items
            If ddi.Tag = My.Settings.lang_org Then
                Me.DropDownLang1.SelectedItem = ddi
            End If
        Next
        For Each ddi As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem In Me.DropDownLang2.Items
            If ddi.Tag = My.Settings.lang_trans Then
                Me.DropDownLang2.SelectedItem = ddi
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves the settings to the backup_settings folder beside APP_DATA_FOLDER. Any failure is
    ''' swallowed so that closing the ribbon is never interrupted.
    ''' </summary>
    Private Sub backup_settings()
        Try
            Dim folder_path As String = IO.Path.GetDirectoryName(APP_DATA_FOLDER) & "\backup_settings\"
            If Not IO.Directory.Exists(folder_path) Then
                IO.Directory.CreateDirectory(folder_path)
            End If

            ' The yyMMdd HHmmss stamp makes alphabetical order match creation order, which the
            ' sort below depends on.
            save_my_setup(folder_path & "settings_backup_" & Now.ToString("yyMMdd HHmmss") & ".xml")

            Dim arr As List(Of String) = IO.Directory.GetFiles(folder_path, "*.xml").ToList
            arr.Sort()

            Const save_file_max_count As Integer = 10
            ' Deletes the oldest files so that only the newest 10 remain. With 13 files, i runs
            ' from 0 to 2 and removes three. With 10 or fewer the upper bound is negative and
            ' nothing is deleted.
            For i As Integer = 0 To arr.Count - 1 - save_file_max_count
                Try
                    IO.File.Delete(arr(i))
                Catch
                End Try
            Next

        Catch
        End Try

    End Sub

    Private Sub ButtonAPI_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonAPI.Click
        Try
            ' Loading the stored API settings first lets need_password reflect them. If a password
            ' is required and the dialog does not succeed, the settings form is never opened.
            FormAPI設定.load_api_setting_from_app_folder()
            If FormAPI設定_パス設定.need_password Then
                Dim dlg = New FormAPI設定_パス設定(True)
                dlg.ShowDialog()
                If Not dlg.succeeded Then
                    Return
                End If
            End If

            Dim f = New FormAPI設定
            f.ShowDialog()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub Buttonアプリケーション設定_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Buttonアプリケーション設定.Click
        Try
            Dim f = New FormProperty
            f.ShowDialog()
            ' Re-localizes after the properties dialog so that a changed setting shows up in the
            ' ribbon at once.
            localize()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub


    Private Sub Button翻訳_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button翻訳.Click
        Dim rng As Excel.Range = get_selected_range()
        Dim rep As Boolean = Me.CheckBox訳文置換.Checked
        If IsNothing(rng) Then Return

        trans_range(rng, rep)

    End Sub


    ''' <summary>
    ''' Intersecting the selection with UsedRange keeps a whole-column selection from looping over
    ''' every empty cell. A selection outside the used area yields Nothing, and
    ''' check_before_translate reports that case.
    ''' </summary>
    Private Sub trans_range(rng As Excel.Range, rep As Boolean)
        Cursor.Current = Cursors.WaitCursor

        Try
            If Not ServerAccessor.check_setting_api_info() Then Exit Sub

            Dim language_org As Language = My.Settings.lang_org
            Dim language_trans As Language = My.Settings.lang_trans
            Dim utrans_column As String = Me.ComboBox訳文列.Text

            Dim worksheet As Excel.Worksheet = APP_EXCEL.ActiveSheet
            Dim area_valid As Excel.Range = APP_EXCEL.Intersect(rng, worksheet.UsedRange)
            Dim utrans_col_index As Integer

            If Not check_before_translate(area_valid, language_org, language_trans, utrans_column, utrans_col_index, rep) Then Exit Sub
            Dim f = New FormProgress

            Try

#Region "target_count"
                ' Counts the target cells up front so that progress can be shown as a percentage.
                ' With no targets it returns before the progress form is shown.
                Dim target_count As Integer = 0
                For Each cel As Excel.Range In rng.Cells
                    If is_target_cel(cel) Then
                        target_count += 1
                    End If
                Next
                If target_count <= 0 Then Return
#End Region

                With f
                    .show(Nothing)
                    .title = My.Resources.mes_0101
                    .progress = 0

                    ' Counts are shown in full-width digits through StrConv. Each title update
                    ' replaces {cnt} in text_base with the number of cells done so far.
                    Dim text_base As String = get_message(102, "{cnt}", StrConv(target_count, VbStrConv.Wide))

                    .title = Replace(text_base, "{cnt}", StrConv(0, VbStrConv.Wide))

                    Dim ok_count As Integer = 0
                    Dim rng_trans_result As Excel.Range = Nothing

                    For Each cel As Excel.Range In area_valid.Cells

                        ' Resets the wait cursor on every cell, since the server call and form
                        ' updates can change it.
                        Cursor.Current = Cursors.WaitCursor

                        If Not is_target_cel(cel) Then Continue For

                        Dim text_org As String = cel.Value

                        ' Only the first response element is checked for an error. On failure the
                        ' sub exits, and the Finally block below still closes the progress form.
                        Dim res = ServerAccessor.get_auto_trans(text_org, language_org, language_trans)
                        If Not show_error_message_from_server(Nothing, My.Resources.mes_0103, res(0), , , f) Then
                            Exit Sub
                        End If
                        ' A cell's translation can come back as several pieces. Each piece is
                        ' trimmed and joined with the target language's delimiter.
                        Dim strs As New List(Of String)
                        For Each res_cel As ServerAccessor.APIResponseBean In res
                            Dim ati As ModuleBean.AutoTransInfo = CType(res_cel.value, ModuleBean.AutoTransInfo)
                            strs.Add(trim(ati.text_translated))
                        Next

                        ' Without replace, the result goes to the same row in the column chosen by
                        ' check_before_translate. With replace, it overwrites the source cell.
                        Dim range_result As Excel.Range = Nothing
                        If Not rep Then
                            range_result = worksheet.Cells(cel.Row, utrans_col_index)
                        Else
                            range_result = cel
                        End If
                        range_result.Value = Join(strs.ToArray, get_delimiter(language_trans))

                        ok_count += 1
                        .title = Replace(text_base, "{cnt}", StrConv(ok_count, VbStrConv.Wide))
                        ' For example, 3 of 8 cells gives 37.5, and CInt rounds that half to the
                        ' even number 38.
                        f.progress = CInt(ok_count / target_count * 100)

                        ' Collects every written cell into one range so that all results can be
                        ' activated together at the end.
                        If IsNothing(rng_trans_result) Then
                            rng_trans_result = range_result
                        Else
                            rng_trans_result = APP_EXCEL.Union(rng_trans_result, range_result)
                        End If

                        ' Cancel is checked only after a cell has been written, so the cell in
                        ' progress always finishes.
                        If .cancel Then Exit For
                    Next

                    rng_trans_result.Activate()

                End With
            Catch ex As Exception
                ' Rethrows to the outer handler, which shows the message and stack trace once the
                ' Finally block has closed the progress form.
                Throw ex
            Finally
                f.close_progress_form()
            End Try

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Function is_target_cel(cel As Excel.Range) As Boolean
        ' A numeric cell value converts to its digit string here, so IsNumeric rejects it along
        ' with blank and whitespace-only cells.
        Dim text_org As String = cel.Value
        If String.IsNullOrWhiteSpace(text_org) Then Return False
        If IsNumeric(text_org) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Returns False after showing a message when the two languages match, when there is no range,
    ''' or when a non-replace selection spans more than one column. The ByRef col_trans is set from
    ''' the first cell's column.
    ''' </summary>
    Private Function check_before_translate(rng As Excel.Range, lang1 As Language, lang2 As Language, txt_col_trans As String, ByRef col_trans As Integer, rep As Boolean) As Boolean


        If lang1 = lang2 Then
            MsgBox(My.Resources.mes_0004, MsgBoxStyle.Exclamation)
            Return False
        End If
        If IsNothing(rng) Then
            MsgBox(My.Resources.mes_0104, MsgBoxStyle.Exclamation)
            Return False
        End If

        Dim col As Integer = rng.Cells(1, 1).Column
        If Not rep Then
            For Each cel As Excel.Range In rng.Cells
                If cel.Column <> col Then
                    MsgBox(My.Resources.mes_0105, MsgBoxStyle.Exclamation)
                    Return False
                End If
            Next
        End If

        If rep Then
            col_trans = col
        ElseIf Me.CheckBox右隣.Checked Then
            col_trans = col + 1
        Else
            ' A letter that get_column_from_char cannot resolve gives a negative value and is
            ' rejected.
            col_trans = get_column_from_char(txt_col_trans)
            If col_trans < 0 Then
                MsgBox(My.Resources.mes_0106, MsgBoxStyle.Exclamation)
                Return False
            End If
        End If

        Return True
    End Function
    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonHelp.Click
        open_ヘルプ()
    End Sub

    ''' <summary>
    ''' Keeps the right-neighbour and replace checkboxes mutually exclusive. Checking one clears the
    ''' other, while unchecking leaves both off.
    ''' </summary>
    Private Sub CheckBox訳文置換_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles CheckBox右隣.Click, CheckBox訳文置換.Click
        If sender.checked Then
            If sender IsNot Me.CheckBox右隣 Then Me.CheckBox右隣.Checked = False
            If sender IsNot Me.CheckBox訳文置換 Then Me.CheckBox訳文置換.Checked = False
        End If
    End Sub

    Private Sub DropDownLang1_SelectionChanged(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles DropDownLang1.SelectionChanged, DropDownLang2.SelectionChanged
        Dim lang1 As Language = Me.DropDownLang1.SelectedItem.Tag
        Dim lang2 As Language = Me.DropDownLang2.SelectedItem.Tag

        ' When both sides end up equal, the other dropdown takes the changed side's previous
        ' language, still held in My.Settings, which amounts to a swap. For example, en to ja with
        ' the source changed to ja becomes ja to en.
        If lang1 = lang2 Then
            If sender Is Me.DropDownLang1 Then
                With Me.DropDownLang2
                    For Each ddi As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem In .Items
                        If ddi.Tag = My.Settings.lang_org Then
                            .SelectedItem = ddi
                            Exit For
                        End If
                    Next
                    lang2 = .SelectedItem.Tag
                End With
            Else
                With Me.DropDownLang1
                    For Each ddi As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem In .Items
                        If ddi.Tag = My.Settings.lang_trans Then
                            .SelectedItem = ddi
                            Exit For
                        End If
                    Next
                    lang1 = .SelectedItem.Tag
                End With
            End If
        End If

        ' Persists the final pair at once, so trans_range and later loads read the current choice.
        With My.Settings
            .lang_org = Me.DropDownLang1.SelectedItem.Tag
            .lang_trans = Me.DropDownLang2.SelectedItem.Tag
            .Save()
        End With

    End Sub

    Private Sub ButtonReplaceLang_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonReplaceLang.Click
        Dim index1 As Integer = Me.DropDownLang1.SelectedItemIndex
        Dim index2 As Integer = Me.DropDownLang2.SelectedItemIndex
        Me.DropDownLang1.SelectedItemIndex = index2
        Me.DropDownLang2.SelectedItemIndex = index1

        ' Calls the handler directly after swapping so that the new pair is saved. The two
        ' languages already differ, so no correction happens.
        DropDownLang1_SelectionChanged(sender, e)

    End Sub

    Private Sub Buttonその他_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Buttonその他.Click
        ' Builds a throwaway context menu at the mouse position with links to the site, the QA
        ' page and the local update history file.
        Dim location_popup As Point = System.Windows.Forms.Cursor.Position
        Dim myContextMenu As New ContextMenuStrip()
        With myContextMenu
            Dim btnSite As ToolStripMenuItem = .Items.Add(My.Resources.mes_0109)
            Dim btnQA As ToolStripMenuItem = .Items.Add("QA")
            Dim btnUpdateHistory As ToolStripMenuItem = .Items.Add(My.Resources.mes_0110)

            btnSite.ToolTipText = My.Resources.mes_0025
            btnQA.ToolTipText = My.Resources.mes_0027

            AddHandler btnSite.Click, Sub()
                                          Process.Start(Server_URL)
                                      End Sub

            AddHandler btnQA.Click, Sub()
                                        Process.Start(Server_URL & "content/qa/")
                                    End Sub

            AddHandler btnUpdateHistory.Click, Sub()
                                                   Process.Start(PATH_EXE & "Update history.txt")
                                               End Sub

            .Show(location_popup)
        End With
    End Sub

    Private Sub ComboBox訳文列_TextChanged(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ComboBox訳文列.TextChanged
        ' Typing a column letter clears both checkboxes so that the typed column is actually used.
        Me.CheckBox右隣.Checked = False
        Me.CheckBox訳文置換.Checked = False
    End Sub

    Private Sub Buttonシート翻訳_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Buttonシート翻訳.Click
        If MsgBoxResult.Yes <> MsgBox(My.Resources.mes_0108, MsgBoxStyle.Information Or MsgBoxStyle.YesNo) Then
            Exit Sub
        End If

        ' Copies the active sheet after itself, so the copy sits at Index + 1. It then translates
        ' the copy's used range in place and leaves the original sheet unchanged.
        Dim ws1 As Excel.Worksheet = APP_EXCEL.ActiveSheet
        ws1.Copy(Type.Missing, ws1)

        Dim ws2 As Excel.Worksheet = APP_EXCEL.Sheets(ws1.Index + 1)
        ws2.Activate()

        ' DoEvents lets Excel finish the copy and activation before the long translation loop
        ' starts.
        Application.DoEvents()

        trans_range(ws2.UsedRange, True)

    End Sub

    ''' <summary>
    ''' Unlike trans_range, this translates the whole selection as one text. Every cell, including
    ''' blank or numeric ones, is trimmed and joined with the source language's delimiter, and a
    ''' single result is written on the first cell's row.
    ''' </summary>
    Private Sub Button翻訳_結合_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button翻訳_結合.Click

        If Not ServerAccessor.check_setting_api_info() Then Exit Sub

        Dim language_org As Language = My.Settings.lang_org
        Dim language_trans As Language = My.Settings.lang_trans
        Dim utrans_column As String = Me.ComboBox訳文列.Text
        Dim rep As Boolean = Me.CheckBox訳文置換.Checked

        Dim worksheet As Excel.Worksheet = APP_EXCEL.ActiveSheet
        Dim rng As Excel.Range = get_selected_range()
        Dim utrans_col_index As Integer

        If Not check_before_translate(rng, language_org, language_trans, utrans_column, utrans_col_index, rep) Then Exit Sub

        ' Caps the request at 15 cells, so a 16-cell selection is refused with the limit shown in
        ' the message.
        If rng.Cells.Count > 15 Then
            MsgBox(get_message(107, "15"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim strs_org As New List(Of String)
        For Each target In rng.Cells
            strs_org.Add(trim(target.value))
        Next
        Dim text_org As String = Join(strs_org.ToArray, get_delimiter(language_org))
        If String.IsNullOrEmpty(text_org) Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        Dim res = ServerAccessor.get_auto_trans(text_org, language_org, language_trans)
        If Not show_error_message_from_server(Nothing, "翻訳に失敗しました。", res(0)) Then
            Exit Sub
        End If

        Dim strs As New List(Of String)
        For Each res_cel As ServerAccessor.APIResponseBean In res
            Dim ati As ModuleBean.AutoTransInfo = CType(res_cel.value, ModuleBean.AutoTransInfo)
            strs.Add(ati.text_translated)
        Next

        ' The target is the first cell itself when replacing. Otherwise it is that cell's row in
        ' the chosen output column.
        Dim range_translated As Excel.Range = rng.Cells(1)
        If Not rep Then
            range_translated = worksheet.Cells(range_translated.Row, utrans_col_index)
        End If
        range_translated.Value = Join(strs.ToArray, get_delimiter(language_trans))

    End Sub


    Private Sub localize()

        ' Switches the thread's UI culture to Excel's own UI language ID, so the resource lookups
        ' below pick that language's texts.
        Dim lang As Integer = APP_EXCEL.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI)
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(lang)

        Dim resources As System.ComponentModel.ComponentResourceManager = New _
                    System.ComponentModel.ComponentResourceManager(GetType(RibbonTexTra))

        resources.ApplyResources(Me.Buttonアプリケーション設定, "Buttonアプリケーション設定")
        resources.ApplyResources(Me.ButtonAPI, "ButtonAPI")
        resources.ApplyResources(Me.ButtonHelp, "ButtonHelp")
        resources.ApplyResources(Me.ButtonReplaceLang, "ButtonReplaceLang")
        resources.ApplyResources(Me.Buttonシート翻訳, "Buttonシート翻訳")
        ' This button takes its texts from the resource key Buttonみんなの自動翻訳 rather than from its
        ' own name.
        resources.ApplyResources(Me.Buttonその他, "Buttonみんなの自動翻訳")
        resources.ApplyResources(Me.Button翻訳, "Button翻訳")
        resources.ApplyResources(Me.Button翻訳_結合, "Button翻訳_結合")
        resources.ApplyResources(Me.CheckBox右隣, "CheckBox右隣")
        resources.ApplyResources(Me.CheckBox訳文置換, "CheckBox訳文置換")
        resources.ApplyResources(Me.DropDownLang1, "DropDownLang1")
        resources.ApplyResources(Me.DropDownLang2, "DropDownLang2")
        resources.ApplyResources(Me.ComboBox訳文列, "ComboBox訳文列")

        resources.ApplyResources(Me.GroupProperty, "GroupProperty")
        resources.ApplyResources(Me.GroupTrans, "GroupTrans")

        ' Rebuilding the lists afterwards restores the dropdown selections from My.Settings and
        ' resets the output column to "A".
        set_items_DropDownLang()
        set_items_ComboBox訳文列()

    End Sub

End Class
