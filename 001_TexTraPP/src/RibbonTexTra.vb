' Adds a PowerPoint ribbon tab that drives translation, bilingual export, dictionary registration
' and settings. On load, `localize` applies ribbon labels in PowerPoint's UI language and then
' fills the two language dropdowns from the `Language` enum and the saved settings. Most buttons
' open a `ContextMenuStrip` at the mouse position, and its items are wired with `AddHandler` to
' the private routines below. Language choices and menu check states are kept in `My.Settings`,
' and those routines read them when they run. On close, the current setup is written to a
' timestamped backup file.
Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports TexTra_PP.ModuleConstants
Imports TexTra_PP.ModuleBean

Public Class RibbonTexTra

    ''' <summary>
    ''' Runs once when the ribbon loads, so the labels and dropdown items are set up here rather
    ''' than in the designer.
    ''' </summary>
    Private Sub RibbonTexTra_Load(sender As Object, e As RibbonUIEventArgs) Handles MyBase.Load
        localize()
    End Sub

    Private Sub RibbonTexTra_Close(sender As Object, e As EventArgs) Handles MyBase.Close
        '設定ファイル保存
        backup_settings()
    End Sub

    '設定ファイルのバックアップ（新しい10件を残す）
    Private Sub backup_settings()
        Try
            Dim folder_path As String = IO.Path.GetDirectoryName(APP_DATA_FOLDER) & "\backup_settings\"
            If Not IO.Directory.Exists(folder_path) Then
                IO.Directory.CreateDirectory(folder_path)
            End If

            ' The `yyMMdd HHmmss` stamp makes the file names sort by time in plain string order,
            ' so the alphabetical sort below puts the oldest files first.
            save_my_setup(folder_path & "settings_backup_" & Now.ToString("yyMMdd HHmmss") & ".xml")

            Dim arr As List(Of String) = IO.Directory.GetFiles(folder_path, "*.xml").ToList
            arr.Sort()

            Const save_file_max_count As Integer = 10
            ' Deletes everything except the last 10 names. With 13 files, `i` runs from 0 to 2 and
            ' removes the 3 oldest. With 10 or fewer files, the upper bound is below 0 and the
            ' loop does nothing. Any other `.xml` file in the folder also counts toward the 10.
            For i As Integer = 0 To arr.Count - 1 - save_file_max_count
                Try
                    IO.File.Delete(arr(i))
                Catch
                End Try
            Next

        Catch
        End Try
    End Sub

    '言語選択ドロップダウン
    Private Sub set_items_DropDownLang()
        ' Both dropdowns get the same items in enum order, skipping `none`.
        ' `ButtonReplaceLang_Click` relies on this, because it swaps selections by index.
        For Each dropdown In {DropDownLang1, DropDownLang2}
            For Each lang In [Enum].GetValues(GetType(Language))
                If lang = Language.none Then Continue For
                Dim item = Factory.CreateRibbonDropDownItem()
                item.Tag = lang
                item.Label = get_言語名(lang)
                dropdown.Items.Add(item)
            Next
        Next
        ' Restores the saved source and target languages. If no item's tag matches the saved
        ' value, the dropdown keeps its default selection.
        For Each item As RibbonDropDownItem In DropDownLang1.Items
            If item.Tag = My.Settings.lang_org Then
                DropDownLang1.SelectedItem = item
                Exit For
            End If
        Next
        For Each item As RibbonDropDownItem In DropDownLang2.Items
            If item.Tag = My.Settings.lang_trans Then
                DropDownLang2.SelectedItem = item
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shared handler for both dropdowns. It keeps the two languages different and then persists
    ''' them. The previous choices are still in `My.Settings` at this point, so they can be used to
    ''' undo a clash.
    ''' </summary>
    Private Sub DropDownLang1_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles DropDownLang1.SelectionChanged, DropDownLang2.SelectionChanged

        Dim language_1 As Language = DropDownLang1.SelectedItem.Tag
        Dim language_2 As Language = DropDownLang2.SelectedItem.Tag

        ' When both sides match, the other dropdown takes the language the changed side held
        ' before. For example, with saved values source `ja` and target `en`, picking `en` as the
        ' source sets the target to the old source `ja`, so the saved pair becomes `en`/`ja`.
        If language_1 = language_2 Then

            ' When the swap button calls this handler, `sender` is the button rather than a
            ' dropdown, so a clash falls into the `Else` branch.
            If sender Is DropDownLang1 Then
                'Form1のDropDownの選択が原文側の場合→原文と反対の言語を選択状態にする
                With DropDownLang2
                    For Each item As RibbonDropDownItem In .Items
                        If item.Tag = My.Settings.lang_org Then
                            .SelectedItem = item
                            Exit For
                        End If
                    Next
                    language_2 = .SelectedItem.Tag
                End With
            Else
                'Form1のDropDownの選択が翻訳先側の場合→翻訳先と反対の言語を選択状態にする
                With DropDownLang1
                    For Each item As RibbonDropDownItem In .Items
                        If item.Tag = My.Settings.lang_trans Then
                            .SelectedItem = item
                            Exit For
                        End If
                    Next
                    language_1 = .SelectedItem.Tag
                End With
            End If
        End If

        My.Settings.lang_org = language_1
        My.Settings.lang_trans = language_2
        My.Settings.Save()

    End Sub

    '言語入替ボタン
    Private Sub ButtonReplaceLang_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonReplaceLang.Click
        ' The indices can be exchanged because both lists hold the same items in the same order.
        ' The handler is then called directly so the swapped pair is saved.
        Dim selected_index1 = DropDownLang1.SelectedItemIndex
        Dim selected_index2 = DropDownLang2.SelectedItemIndex
        DropDownLang1.SelectedItemIndex = selected_index2
        DropDownLang2.SelectedItemIndex = selected_index1
        DropDownLang1_SelectionChanged(sender, e)
    End Sub

    Private Sub ButtonTranslate_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonTranslate.Click
        ' Stops before showing the menu if the API information check fails.
        If ServerAccessor.check_setting_api_info() = False Then Exit Sub

        Dim show_point = Cursor.Position

        Dim cms As New ContextMenuStrip
        Dim translate_selected = cms.Items.Add(My.Resources.mes_0101)
        Dim translate_all = cms.Items.Add(My.Resources.mes_0102)
        Dim delete_translated = cms.Items.Add(My.Resources.mes_0103)
        Dim output_setting = cms.Items.Add(My.Resources.mes_0113)
        Dim new_slide_output_mi = CType(output_setting, ToolStripMenuItem).DropDownItems.Add(My.Resources.mes_0114)
        ' The check mark reflects the setting at the moment the menu is built. Clicking the item
        ' only flips the value, which the translation routines read when they run.
        CType(new_slide_output_mi, ToolStripMenuItem).Checked = My.Settings.訳文を新規スライドに出力
        AddHandler CType(translate_selected, ToolStripMenuItem).Click, AddressOf 翻訳_選択中のスライド
        AddHandler CType(translate_all, ToolStripMenuItem).Click, AddressOf 翻訳_全スライド
        AddHandler CType(delete_translated, ToolStripMenuItem).Click, AddressOf ModulePP.削除_翻訳_全スライド
        AddHandler CType(new_slide_output_mi, ToolStripMenuItem).Click, Sub() My.Settings.訳文を新規スライドに出力 = Not My.Settings.訳文を新規スライドに出力

        cms.Show(show_point)
    End Sub

    '選択または全てのスライドを翻訳
    Private Sub 翻訳_選択中のスライド()
        ' Stops with a warning if the selection yields no slides.
        Dim slides = get_selected_slides()
        If is_empty(slides) Then
            MsgBox(My.Resources.mes_0104, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        For Each base_slide In slides
            Dim slide = base_slide
            If My.Settings.訳文を新規スライドに出力 Then
                ' `Duplicate` returns a range, and element 1 is the copy. The translation is then
                ' written into the copy, and the original slide is kept.
                slide = slide.Duplicate()(1)
            End If

            translate_slide(slide)

            ' Each slide is selected after it is processed, so the last processed slide stays
            ' selected at the end.
            slide.Select()
        Next
    End Sub
    Private Sub 翻訳_全スライド()
        ' Same loop as for the selected slides, but over every slide and without an emptiness
        ' check.
        Dim slides = get_all_slides()
        Cursor.Current = Cursors.WaitCursor
        For Each base_slide In slides
            Dim slide = base_slide
            If My.Settings.訳文を新規スライドに出力 Then
                slide = slide.Duplicate()(1)
            End If

            translate_slide(slide)

            slide.Select()
        Next
    End Sub

    '設定ボタン　クリック
    Private Sub Button設定_Click(sender As Object, e As RibbonControlEventArgs) Handles Button設定.Click

        Dim show_point = Cursor.Position

        Dim cms As New ContextMenuStrip
        Dim property_window = cms.Items.Add(My.Resources.mes_0021)
        Dim api_setting = cms.Items.Add(My.Resources.mes_0020)
        Dim help_menu = cms.Items.Add(My.Resources.mes_0022)
        Dim open_website_help = CType(help_menu, ToolStripMenuItem).DropDownItems.Add(My.Resources.mes_0112)
        Dim open_website_qa = CType(help_menu, ToolStripMenuItem).DropDownItems.Add("QA")
        Dim open_update_history = cms.Items.Add(My.Resources.mes_0145)

        With CType(open_website_help, ToolStripMenuItem)
            .ToolTipText = My.Resources.mes_0025
        End With
        With CType(open_website_qa, ToolStripMenuItem)
            .ToolTipText = My.Resources.mes_0027
        End With
        ' The property window is also guarded by the API information check. The API setup item is
        ' not, so the API can still be configured when that check fails.
        AddHandler CType(property_window, ToolStripMenuItem).Click, Sub()
                                                                        If ServerAccessor.check_setting_api_info() = False Then Exit Sub
                                                                        Dim property_form As New FormProperty
                                                                        property_form.ShowDialog()
                                                                    End Sub
        AddHandler CType(api_setting, ToolStripMenuItem).Click, Sub() open_API設定画面()
        ' Help and QA links are built from `CommonInfo.Server_URL`. The update history text file
        ' is opened from `PATH_EXE`.
        AddHandler CType(open_website_help, ToolStripMenuItem).Click, Sub() Process.Start(CommonInfo.Server_URL)
        AddHandler CType(open_website_qa, ToolStripMenuItem).Click, Sub() Process.Start(CommonInfo.Server_URL + "content/qa/")
        AddHandler CType(open_update_history, ToolStripMenuItem).Click, Sub() Process.Start(PATH_EXE + "Update history.txt")

        cms.Show(show_point)
    End Sub

    'API設定画面を開く
    Private Sub open_API設定画面()
        ' The API settings are loaded first so that `need_password` can decide whether a password
        ' prompt is needed. If that prompt does not report success, the settings form is not
        ' opened.
        FormAPI設定.load_api_setting_from_app_folder()
        If FormAPI設定_パス設定.need_password() Then
            Dim password_form As New FormAPI設定_パス設定(True)
            password_form.ShowDialog()
            If password_form.succeeded = False Then
                Exit Sub
            End If
        End If
        Dim setting_form As New FormAPI設定
        setting_form.ShowDialog()
    End Sub

    '対訳辞書登録　クリック
    Private Sub Button対訳登録_Click(sender As Object, e As RibbonControlEventArgs) Handles Button対訳登録.Click
        ' Requires valid API information and at least one `TextInfo` before the registration form
        ' is used.
        If ServerAccessor.check_setting_api_info() = False Then Exit Sub
        Dim list_text_info = get_list_text_info()
        If is_empty(list_text_info) Then
            MsgBox(My.Resources.mes_0105, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' Reuses a form of this type if `open_form` returns one, so repeated clicks refill the
        ' existing window instead of opening another. The form is shown first, then given the text
        ' and dictionary.
        Dim form As Form登録_対訳 = open_form(GetType(Form登録_対訳))
        If IsNothing(form) Then
            form = New Form登録_対訳
        End If
        form.Show()
        form.set_text_info(list_text_info)
        form.set_dic()
    End Sub

    'ヘルプ開く
    Private Sub Buttonヘルプ_Click(sender As Object, e As RibbonControlEventArgs) Handles Buttonヘルプ.Click
        open_ヘルプ()
    End Sub

    'ファイル保存
    Private Sub Button出力_Click(sender As Object, e As RibbonControlEventArgs) Handles Button出力.Click

        Dim show_point = Cursor.Position
        Dim cms As New ContextMenuStrip

        Dim pp_output = cms.Items.Add("PowerPoint")
        ' Both PowerPoint items share one handler, which tells them apart by their display text.
        Dim pp_output_origin = CType(pp_output, ToolStripMenuItem).DropDownItems.Add(My.Resources.mes_0106)
        AddHandler CType(pp_output_origin, ToolStripMenuItem).Click, AddressOf output_trans_pp
        Dim pp_output_translate = CType(pp_output, ToolStripMenuItem).DropDownItems.Add(My.Resources.mes_0107)
        AddHandler CType(pp_output_translate, ToolStripMenuItem).Click, AddressOf output_trans_pp

        Dim text_output = cms.Items.Add(My.Resources.mes_0108)
        Dim text_origin = CType(text_output, ToolStripMenuItem).DropDownItems.Add(My.Resources.mes_0033)
        Dim text_translation = CType(text_output, ToolStripMenuItem).DropDownItems.Add(My.Resources.mes_0034)
        Dim text_origin_translation = CType(text_output, ToolStripMenuItem).DropDownItems.Add(My.Resources.mes_0035)

        ' The three text export items share `output_trans_text`, which maps the clicked item's
        ' text back to an `出力対象` value.
        AddHandler CType(text_origin, ToolStripMenuItem).Click, AddressOf output_trans_text
        AddHandler CType(text_translation, ToolStripMenuItem).Click, AddressOf output_trans_text
        AddHandler CType(text_origin_translation, ToolStripMenuItem).Click, AddressOf output_trans_text

        Dim page_number_mi = CType(text_output, ToolStripMenuItem).DropDownItems.Add(My.Resources.mes_0109)

        Dim page_number_checked = My.Settings.ページ番号を入れる
        CType(page_number_mi, ToolStripMenuItem).Checked = page_number_checked
        ' The closure captures the check state from when the menu was built and stores its
        ' negation. It saves immediately because the export reads this setting later.
        AddHandler CType(page_number_mi, ToolStripMenuItem).Click, Sub()
                                                                       My.Settings.ページ番号を入れる = Not page_number_checked
                                                                       My.Settings.Save()
                                                                   End Sub

        cms.Show(show_point)
    End Sub

    Private Sub output_trans_text(sender As ToolStripMenuItem, e As EventArgs)

        ' Starts from `原文`, which covers the `mes_0033` item. The resource strings must stay
        ' distinct, or the comparison would pick the wrong target.
        Dim target = 出力対象.原文
        Select Case sender.Text
            Case My.Resources.mes_0034
                target = 出力対象.訳文
            Case My.Resources.mes_0035
                target = 出力対象.両方
        End Select

        Dim list_text_info = get_list_text_info()
        If is_empty(list_text_info) Then
            MsgBox(My.Resources.mes_0105, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        output_対訳(list_text_info, target)
    End Sub

    'PP出力
    Private Sub output_trans_pp(sender As ToolStripMenuItem, e As EventArgs)
        ' Any item other than the `mes_0106` one produces `訳文`.
        Dim target = If(sender.Text = My.Resources.mes_0106, 出力対象.原文, 出力対象.訳文)
        output_対訳_to_PP(target)
    End Sub

    '対訳出力ファイル保存
    Private Sub output_対訳(ByVal list_text_info As List(Of TextInfo), ByVal target As 出力対象)
        Dim write_path As String = Nothing

        Dim sfd As New SaveFileDialog
        sfd.Title = My.Resources.mes_0110
        sfd.Filter = My.Resources.mes_0111
        ' Suggests the active presentation's name with its extension replaced by `.tsv`. Nothing
        ' is written if the dialog is cancelled.
        Dim filename = APP_PP.ActivePresentation.Name
        filename = Path.GetFileNameWithoutExtension(filename) + ".tsv"
        sfd.FileName = filename

        If DialogResult.OK = sfd.ShowDialog() Then
            write_path = sfd.FileName

            Dim list_output As New List(Of List(Of String))

            Dim page_number_checked = My.Settings.ページ番号を入れる
            For Each info In list_text_info
                Dim list_line As New List(Of String)
                ' Each row optionally starts with the page number, followed by one or two text
                ' columns. For example, with page numbers on and target `両方`, a row is page,
                ' `text_org`, `text_trans`.
                If page_number_checked Then
                    list_line.Add(info.page.ToString)
                End If

                Select Case target
                    Case 出力対象.原文 : list_line.Add(info.text_org)
                    Case 出力対象.訳文 : list_line.Add(info.text_trans)
                    Case 出力対象.両方
                        list_line.Add(info.text_org)
                        list_line.Add(info.text_trans)
                End Select
                list_output.Add(list_line)
            Next

            output_tsv(write_path, list_output)
        End If
    End Sub

    Private Sub localize()
        'リボンのラベル変更
        Dim lcid = APP_PP.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI)
        ' Sets the thread's UI culture from PowerPoint's interface language ID, so the
        ' `ComponentResourceManager` below reads the matching localized resources.
        Dim ci = New System.Globalization.CultureInfo(lcid)
        System.Threading.Thread.CurrentThread.CurrentUICulture = ci

        Dim resource = New System.ComponentModel.ComponentResourceManager(GetType(RibbonTexTra))

        resource.ApplyResources(ButtonTranslate, "ButtonTranslate")
        resource.ApplyResources(Buttonヘルプ, "Buttonヘルプ")
        resource.ApplyResources(Button出力, "Button出力")
        resource.ApplyResources(Button設定, "Button設定")
        resource.ApplyResources(Button対訳登録, "Button対訳登録")

        resource.ApplyResources(ButtonReplaceLang, "ButtonReplaceLang")

        resource.ApplyResources(DropDownLang1, "DropDownLang1")
        resource.ApplyResources(DropDownLang2, "DropDownLang2")

        ' The dropdown items are added here, after the labels, so the item list is filled once per
        ' ribbon load.
        set_items_DropDownLang()
    End Sub

End Class
