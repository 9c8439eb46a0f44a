' Drives a Word ribbon whose buttons each build a fresh ContextMenuStrip at the mouse position and
' attach lambdas that call into ModuleWordDoc, ServerAccessor, My.Settings and various forms. The
' translation, editing, settings, export and other menus are rebuilt on every click, so their
' checkmarks reflect the settings and class fields as they are at that moment. The dictionary menu
' looks up the selected text on the server and shows the candidate terms ten at a time. For each
' further page it rebuilds itself from the cached results instead of querying again. The fields
' _langs_dic, _web_lang and _dic_cand_output_to_clipboard carry the user's menu choices from one
' opening to the next. On load, localize switches to Word's UI language before filling the
' language drop-downs, which are kept distinct and saved; on close, the settings are backed up to
' a timestamped XML file.
Imports System.Linq
Imports System.Xml.Serialization
Imports System.IO
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms

Public Class RibbonTexTra
    ''' <summary>
    ''' Load runs localize once, so the culture switch and the filling of the drop-downs happen
    ''' before any button handler runs.
    ''' </summary>
    Private Sub RibbonTexTra_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
        localize()
    End Sub
    ''' <summary>
    ''' Saves a copy of the current settings each time the ribbon closes; backup_settings swallows
    ''' every exception, so a failed backup cannot stop the close.
    ''' </summary>
    Private Sub RibbonTexTra_Close(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Close
        'プロパティの設定をバックアップ
        backup_settings()
    End Sub
    ''' <summary>
    ''' Writes the settings to a new timestamped XML file, then prunes the folder so that only the
    ''' newest files remain; the outer empty Catch makes any failure silent.
    ''' </summary>
    Private Sub backup_settings()
        Try
            ' Backups go to a fixed subfolder of the roaming application-data folder; the trailing
            ' backslash lets the file name be appended directly.
            Dim folder_backup As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Torrolix\TexTra Word Addin\backup_settings\"
            If Not System.IO.Directory.Exists(folder_backup) Then System.IO.Directory.CreateDirectory(folder_backup)
            ' The fixed-width yyMMdd HHmmss stamp makes the names sort in time order as plain
            ' strings, which the pruning below depends on; two closes within the same second
            ' produce the same file name.
            ModuleXML.save_my_setup(folder_backup + "settings_backup_" & Now.ToString("yyMMdd HHmmss") & ".xml")
            '古いバックアップは消しておく
            Dim old_files = IO.Directory.GetFiles(folder_backup, "*.xml").ToList
            ' An ascending string sort puts the oldest backups first, because every name shares
            ' the same prefix followed by a fixed-width timestamp.
            old_files.Sort()
            ' NUM_CAND_IN_PAGE (10) also serves as the number of backups that are kept.
            Dim num_leave As Integer = NUM_CAND_IN_PAGE
            ' Deletes indexes 0 through Count-11, which is every file except the last ten; for
            ' example, 13 files lose indexes 0–2, and with ten or fewer files the range is empty
            ' and nothing is removed.
            For i = 0 To old_files.Count - 1 - num_leave
                ' A file that cannot be deleted is skipped, so the remaining old files are still
                ' tried.
                Try
                    File.Delete(old_files(i))
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Builds the translate menu at the mouse position on each click, so its checkmarks match the
    ''' two comment-output settings as they are now.
    ''' </summary>
    Private Sub ButtonTranslate_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonTranslate.Click
        Dim show_location = New System.Drawing.Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        Dim menu As New ContextMenuStrip
        With menu.Items
            '翻訳 (処理)
            Dim itm_選択文_翻訳 = DirectCast(.Add(My.Resources.mes_0101), ToolStripMenuItem)
            Dim itm_文単位1 = DirectCast(.Add(My.Resources.mes_0102), ToolStripMenuItem)
            Dim itm_文単位2 = DirectCast(.Add(My.Resources.mes_0103), ToolStripMenuItem)
            '原文の処理
            .Add(New ToolStripSeparator)
            Dim itm_非翻訳領域の設定 = DirectCast(.Add(My.Resources.mes_0139), ToolStripMenuItem)
            Dim itm_非翻訳領域を解除 = DirectCast(.Add(My.Resources.mes_0141), ToolStripMenuItem)
            '翻訳 (設定)
            .Add(New ToolStripSeparator)
            Dim itm_翻訳_設定 = DirectCast(.Add(My.Resources.mes_0111), ToolStripMenuItem)
            ' The 訳文 item reflects 原文をコメントに出力, and the two ruby sub-items reflect 翻訳_コメントに訳文.
            Dim itm_翻訳_訳文 = DirectCast(itm_翻訳_設定.DropDownItems.Add(My.Resources.mes_0138), ToolStripMenuItem)
            Dim itm_ルビ = DirectCast(itm_翻訳_設定.DropDownItems.Add(My.Resources.mes_0104), ToolStripMenuItem)
            Dim itm_ルビ位置指定なし = DirectCast(itm_ルビ.DropDownItems.Add(My.Resources.mes_0105), ToolStripMenuItem)
            Dim itm_ルビ位置指定あり = DirectCast(itm_ルビ.DropDownItems.Add(My.Resources.mes_0106), ToolStripMenuItem)
            itm_ルビ位置指定なし.ToolTipText = My.Resources.mes_0107
            itm_ルビ位置指定あり.ToolTipText = My.Resources.mes_0108
            itm_非翻訳領域の設定.ToolTipText = My.Resources.mes_0140
            itm_翻訳_訳文.Checked = My.Settings.原文をコメントに出力
            ' The two ruby items form an exclusive pair: exactly one is checked, and both are
            ' derived from the single setting 翻訳_コメントに訳文.
            itm_ルビ位置指定あり.Checked = My.Settings.翻訳_コメントに訳文
            itm_ルビ位置指定なし.Checked = Not itm_ルビ位置指定あり.Checked
            ' Appends the label of the currently checked ruby choice to the submenu caption
            ' through message 109, so the active mode shows without opening the submenu.
            itm_ルビ.Text &= get_message(109, If(itm_ルビ位置指定あり.Checked, itm_ルビ位置指定あり.Text, itm_ルビ位置指定なし.Text))

            ' The integer passed to ModuleWordDoc.翻訳 (0, 1 or 2) is the only thing that
            ' distinguishes the three translate commands.
            AddHandler itm_選択文_翻訳.Click, Sub(sender1, e1) ModuleWordDoc.翻訳(0)
            AddHandler itm_文単位1.Click, Sub(sender1, e1) ModuleWordDoc.翻訳(1)
            AddHandler itm_文単位2.Click, Sub(sender1, e1) ModuleWordDoc.翻訳(2)
            AddHandler itm_非翻訳領域の設定.Click, Sub(sender1, e1) set_no_translation_area()
            AddHandler itm_非翻訳領域を解除.Click, Sub(sender1, e1) remove_no_translation_area()
            ' The item does not toggle itself, so the new value is the inverse of the check shown
            ' when the menu opened. Turning it on also clears 翻訳_コメントに訳文, so these menus never
            ' leave both comment outputs on.
            AddHandler itm_翻訳_訳文.Click, Sub(sender1, e1)
                                                Dim checked As Boolean = Not itm_翻訳_訳文.Checked
                                                My.Settings.原文をコメントに出力 = checked
                                                If checked Then My.Settings.翻訳_コメントに訳文 = False
                                            End Sub
            ' One handler serves both ruby items. Clicking the あり item stores True and any other
            ' sender stores False; storing True also clears 原文をコメントに出力.
            Dim set_ruby_position As EventHandler = Sub(sender1 As Object, e1 As EventArgs)
                                                        Dim checked As Boolean = sender1 Is itm_ルビ位置指定あり
                                                        My.Settings.翻訳_コメントに訳文 = checked
                                                        If checked Then My.Settings.原文をコメントに出力 = False
                                                    End Sub
            AddHandler itm_ルビ位置指定なし.Click, set_ruby_position
            AddHandler itm_ルビ位置指定あり.Click, set_ruby_position
        End With
        ' The position was captured before the menu was built, so the menu opens where the ribbon
        ' button was clicked.
        menu.Show(show_location)
    End Sub
    ''' <summary>
    ''' Edit menu whose only item runs remove_space_from_range on the current selection.
    ''' </summary>
    Private Sub Button編集_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button編集.Click
        Dim show_location = New System.Drawing.Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        Dim menu As New ContextMenuStrip
        With menu.Items
            Dim itm = DirectCast(.Add(My.Resources.mes_0143), ToolStripMenuItem)
            AddHandler itm.Click, Sub(sender1, e1) remove_space_from_range()
        End With
        menu.Show(show_location)
    End Sub
    ''' <summary>
    ''' Wraps the selection in the NO_TRANS_ST and NO_TRANS_ED markers, but only after
    ''' is_selected_text(True) reports a selection and the text is checked for line breaks.
    ''' </summary>
    Private Sub set_no_translation_area()
        '選択範囲を非翻訳範囲に設定
        If ModuleWordDoc.is_selected_text(True) Then
            Dim range As Microsoft.Office.Interop.Word.Range = ModuleWordDoc.get_range_selected(True)
            Dim str_range = ModuleWordDoc.get_range_text(range)

            '改行を含めてはいけない
            For Each ch In str_range
                If ModuleWordDoc.LIST_RETURN_CHAR.Contains(ch) Then
                    MsgBox(My.Resources.mes_0144, MsgBoxStyle.Exclamation)
                    Return
                End If
            Next
            Try
                '選択範囲にタグを設定
                ModuleWordDoc.get_range(range.Start, -1, True).Text = NO_TRANS_ST
                ModuleWordDoc.get_range(range.End, -1, True).Text = NO_TRANS_ED
                ' Moves the range end forward by the start marker's length before reselecting the
                ' range.
                range.End += NO_TRANS_ST.Length
                range.Select()
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Scans the selection with a sliding window as wide as NO_TRANS_ST and deletes each window
    ''' whose text equals either marker; an end marker is therefore found only when it has that same
    ''' width.
    ''' </summary>
    Private Sub remove_no_translation_area()
        If Not String.IsNullOrWhiteSpace(ModuleWordDoc.get_selected_text(True)) Then
            Dim range As Microsoft.Office.Interop.Word.Range = ModuleWordDoc.get_range_selected(True)
            '範囲を再度検索して削除
            Dim len_tag As Integer = NO_TRANS_ST.Length
            ' num_chars is the last offset at which a full window still fits; for example, a
            ' 10-character selection with a 3-character marker gives offsets 0 through 7.
            Dim num_chars As Integer = range.End - range.Start - len_tag
            Dim i As Integer = 0
            Try
                ' The bound is rechecked on every pass because each deletion shortens the text.
                While i <= num_chars
                    Dim rng_window As Microsoft.Office.Interop.Word.Range = ModuleWordDoc.get_range(range.Start + i, range.Start + i + len_tag, True)
                    If rng_window.Text = NO_TRANS_ST OrElse rng_window.Text = NO_TRANS_ED Then
                        ' After a deletion the following text shifts left, so num_chars shrinks by
                        ' the marker length and i steps back. The i += 1 below then examines the
                        ' same offset again; for example, a marker deleted at offset 4 causes
                        ' offset 4 to be rescanned with its new characters.
                        num_chars -= rng_window.Text.Length
                        i -= 1
                        rng_window.Text = ""
                    End If
                    i += 1
                End While
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Removes every half-width space and every full-width space from the selected text, writes the
    ''' result back over the selection and reselects it.
    ''' </summary>
    Private Sub remove_space_from_range()
        '範囲内のスペース
        If ModuleWordDoc.is_selected_text(False) Then
            Dim range As Microsoft.Office.Interop.Word.Range = ModuleWordDoc.get_range_selected(True)
            Try
                Dim txt As String = ModuleWordDoc.get_range_text(range)
                txt = System.Text.RegularExpressions.Regex.Replace(txt, " ", "")
                ' This second pattern is the ideographic full-width space used in Japanese text,
                ' which the first pass leaves in place.
                txt = System.Text.RegularExpressions.Regex.Replace(txt, "　", "")
                range.Text = txt
                range.Select()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks the API credentials through ServerAccessor.check_setting_api_info before any lookup;
    ''' a False result returns without building the menu, and exceptions go to
    ''' show_error_message_exception.
    ''' </summary>
    Private Sub Button辞書引き_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button辞書引き.Click
        '辞書引き 
        Try
            Dim is_ok As Boolean = ServerAccessor.check_setting_api_info()
            If Not is_ok Then Return
            '(マウス近傍にコンテキストメニュー表示)
            show_menu_辞書引き_マウス()  'メニューはマウス近くに表示するため位置指定
        Catch ex As Exception
            show_error_message_exception(ex, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Entry point for the lookup menu at the mouse, starting at page 0 with no cached results, so
    ''' the server is queried when there is text and a usable term dictionary.
    ''' </summary>
    Public Sub show_menu_辞書引き_マウス()
        Try
            Dim loc_menu = New System.Drawing.Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
            show_辞書メニュー_辞書候補(0, Nothing, loc_menu)
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the whole dictionary menu: the selected text, the server's candidate terms split into
    ''' pages of NUM_CAND_IN_PAGE, the web search sites and a settings submenu. Page changes call
    ''' this method again with list_cand_pre, which skips the server and reuses the first result.
    ''' </summary>
    Private Sub show_辞書メニュー_辞書候補(Optional ByVal target_page As Integer = 0, Optional ByVal list_cand_pre As List(Of LookUpDicResultInfo) = Nothing, Optional ByVal next_location As Drawing.Point = Nothing)
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        '---------------------[(re)作成]
        Dim show_location As Drawing.Point = If(Not IsNothing(next_location), next_location, New System.Drawing.Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y))
        '=== create menu ===
        Dim menu As New ContextMenuStrip
        ' The settings submenu is filled by the set_辞書メニュー_* helpers and add_web_menu, and is
        ' added to the bottom of the menu last.
        Dim itm_property_辞書引き As New ToolStripMenuItem(My.Resources.mes_0111)
        '(言語)
        Dim lang = set_辞書メニュー_言語(itm_property_辞書引き)
        Dim lang_org As Language = lang(0)
        Dim lang_trs As Language = lang(1)
        '(出力先)
        set_辞書メニュー_出力先(itm_property_辞書引き)
        '-- まずは語句を取得 --
        With menu.Items
            Dim sel_range As Microsoft.Office.Interop.Word.Range = ModuleWordDoc.get_range_selected(True)
            ' A missing range or missing text becomes an empty string, so the length and blank
            ' checks below never act on Nothing.
            Dim sel_text As String =
                If(Not IsNothing(sel_range) AndAlso Not IsNothing(sel_range.Text),
                        sel_range.Text,
                        "")
            ' range_org is built from 0 and the length of the selected text, and it decides below
            ' which results overlap the selection.
            Dim range_org As New ModuleBean.Range(0, sel_text.Count)

            ' A blank selection yields only a hint item, but the web and settings parts are still
            ' added below.
            If String.IsNullOrWhiteSpace(sel_text) Then
                .Add(My.Resources.mes_0112)
            Else
                '(訳語取得)
                Dim err_info_dic As ServerAccessor.APIResponseBean = Nothing
                Dim list_dic = CommonInfo.get_usable_term_dic(lang_org, lang_trs, err_info_dic, True)
                ' The lookup continues only when at least one term dictionary is usable for this
                ' language pair; otherwise a single item offers to open the settings on the
                ' glossary tab.
                If is_empty(list_dic) Then
                    '-- 用語集がない  --
                    Dim itm = DirectCast(.Add(My.Resources.mes_0113), ToolStripMenuItem)  '"用語集にデータが存在しません。"
                    ' Shows a new FormProperty on the glossary tab only when open_form returns
                    ' Nothing; otherwise the new instance is never shown.
                    AddHandler itm.Click, Sub(sender, e)
                                              Try
                                                  Dim frm = New FormProperty
                                                  frm.init_tab_panel = frm.TabPage用語集
                                                  Dim ofrm = open_form(GetType(FormProperty))
                                                  If IsNothing(ofrm) Then '存在しない時
                                                      frm.Show()
                                                  End If
                                              Catch ex As Exception
                                                  MsgBox(ex.Message + vbCrLf + ex.StackTrace)
                                              End Try
                                          End Sub
                Else
                    '最初に辞書引きした時の結果がある時はそれを利用
                    Dim list_candidate As List(Of LookUpDicResultInfo)
                    ' Only the first build of the menu calls ServerAccessor.lookup_dic; when
                    ' show_error_message_from_server returns False, the build stops and no menu is
                    ' shown.
                    If IsNothing(list_cand_pre) Then
                        Dim lkdic_info As New LookUpDicInfo
                        lkdic_info.text = sel_text
                        lkdic_info.language = lang_org
                        Dim lkdic_ret As ServerAccessor.APIResponseBean = ServerAccessor.lookup_dic(lkdic_info, lang_trs, True)
                        If Not show_error_message_from_server(Nothing, My.Resources.mes_0114, lkdic_ret, Nothing, Nothing) Then
                            Exit Sub
                        End If
                        '-- 取得     --
                        list_candidate = lkdic_ret.value
                        '(取得)
                        If is_empty(list_candidate) AndAlso
                            Not String.IsNullOrWhiteSpace(sel_range.Text) AndAlso
                            sel_text <> sel_range.Text Then      '本来のWordの選択範囲で再検索する。
                            ' Retries once with the raw Word selection text when the first lookup
                            ' returned nothing and that text differs from sel_text.
                            lkdic_info.text = sel_range.Text
                            lkdic_ret = ServerAccessor.lookup_dic(lkdic_info, lang_trs, True)
                            If Not show_error_message_from_server(Nothing, My.Resources.mes_0114, lkdic_ret, Nothing, Nothing) Then
                                Exit Sub
                            End If
                            '-- 取得     --
                            list_candidate = lkdic_ret.value
                        End If
                    Else
                        list_candidate = list_cand_pre
                    End If
                    '(訳語追加)
                    Dim dic_lang As String = ModuleConstants.get_language_direction(lang_org, lang_trs, " → ")
                    ' The caption joins the language direction, written with an arrow, to the
                    ' selected text; it is shown alone when there are no candidates.
                    Dim title_current_word = get_message(115, dic_lang, sel_text)
                    If is_empty(list_candidate) Then   '値なしの場合
                        .Add(New ToolStripMenuItem(title_current_word))
                    Else
                        '順番を再配置する。選択範囲のすぐ近くを先頭に持ってくる
                        Dim list_1番目 As New List(Of LookUpDicResultInfo)
                        Dim list_2番目以降 As New List(Of LookUpDicResultInfo)
                        For Each res In list_candidate
                            If res.position < range_org.index_end AndAlso res.position + res.length > range_org.index Then
                                list_1番目.Add(res)
                            Else
                                list_2番目以降.Add(res)
                            End If
                        Next
                        list_1番目.AddRange(list_2番目以降)
                        If is_empty(list_1番目) Then  '値なしの場合
                            .Add(New ToolStripMenuItem(title_current_word))
                        Else
                            '候補の用語を順にリストアップ
                            Dim list_cand_term As New List(Of TermInfo)
                            ' Flattens every result's term list into one numbered sequence, which
                            ' the pages index into.
                            For Each res In list_1番目
                                For Each trm As TermInfo In res.list_term
                                    list_cand_term.Add(trm)
                                Next
                            Next
                            '-- ナビ項目 --
                            Dim page_begin As Integer = target_page * NUM_CAND_IN_PAGE
                            Dim page_end As Integer = page_begin + NUM_CAND_IN_PAGE - 1
                            If page_end >= list_cand_term.Count Then page_end = list_cand_term.Count - 1

                            For i_cand = page_begin To page_end
                                Dim cand As TermInfo = list_cand_term(i_cand)

                                Dim itm = New ToolStripMenuItem
                                .Add(itm)
                                ' Each label holds the 1-based number, the target term, and the
                                ' source term in brackets.
                                itm.Text = (i_cand + 1).ToString + " : " & cand.target & " [" & cand.source & "]"
                                ' The output mode is copied at build time, so each item uses the
                                ' mode that was selected when this page was built.
                                Dim to_clipboard As Boolean = _dic_cand_output_to_clipboard
                                itm.ToolTipText = If(to_clipboard, My.Resources.mes_0116, My.Resources.mes_0117)
                                AddHandler itm.Click, Sub(sender, e)
                                                          If to_clipboard Then
                                                              Windows.Forms.Clipboard.SetText(cand.target)
                                                          Else
                                                              ' In document mode the target term is written at the
                                                              ' end of the selection captured at build time, and
                                                              ' the written range is then selected.
                                                              Dim range_prev = ModuleWordDoc.get_range(sel_range.End, -1, True)
                                                              range_prev.Text = cand.target
                                                              range_prev.Select()
                                                          End If

                                                      End Sub
                            Next

                            '前後のリンク
                            .Add(New ToolStripSeparator)
                            Dim itm_next As New ToolStripMenuItem
                            Dim itm_prev As New ToolStripMenuItem
                            .Add(itm_next)
                            .Add(itm_prev)
                            ' target_page_max is the last 0-based page; for example, 23 terms give
                            ' 22\10 = 2, which is three pages.
                            Dim target_page_max As Integer = (list_cand_term.Count - 1) \ NUM_CAND_IN_PAGE
                            itm_next.Enabled = target_page < target_page_max
                            itm_prev.Enabled = target_page > 0
                            ' The counters are 1-based. From page 0 of three pages, the next link
                            ' shows [2/3]; the previous link shows target_page itself, which is
                            ' the previous page's 1-based number, so page 1 shows [1/3]. Disabled
                            ' links show no counter.
                            itm_next.Text = get_message(118, NUM_CAND_IN_PAGE.ToString) & (If(itm_next.Enabled, " [" & (target_page + 2).ToString & "/" & (target_page_max + 1).ToString & "]", ""))
                            itm_prev.Text = get_message(119, NUM_CAND_IN_PAGE.ToString) & (If(itm_prev.Enabled, " [" & (target_page).ToString & "/" & (target_page_max + 1).ToString & "]", ""))
                            ' Both links share one handler, which rebuilds the menu for the
                            ' adjacent page at this menu's screen location and passes
                            ' list_candidate, so no second server lookup is made.
                            Dim next_clickevent As EventHandler = Sub(sender As Object, e As EventArgs)
                                                                      Dim i_target_page As Integer = target_page + (If(sender Is itm_next, 1, -1))
                                                                      show_辞書メニュー_辞書候補(i_target_page, list_candidate, menu.Location)
                                                                  End Sub
                            AddHandler itm_next.Click, next_clickevent
                            AddHandler itm_prev.Click, next_clickevent
                        End If
                    End If
                End If
            End If

            '(その他のオンライン辞書)
            add_web_menu(menu, itm_property_辞書引き)
            .Add(New ToolStripSeparator)
            ' Term registration and help are added to the settings submenu before that submenu is
            ' added as the last item.
            set_辞書メニュー_用語(itm_property_辞書引き, ModuleWordDoc.get_range_text(ModuleWordDoc.get_range_selected(True)))     '用語
            set_辞書メニュー_ヘルプ(itm_property_辞書引き)       'ヘルプ
            .Add(itm_property_辞書引き)
            menu.Show(show_location)
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        End With
    End Sub

    ''' <summary>
    ''' Page size for candidate lists, also reused as the number of settings backups that are kept.
    ''' </summary>
    Private Const NUM_CAND_IN_PAGE As Integer = 10   '1pageの表示数
    ''' <summary>
    ''' The last language direction picked in the lookup menu; it stays Nothing until the user picks
    ''' one, and after that it overrides the settings pair.
    ''' </summary>
    Private _langs_dic() As Language
    ''' <summary>
    ''' Adds two direction items, one in settings order and one reversed, each tagged with its
    ''' language pair. Returns the pair to use now: the remembered _langs_dic if one is set,
    ''' otherwise the settings pair. A click only stores the tagged pair, so the change takes effect
    ''' the next time the menu is built.
    ''' </summary>
    Private Function set_辞書メニュー_言語(ByVal itm_parent As ToolStripMenuItem) As Language()
        '設定  辞書　⇔　文書言語
        Dim langs_default() As Language = {CType(My.Settings.lang_org, Language), CType(My.Settings.lang_trans, Language)}
        Dim lang_org As Language = langs_default(0)
        Dim lang_trs As Language = langs_default(1)
        Dim str_langname_org = get_言語名(lang_org)
        Dim str_langname_trs = get_言語名(lang_trs)

        Dim itm_language = New ToolStripMenuItem(My.Resources.mes_0120)      '言語
        itm_parent.DropDownItems.Add(itm_language)
        Dim itm_1 = New ToolStripMenuItem(str_langname_org & " → " & str_langname_trs)
        itm_language.DropDownItems.Add(itm_1)
        Dim itm_2 = New ToolStripMenuItem(str_langname_trs & " → " & str_langname_org)
        itm_language.DropDownItems.Add(itm_2)
        itm_1.Tag = {lang_org, lang_trs}
        itm_2.Tag = {lang_trs, lang_org}
        Dim langs_changed As EventHandler = Sub(sd, ev) _langs_dic = sd.tag
        AddHandler itm_1.Click, langs_changed
        AddHandler itm_2.Click, langs_changed
        Dim langs_dic() As Language = If(Not IsNothing(_langs_dic), _langs_dic, {langs_default(0), langs_default(1)})
        If Not IsNothing(_langs_dic) Then
            langs_dic = _langs_dic
        End If
        Dim itm_dic_property = DirectCast(itm_2.Tag, Language())
        ' The reversed item is checked only when the active pair equals its tag. In every other
        ' case the forward item is checked, including when a remembered pair no longer matches the
        ' settings.
        itm_2.Checked = itm_dic_property(0) = langs_dic(0) AndAlso itm_dic_property(1) = langs_dic(1)
        itm_1.Checked = Not itm_2.Checked
        ' Returns a new two-element array holding the active pair.
        Return {langs_dic(0), langs_dic(1)}
    End Function

    '出力先：クリップボード or 本文
    Private _dic_cand_output_to_clipboard As Boolean = True
    ''' <summary>
    ''' Adds a 候補の出力先 submenu with clipboard and document items, checked from
    ''' _dic_cand_output_to_clipboard; clicking either one sets the field to whether the sender is
    ''' the clipboard item.
    ''' </summary>
    Private Sub set_辞書メニュー_出力先(ByVal itm_parent As ToolStripMenuItem)
        Dim itm_clip As New ToolStripMenuItem(My.Resources.mes_0121)    'クリップボード
        Dim itm_doc As New ToolStripMenuItem(My.Resources.mes_0122)     'Wordの文書
        Dim str_clipboard_set As String
        If _dic_cand_output_to_clipboard Then
            str_clipboard_set = itm_clip.Text
        Else
            str_clipboard_set = itm_doc.Text
        End If
        itm_clip.Checked = _dic_cand_output_to_clipboard
        itm_doc.Checked = Not itm_clip.Checked
        Dim itm_parent_トピック As New ToolStripMenuItem(My.Resources.mes_0123)  '候補の出力先
        itm_parent.DropDownItems.Add(itm_parent_トピック)
        itm_parent_トピック.DropDownItems.Add(itm_clip)
        itm_parent_トピック.DropDownItems.Add(itm_doc)
        Dim output_changed As EventHandler = Sub(sd, ev) Me._dic_cand_output_to_clipboard = (sd Is itm_clip)
        AddHandler itm_clip.Click, output_changed
        AddHandler itm_doc.Click, output_changed

    End Sub
    ''' <summary>
    ''' The help item opens the help for the 辞書引き topic.
    ''' </summary>
    Private Sub set_辞書メニュー_ヘルプ(ByVal itm_parent As ToolStripMenuItem)
        Dim itm As New ToolStripMenuItem(My.Resources.mes_0023)     'ヘルプ
        itm_parent.DropDownItems.Add(itm)
        AddHandler itm.Click, Sub(sender, e) open_ヘルプ("辞書引き")
    End Sub
    ''' <summary>
    ''' Term registration opens FormProperty on its glossary tab, unless open_form reports an
    ''' instance that is already open.
    ''' </summary>
    Private Sub set_辞書メニュー_用語(ByVal itm_parent As ToolStripMenuItem, ByVal word As String)  '用語登録
        Dim itm As New ToolStripMenuItem(My.Resources.mes_0124)     '用語登録
        itm_parent.DropDownItems.Add(itm)
        AddHandler itm.Click, Sub(sender, e)
                                  Try
                                      Dim frm = New FormProperty
                                      frm.init_tab_panel = frm.TabPage用語集
                                      Dim ofrm = open_form(GetType(FormProperty))
                                      If IsNothing(ofrm) Then '存在しない時
                                          frm.Show()
                                      End If
                                  Catch ex As Exception
                                      MsgBox(ex.Message + vbCrLf + ex.StackTrace)
                                  End Try
                              End Sub
    End Sub
    ''' <summary>
    ''' The language chosen for web search, kept across menu builds; none means no choice has been
    ''' made yet.
    ''' </summary>
    Private _web_lang As Language = Language.none   '最後に選択された言語
    ''' <summary>
    ''' Fills the settings submenu with a language list and a site-settings entry. It also adds to
    ''' the main menu one item for each enabled search site whose language equals the current
    ''' web-search language.
    ''' </summary>
    Private Sub add_web_menu(ByVal menu As ContextMenuStrip, ByVal item_property As ToolStripMenuItem)   'ネットで検索するプロパティメニューを作成
        Dim langs_default() As Language = {CType(My.Settings.lang_org, Language), CType(My.Settings.lang_trans, Language)}
        ' On first use the value falls back to the lang_org setting; afterwards the remembered
        ' choice wins even if the settings change.
        Me._web_lang = If(_web_lang <> Language.none, _web_lang, CType(My.Settings.lang_org, Language))
        Dim web_lang = Me._web_lang
        '------------------------------[インターネットから検索]-------------------------------------------
        '（オンライン辞書）
        With menu.Items
            Dim itm_parent_ネットで検索 = New ToolStripMenuItem(My.Resources.mes_0125)   'ネットで検索
            item_property.DropDownItems.Add(itm_parent_ネットで検索)
            Dim itm_langs = New ToolStripMenuItem(My.Resources.mes_0120) '言語
            Dim itm_sites = New ToolStripMenuItem(My.Resources.mes_0126) '検索する場所
            itm_parent_ネットで検索.DropDownItems.Add(itm_langs)
            itm_parent_ネットで検索.DropDownItems.Add(itm_sites)
            'インターネットから検索 
            '(辞書検索　言語)
            .Add(New ToolStripSeparator)

            '-- 言語  --
            For Each lang In langs_default
                If lang <> Language.none Then
                    Dim itm_lang1 = New ToolStripMenuItem(get_言語名(lang))
                    itm_langs.DropDownItems.Add(itm_lang1)

                    itm_lang1.Tag = lang
                    itm_lang1.Checked = lang = web_lang
                    AddHandler itm_lang1.Click, Sub(sd, ev) _web_lang = sd.tag
                End If
            Next

            '(場所設定)
            AddHandler itm_sites.Click, Sub(sd, ev)
                                            If IsNothing(open_form(GetType(FormWeb検索設定))) Then
                                                Dim frm As New FormWeb検索設定
                                                frm.Show()
                                            End If
                                        End Sub

            Dim show_menu As Boolean = False
            ' When the stored site list is empty, it is filled with the serialized
            ' LIST_DEFAULT_SEARCH_SITE before being deserialized below.
            If String.IsNullOrEmpty(My.Settings.WEB検索設定) Then My.Settings.WEB検索設定 = SearchSiteInfo.serialize(LIST_DEFAULT_SEARCH_SITE)
            Dim no_selection As Boolean = String.IsNullOrWhiteSpace(ModuleWordDoc.get_range_selected(True).Text)

            '-- 場所 --
            For Each srs In SearchSiteInfo.deserialize(My.Settings.WEB検索設定)
                If srs.use Then
                    If srs.language <> web_lang Then '使わない言語は利用しない
                        Continue For
                    End If

                    Dim itmt = New ToolStripMenuItem
                    .Add(itmt)
                    show_menu = True
                    itmt.Text = srs.name
                    itmt.Tag = srs
                    itmt.ToolTipText = srs.comment
                    ' Without selected text the site items stay visible but disabled, and a hint
                    ' is shown as their tooltip.
                    If no_selection Then
                        itmt.Enabled = False
                        itmt.ToolTipText = My.Resources.mes_0112
                    End If

                    ' The click reads the Word selection again at click time rather than using the
                    ' one from build time. It replaces every literal *** in the site URL with the
                    ' URL-escaped text and opens the result with Process.Start; a launch failure
                    ' shows a message.
                    AddHandler itmt.Click, Sub(sd, ev)
                                               Dim search_site As SearchSiteInfo = sd.tag
                                               Dim search_word As String = APP_WD.Selection.Text
                                               Dim fullURL As String = System.Text.RegularExpressions.Regex.Replace(search_site.url, "\*\*\*", Uri.EscapeDataString(search_word))
                                               Try
                                                   Process.Start(fullURL)
                                               Catch
                                                   MsgBox(My.Resources.mes_0127)
                                               End Try
                                           End Sub
                End If
            Next
            ' When no site matched, a disabled placeholder item explains that none is available.
            If Not show_menu Then
                Dim itmt = New ToolStripMenuItem(My.Resources.mes_0128)
                itmt.ToolTipText = My.Resources.mes_0129
                itmt.Enabled = False
                .Add(itmt)
            End If

        End With
    End Sub
    '***** 設定 *****
    Private Sub Button設定_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button設定.Click
        ' The settings menu offers the modal property dialog, account authentication, and help
        ' links to the manual and to the QA page under CommonInfo.Server_URL.
        Dim show_location = New System.Drawing.Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        Dim menu As New ContextMenuStrip
        With menu.Items
            '設定
            Dim itm_property = DirectCast(.Add(My.Resources.mes_0021), ToolStripMenuItem)
            'アカウント認証
            Dim itm_auth = DirectCast(.Add(My.Resources.mes_0020), ToolStripMenuItem)
            'ヘルプ
            Dim itm_help = DirectCast(.Add(My.Resources.mes_0022), ToolStripMenuItem)
            Dim itm_manual = DirectCast(itm_help.DropDownItems.Add(My.Resources.mes_0137), ToolStripMenuItem)
            Dim itm_qa = DirectCast(itm_help.DropDownItems.Add("QA"), ToolStripMenuItem)
            itm_manual.ToolTipText = My.Resources.mes_0025
            itm_qa.ToolTipText = My.Resources.mes_0027
            AddHandler itm_property.Click, Sub(sender1, e1) Call New FormProperty().ShowDialog()
            AddHandler itm_auth.Click, Sub(sender1, e1) open_API設定画面()
            AddHandler itm_manual.Click, Sub(sender1, e1) Process.Start(CommonInfo.Server_URL)
            AddHandler itm_qa.Click, Sub(sender1, e1) Process.Start(CommonInfo.Server_URL & "content/qa/")
        End With
        menu.Show(show_location)
    End Sub
    ''' <summary>
    ''' Loads the API settings from the application folder first, so that need_password reflects
    ''' them. When a password is required, the API form opens only if the password dialog reports
    ''' success.
    ''' </summary>
    Private Sub open_API設定画面()
        FormAPI設定.load_api_setting_from_app_folder()
        If FormAPI設定_パス設定.need_password Then
            Dim frm = New FormAPI設定_パス設定(True)
            frm.ShowDialog()
            If frm.succeeded = False Then Return '認証されない場合は終了
        End If
        Dim frm2 = New FormAPI設定()
        frm2.ShowDialog()
    End Sub

    Private Sub Button対訳登録_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button対訳登録.Click
        ' Single instance: a new registration form is shown only when open_form returns Nothing.
        If IsNothing(open_form(GetType(Form登録_対訳))) Then
            Dim frm As New Form登録_対訳()
            frm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Labels for the two export kinds: index 0 sends output into a Word document and index 1
    ''' writes a TSV file. They are filled at construction and filled again in localize after the UI
    ''' culture changes.
    ''' </summary>
    Private _output_trans_target_types() As String = {My.Resources.mes_0130, My.Resources.mes_0131}  '訳文, 原文
    ''' <summary>
    ''' Three sentence choices; output_trans maps index 0 to 原文, index 1 to 訳文, and anything else to
    ''' 両方.
    ''' </summary>
    Private _output_trans_target_sents() As String = {My.Resources.mes_0030, My.Resources.mes_0031, My.Resources.mes_0132}
    ''' <summary>
    ''' Builds a two-level menu of export kind by sentence choice; each leaf's Tag is "kind_choice",
    ''' which output_trans parses.
    ''' </summary>
    Private Sub Button出力_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button出力.Click
        Dim show_location = New System.Drawing.Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        Dim menu As New ContextMenuStrip
        With menu.Items
            For Each target_type In _output_trans_target_types
                Dim itm_layer1 = DirectCast(.Add(target_type), ToolStripMenuItem)
                For Each target_sent In _output_trans_target_sents
                    Dim itm_layer2 = DirectCast(itm_layer1.DropDownItems.Add(target_sent), ToolStripMenuItem)
                    itm_layer2.Tag = target_type & "_" & target_sent
                    AddHandler itm_layer2.Click, AddressOf output_trans  '(output_trans)
                Next
            Next
        End With
        menu.Show(show_location)
    End Sub
    ''' <summary>
    ''' Gets the source/translation pairs from the document and stops with a warning if there are
    ''' none. It then decodes the clicked item's Tag into an export kind and a sentence choice, and
    ''' sends the work to document output or TSV export.
    ''' </summary>
    Private Sub output_trans(ByVal sender As ToolStripMenuItem, ByVal e As EventArgs)   '翻訳した文の出力
        '翻訳文を取得する
        Dim list_text_info As List(Of ModuleBean.TextInfo) = ModuleWordDoc.get_list_text_info()
        If is_empty(list_text_info) Then
            MsgBox(My.Resources.mes_0133, MsgBoxStyle.Exclamation)
            Return
        End If

        Dim target_types As String() = _output_trans_target_types
        Dim target_sents As String() = _output_trans_target_sents
        Dim target_type = sender.Tag.ToString
        ' The kind is detected by whether the Tag contains the first kind label anywhere in it.
        Dim is_org_trans_doc As Boolean = target_type.Contains(target_types(0))  '先頭が訳文指定かどうか
        Dim target_type_str = If(is_org_trans_doc, target_types(0), target_types(1))
        ' The target defaults to both; only an exact match with the first or second sentence label
        ' narrows it.
        Dim target As ModuleConstants.出力対象 = ModuleConstants.出力対象.両方
        Dim target_sent_str = My.Resources.mes_0134
        ' Takes the part after the first underscore, so a label that itself contains an underscore
        ' would shift this split.
        Dim target_sent2 = Split(target_type, "_")(1)
        If target_sent2 = target_sents(0) Then
            target = ModuleConstants.出力対象.原文
            target_sent_str = target_sents(0)
        ElseIf target_sent2 = target_sents(1) Then
            target = ModuleConstants.出力対象.訳文
            target_sent_str = target_sents(1)
        End If

        If is_org_trans_doc Then
            ModuleWordDoc.output_対訳(list_text_info, target)  '翻訳文　対訳を出力
        Else
            output_対訳(list_text_info, target)  '翻訳文　原文をtsv出力
        End If

    End Sub
    ''' <summary>
    ''' Asks for a TSV path, defaulting to the active document's name with a .tsv extension. On OK
    ''' it builds one row per TextInfo and hands the rows to output_tsv: one column for source or
    ''' translation alone, or two columns with the source first. Cancel writes nothing.
    ''' </summary>
    Private Sub output_対訳(ByVal list_text_info As List(Of TextInfo), ByVal target As ModuleConstants.出力対象)
        Dim tf_target_file As String = Nothing
        Dim list_data As List(Of List(Of String))

        'tsvファイル出力先選択dialog
        Dim diagtsv As New SaveFileDialog()
        diagtsv.Title = My.Resources.mes_0135 'tsvファイル
        diagtsv.Filter = My.Resources.mes_0136  'tsvファイル"
        diagtsv.FileName = Path.GetFileNameWithoutExtension(APP_WD.ActiveDocument.Name) + ".tsv"
        If DialogResult.OK = diagtsv.ShowDialog() Then
            tf_target_file = diagtsv.FileName  '選択されたファイル
            '
            list_data = New List(Of List(Of String))
            For Each text_info In list_text_info
                Select Case target
                    Case ModuleConstants.出力対象.原文
                        list_data.Add({text_info.text_org}.ToList)   '原文
                    Case ModuleConstants.出力対象.訳文
                        list_data.Add({text_info.text_trans}.ToList)   '訳文
                    Case ModuleConstants.出力対象.両方
                        list_data.Add({text_info.text_org, text_info.text_trans}.ToList) '訳-原文' 
                End Select
            Next
            '-- 出力  --
            output_tsv(tf_target_file, list_data)
        End If
    End Sub


    '***** ヘルプ *****
    Private Sub Buttonヘルプ_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Buttonヘルプ.Click
        open_ヘルプ()
    End Sub
    ''' <summary>
    ''' One handler serves both language drop-downs. If both now show the same language, the other
    ''' drop-down is reset from the saved settings, and the pair is then saved. For example, with
    ''' ja→en saved and en picked in the first box, both are en, so the second box returns to the
    ''' saved lang_org ja, giving en→ja.
    ''' </summary>
    Private Sub DropDownLang1_SelectionChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles DropDownLang1.SelectionChanged, DropDownLang2.SelectionChanged
        Dim lang1 = CType(DropDownLang1.SelectedItem.Tag, Language)
        Dim lang2 = CType(DropDownLang2.SelectedItem.Tag, Language)
        If lang1 = lang2 Then
            '(lang area1)
            If sender Is DropDownLang1 Then
                With DropDownLang2
                    For Each item In .Items
                        If item.Tag = My.Settings.lang_org Then
                            .SelectedItem = item
                            Exit For
                        End If
                    Next
                    lang2 = CType(.SelectedItem.Tag, Language)
                End With
            Else '(lang area2)
                With DropDownLang1
                    For Each item In .Items
                        If item.Tag = My.Settings.lang_trans Then
                            .SelectedItem = item
                            Exit For
                        End If
                    Next
                    lang1 = CType(.SelectedItem.Tag, Language)
                End With
            End If
        End If

        ' Save writes the pair to the user settings store, so it survives a restart.
        With My.Settings
            .lang_org = lang1
            .lang_trans = lang2
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' Swaps the two selected indexes, then calls the selection handler directly so the swapped
    ''' pair is checked and saved.
    ''' </summary>
    Private Sub ButtonReplaceLang_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonReplaceLang.Click
        '言語変換
        Dim index1 As Integer = DropDownLang1.SelectedItemIndex
        Dim index2 As Integer = DropDownLang2.SelectedItemIndex
        DropDownLang1.SelectedItemIndex = index2
        DropDownLang2.SelectedItemIndex = index1
        DropDownLang1_SelectionChanged(sender, e)
    End Sub

    ''' <summary>
    ''' The other menu offers the modal PDF import form and the update history text file under
    ''' PATH_EXE, opened with its associated program.
    ''' </summary>
    Private Sub Buttonその他_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Buttonその他.Click
        Dim show_location = New System.Drawing.Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        Dim menu As New ContextMenuStrip
        With menu.Items
            'PDF読込み
            Dim itm_pdf = DirectCast(.Add(My.Resources.mes_1901), ToolStripMenuItem)
            '更新履歴
            Dim itm_log = DirectCast(.Add(My.Resources.mes_0145), ToolStripMenuItem)
            AddHandler itm_pdf.Click, Sub(sender1, e1) Call New FormPDF読込み().ShowDialog()
            AddHandler itm_log.Click, Sub(sender1, e1) Process.Start(PATH_EXE & "Update history.txt")
        End With
        menu.Show(show_location)
    End Sub
    ''' <summary>
    ''' Sets the thread's UI culture from Word's UI language ID, so that later My.Resources lookups
    ''' and ApplyResources return strings in that language. It then reapplies the control texts,
    ''' refills the drop-downs and rebuilds the export labels.
    ''' </summary>
    Private Sub localize() '言語の変更
        '========== localize ==============
        '-- 現在のlocaleに合わせる --
        Dim lcid As Integer = APP_WD.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI)
        ' Must run before ApplyResources and the array rebuild below, because both read resources
        ' for the current UI culture.
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(lcid)
        '-- localize --
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(RibbonTexTra))
        resources.ApplyResources(Me.ButtonInputVoice, "ButtonInputVoice")
        resources.ApplyResources(Me.ButtonReplaceLang, "ButtonReplaceLang")
        resources.ApplyResources(Me.ButtonTranslate, "ButtonTranslate")
        resources.ApplyResources(Me.Buttonヘルプ, "Buttonヘルプ")
        resources.ApplyResources(Me.Button辞書引き, "Button辞書引き")
        resources.ApplyResources(Me.Button出力, "Button出力")
        resources.ApplyResources(Me.Buttonその他, "Buttonその他")
        resources.ApplyResources(Me.Button設定, "Button設定")
        resources.ApplyResources(Me.Button対訳登録, "Button対訳登録")
        resources.ApplyResources(Me.DropDownLang1, "DropDownLang1")
        resources.ApplyResources(Me.DropDownLang2, "DropDownLang2")
        '-- 言語--
        For Each drp_lang In {DropDownLang1, DropDownLang2}
            drp_lang.Items.Clear()
            For Each lang In [Enum].GetValues(GetType(Language))
                If lang = Language.none Then
                    Continue For
                End If
                Dim item = Me.Factory.CreateRibbonDropDownItem
                item.Tag = lang
                item.Label = get_言語名(lang)
                drp_lang.Items.Add(item)
            Next
        Next
        '-- default --
        If My.Settings.lang_org = My.Settings.lang_trans Then
            My.Settings.lang_org = Language.ja
            My.Settings.lang_trans = Language.en
        End If
        ' Selects the item whose Tag equals the saved language; when nothing matches, this loop
        ' selects no item.
        For Each item In DropDownLang1.Items
            If item.Tag = My.Settings.lang_org Then
                DropDownLang1.SelectedItem = item
            End If
        Next
        For Each item In DropDownLang2.Items
            If item.Tag = My.Settings.lang_trans Then
                DropDownLang2.SelectedItem = item
            End If
        Next


        '-- 配列データ　--
        _output_trans_target_types = {My.Resources.mes_0130, My.Resources.mes_0131}  '訳文, 原文
        _output_trans_target_sents = {My.Resources.mes_0030, My.Resources.mes_0031, My.Resources.mes_0132}

    End Sub
End Class
