' This module runs a PowerPoint translation add-in. It sends the text of shapes to a translation
' server, writes the result back, and stores the pre-translation text in a shape tag named
' TEXTRA_TEXT_ORG. That tag is later used to list original/translation pairs, to export slides and
' to delete translated slides. Translation goes translate_slide → translate_shape →
' translate_frame or translate_table, and the first server failure returns False up the chain so
' the callers stop. copy_slide_with_formating copies slides into a new presentation through the
' clipboard and reapplies the slide's design and background.
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports TexTra_PP.ModuleBean
Imports TexTra_PP.ModuleConstants
Imports TexTra_PP.ModuleText
Imports TexTra_PP.My.Resources
Imports TexTra_PP.ModuleUtils
Imports TexTra_PP.ServerAccessor

Module ModulePP
    ''' <summary>
    ''' Read once when the module is first used; every member reaches the active presentation and
    ''' window through this application object.
    ''' </summary>
    Public APP_PP As PowerPoint.Application = Globals.ThisAddIn.Application
    Public Const CHAR_RETURN As String = vbCr
    ''' <summary>
    ''' A shape carrying this tag counts as translated in get_list_text_info, output_対訳_to_PP and
    ''' is_translated_slide; its value is the trimmed text from before translation.
    ''' </summary>
    Private Const TAG_TEXT_ORG As String = "TEXTRA_TEXT_ORG"

    ''' <summary>
    ''' PowerPoint上で選択されている部分を取得する
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property selection As PowerPoint.Selection
        Get
            ' Read anew on each access, so it reflects whatever is selected when the property is
            ' used.
            Return APP_PP.ActiveWindow.Selection
        End Get
    End Property

    ''' <summary>
    ''' PowerPointのTagに記載されたTEXTRA_TEXT_ORGを全て取得し、スライドの情報と併せて返す
    ''' </summary>
    ''' <returns></returns>
    Public Function get_list_text_info() As List(Of TextInfo)
            ' Each entry pairs a slide index with the tag's original text and the shape's current
            ' text, which is the translation.
            Dim target_list = New List(Of TextInfo)

            For Each sld As PowerPoint.Slide In APP_PP.ActivePresentation.Slides
                For Each shp As PowerPoint.Shape In sld.Shapes
                Dim t As PowerPoint.Tags = shp.Tags
                ' Tags are indexed from 1. A table holds its texts in its cells, not in a text frame
                ' of its own, so its tag gives no pair.
                For ind As Integer = 1 To t.Count
                    If t.Name(ind) = TAG_TEXT_ORG AndAlso shp.HasTextFrame Then

                        ' A shape holding several tags with this name would add one entry per tag.
                        Dim ti As New TextInfo(sld.SlideIndex, trim(t.Value(ind)), trim(shp.TextFrame.TextRange.Text))
                        ' Stored originals keep PowerPoint's vertical tab line breaks; they become
                        ' CRLF for the pair listing.
                        ti.text_org = Replace(ti.text_org, vbVerticalTab, vbCrLf)
                        target_list.Add(ti)

                    End If
                Next
            Next
            Next

            Return target_list
    End Function

    ''' <summary>
    ''' 対訳データの出力(実行ファイルと同じフォルダ下に作成される)
    ''' </summary>
    Public Sub output_対訳_to_PP(target As 出力対象)
        Dim prt = APP_PP.ActivePresentation
        Dim slides = New List(Of PowerPoint.Slide)
        ' A slide counts as translated as soon as any top-level shape carries the tag.
        For Each sld As PowerPoint.Slide In prt.Slides
            Dim is_trans As Boolean = False
            For Each shp As PowerPoint.Shape In sld.Shapes
                For ind As Integer = 1 To shp.Tags.Count
                    If shp.Tags.Name(ind) = TAG_TEXT_ORG Then
                        is_trans = True
                        ' This only leaves the tag loop; the check below then leaves the shape
                        ' loop.
                        Exit For
                    End If
                Next

                If is_trans Then
                    Exit For
                End If
            Next

            ' With 原文 only slides without the tag are kept. With 訳文 only slides carrying it are
            ' kept.
            If target = 出力対象.原文 AndAlso is_trans Then
                Continue For
            ElseIf target = 出力対象.訳文 AndAlso Not is_trans Then
                Continue For
            End If

            slides.Add(sld)
        Next

        ' If 訳文 was requested but no slide is translated yet, a translated copy of the whole
        ' presentation is built instead; otherwise message mes_1901 is shown.
        If is_empty(slides) Then
            If target = 出力対象.訳文 Then
                copy_and_trans_file(prt)
            Else
                MsgBox(mes_1901, MsgBoxStyle.Exclamation)
            End If
            Return
        End If

        ' Insert positions are 0-based here and made 1-based in copy_slide_with_formating, so
        ' slides keep their original order in the new presentation.
        Dim prt2 As PowerPoint.Presentation = APP_PP.Presentations.Add()
        Dim cnt As Integer = 0
        For Each sld As PowerPoint.Slide In slides
            copy_slide_with_formating(prt, prt2, sld, cnt)
            cnt += 1
        Next
    End Sub

    ''' <summary>
    ''' 並列に翻訳を行ったファイルを生成する。
    ''' </summary>
    ''' <param name="prt1">ActivePresentation</param>
    Private Sub copy_and_trans_file(prt1 As PowerPoint.Presentation)
        ' When the API settings check fails, no new presentation is created.
        If Not check_setting_api_info() Then
            Return
        End If

        Dim prt2 As PowerPoint.Presentation = APP_PP.Presentations.Add()

        Dim cnt As Integer = 0
        For Each sld As PowerPoint.Slide In prt1.Slides
            ' Each slide is copied first and the copy is translated, so the source stays
            ' untouched. On the first failure the new presentation keeps the slides copied so far,
            ' and the failing one is partly translated.
            If Not translate_slide(copy_slide_with_formating(prt1, prt2, sld, cnt)) Then
                Return
            End If
            cnt += 1
        Next
    End Sub

    ''' <summary>
    ''' スライドの持つ全てのシェイプの文字列を置き換える。設定されている言語での翻訳を実施する。
    ''' </summary>
    ''' <returns>すべてのシェイプの置き換えが成功した場合True,そうでない場合False</returns>
    Public Function translate_slide(sld As PowerPoint.Slide) As Boolean
        ' Both stored settings are cast to Language, and translate_shape receives them for every
        ' shape.
        Dim lang1 As Language = CType(My.MySettings.Default.lang_org, Language)
        Dim lang2 As Language = CType(My.MySettings.Default.lang_trans, Language)

        ' Shapes translated before a failure keep their new text and tag.
        For Each shp As PowerPoint.Shape In sld.Shapes
            If Not translate_shape(shp, lang1, lang2) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' シェイプの持つ文字列を全て置き換える。設定されている言語での翻訳を実施する。
    ''' </summary>
    ''' <returns>シェイプの置き換えが成功した場合True,そうでない場合False</returns>
    Public Function translate_shape(shp As PowerPoint.Shape, lang1 As Language, lang2 As Language) As Boolean
        ' Tables come first, then groups, whose members are handled recursively, then plain text
        ' frames. Any other shape, such as a picture, counts as success.
        If shp.HasTable Then
            Return translate_table(shp, lang1, lang2)
        ElseIf shp.Type = MsoShapeType.msoGroup Then
            For Each s As PowerPoint.Shape In shp.GroupItems
                If Not translate_shape(s, lang1, lang2) Then
                    Return False
                End If
            Next
        ElseIf shp.HasTextFrame Then
            Return translate_frame(shp, lang1, lang2)
        End If

        Return True
    End Function

    ''' <summary>
    ''' フレームの持つ文字列を置き換える。設定されている言語での翻訳を実施する。
    ''' </summary>
    ''' <returns>シェイプの置き換えが成功した場合True,そうでない場合False</returns>
    Public Function translate_frame(shp As PowerPoint.Shape, lang1 As Language, lang2 As Language) As Boolean
        Dim text_org As String = trim(shp.TextFrame.TextRange.Text)
        ' Blank text is skipped and counts as success, so such a shape gets no tag.
        If String.IsNullOrWhiteSpace(text_org) Then
            Return True
        End If

        Dim res As APIResponseBean = Nothing
        Dim result = get_auto_trans_single(text_org, lang1, lang2, res)

        ' When show_error_message_from_server reports a failure, False goes up and the slide loop
        ' stops.
        If Not show_error_message_from_server(Nothing, mes_1902, result) Then
            Return False
        End If

        Dim text_trans As String = CType(result.value, AutoTransInfo).text_translated
        ' Each LF from the service becomes a vertical tab, which PowerPoint treats as a line break
        ' inside a paragraph rather than a new paragraph (vbCr).
        text_trans = Replace(text_trans, vbLf, vbVerticalTab)
        shp.TextFrame.TextRange.Text = text_trans
        ' The tag is written only after the text has been replaced, so only shapes whose
        ' translation succeeded are marked.
        shp.Tags.Add(TAG_TEXT_ORG, text_org)

        Return True
    End Function

    ''' <summary>
    ''' テーブルの持つ文字列を置き換える。設定されている言語での翻訳を実施する。
    ''' </summary>
    ''' <returns>シェイプの置き換えが成功した場合True,そうでない場合False</returns>
    Public Function translate_table(shp As PowerPoint.Shape, lang1 As Language, lang2 As Language) As Boolean
        ' Each non-blank cell is sent to the server on its own, and the tag goes on the table
        ' shape, not on the cell.
        For Each row As PowerPoint.Row In shp.Table.Rows
            For Each c As PowerPoint.Cell In row.Cells
                Dim text_org As String = trim(c.Shape.TextFrame.TextRange.Text)
                If String.IsNullOrWhiteSpace(text_org) Then
                    Continue For
                End If

                Dim res As APIResponseBean = Nothing
                Dim result = get_auto_trans_single(text_org, lang1, lang2, res)

                If Not show_error_message_from_server(Nothing, mes_1902, result) Then
                    Return False
                End If

                Dim text_trans As String = CType(result.value, AutoTransInfo).text_translated
                ' The same LF to vertical tab conversion as translate_frame.
                text_trans = Replace(text_trans, vbLf, vbVerticalTab)
                c.Shape.TextFrame.TextRange.Text = text_trans
                shp.Tags.Add(TAG_TEXT_ORG, text_org)
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' PowerPointの図・グループを含むシェイプ/レンジの親にあたるスライドを取得する
    ''' </summary>
    ''' <returns>該当するスライドが存在する場合 そのスライドを返す。それ以外の場合Nothing</returns>
    Public Function get_parent_slide(shp) As PowerPoint.Slide
        ' shp is untyped, so Parent is resolved at run time. The walk climbs until it reaches a
        ' Slide, or returns Nothing when the chain ends.
        Dim par = shp.Parent
        While Not TypeOf (par) Is PowerPoint.Slide AndAlso Not par Is Nothing
            par = par.Parent
        End While
        Return par
    End Function

    ''' <summary>
    ''' PowerPointに存在するスライドのうち、翻訳結果が含まれているスライドを全て削除する
    ''' </summary>
    Public Sub 削除_翻訳_全スライド()
        ' Any answer other than OK cancels the deletion.
        If MsgBoxResult.Ok <> MsgBox(mes_1903, MsgBoxStyle.OkCancel Or MsgBoxStyle.Information) Then
            Return
        End If

        ' Slides are first copied into a list, so deleting them does not disturb iteration over
        ' the live Slides collection.
        Dim lst = New List(Of PowerPoint.Slide)
        For Each sld In APP_PP.ActivePresentation.Slides
            lst.Add(sld)
        Next

        ' The wait cursor is set here and not reset by this method.
        Cursor.Current = Cursors.WaitCursor
        For Each sld As PowerPoint.Slide In lst
            If is_translated_slide(sld) Then
                sld.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' スライドに翻訳結果が含まれている場合、Trueを返す。そうでない場合、Falseを返す。
    ''' </summary>
    Public Function is_translated_slide(sld As PowerPoint.Slide) As Boolean
        ' Only the tags of top-level shapes are read; members of groups are not looked into.
        For Each shp As PowerPoint.Shape In sld.Shapes
            For ind As Integer = 1 To shp.Tags.Count
                If shp.Tags.Name(ind) = TAG_TEXT_ORG Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' PowerPoint上で選択状態になっているスライドを取得する
    ''' (スライド番号の昇順に並べる)
    ''' </summary>
    ''' <returns>
    ''' PowerPoint上で選択状態になっているスライドのリスト
    ''' </returns>
    Public Function get_selected_slides() As List(Of PowerPoint.Slide)
        Dim list_slide = New List(Of PowerPoint.Slide)()
        ' When the selection has no slide range, the exception is swallowed and the list stays
        ' empty.
        Try
            For Each sld In APP_PP.ActiveWindow.Selection.SlideRange
                list_slide.Add(sld)
            Next
        Catch
        End Try

        ' Sorting by SlideIndex gives slide order, whatever order the selection was enumerated in.
        list_slide.Sort(New SlideComparer())

        Return list_slide
    End Function

    ''' <summary>
    ''' PowerPoint上で存在する全てのスライドのうち、翻訳結果を含まないスライドを取得する
    ''' </summary>
    ''' <returns>
    ''' 翻訳結果を含まないスライドのリスト
    ''' </returns>
    Public Function get_all_slides() As List(Of PowerPoint.Slide)
        Dim list_slide = New List(Of PowerPoint.Slide)()

        For Each sld In APP_PP.ActivePresentation.Slides
            ' Slides that already hold translations are left out, so only untranslated slides are
            ' returned.
            If Not is_translated_slide(sld) Then
                list_slide.Add(sld)
            End If
        Next

        list_slide.Sort(New SlideComparer())

        Return list_slide
    End Function

    ''' <summary>
    ''' スライドのコピー(置き換え)
    ''' </summary>
    ''' <param name="prt1"></param>
    ''' <param name="prt2"></param>
    ''' <param name="sld"></param>
    ''' <param name="ind_insert"></param>
    ''' <returns></returns>
    Public Function copy_slide_with_formating(prt1 As PowerPoint.Presentation, prt2 As PowerPoint.Presentation,
                                       sld As PowerPoint.Slide, ind_insert As Integer) As Object
        ' Copy and Paste go through the clipboard. Paste takes a 1-based position, so ind_insert 0
        ' pastes at position 1, and (1) takes the first slide of the returned range.
        sld.Copy()
        Dim sld_inserted As PowerPoint.Slide = prt2.Slides.Paste(ind_insert + 1)(1)
        With sld_inserted
            .Design = sld.Design
            .ColorScheme = sld.ColorScheme

            ' Only a slide that overrides its master background has that background rebuilt on the
            ' copy.
            If sld.FollowMasterBackground = MsoTriState.msoFalse Then

                .FollowMasterBackground = MsoTriState.msoFalse

                Dim frmt = .Background.Fill
                ' Visibility and both colors are set first, so the fill-type cases below start
                ' from the source's colors.
                frmt.Visible = sld.Background.Fill.Visible
                frmt.ForeColor = sld.Background.Fill.ForeColor
                frmt.BackColor = sld.Background.Fill.BackColor

                Select Case sld.Background.Fill.Type
                    Case MsoFillType.msoFillTextured
                        ' Only preset textures are reproduced; other textures keep just the colors
                        ' set above.
                        If sld.Background.Fill.TextureType = MsoTextureType.msoTexturePreset Then
                            .Background.Fill.PresetTextured(sld.Background.Fill.PresetTexture)
                        End If
                    Case MsoFillType.msoFillSolid
                        ' Solid applies the fore color copied above, with full opacity.
                        .Background.Fill.Transparency = 0
                        .Background.Fill.Solid()
                    Case MsoFillType.msoFillPicture
                        ' The source slide's shapes and master shapes are hidden, and the slide is
                        ' exported as a PNG named from the presentation path and SlideID. That
                        ' image becomes the copy's background picture, and the file is then
                        ' deleted.
                        Dim showing As Boolean
                        With sld
                            If .Shapes.Count > 0 Then
                                .Shapes.Range.Visible = MsoTriState.msoFalse
                            End If
                            ' Records whether master shapes were shown, so they can be restored
                            ' after the export.
                            showing = .DisplayMasterShapes <> MsoTriState.msoFalse
                            .DisplayMasterShapes = MsoTriState.msoFalse
                            .Export(prt1.Path & .SlideID & ".png", "PNG", 0, 0)
                        End With

                        .Background.Fill.UserPicture(prt1.Path & sld.SlideID & ".png")
                        Kill(prt1.Path & sld.SlideID & ".png")

                        With sld
                            ' CType turns True into -1 (msoTrue) and False into 0 (msoFalse),
                            ' which restores the earlier display state.
                            .DisplayMasterShapes = CType(showing, MsoTriState)
                            If .Shapes.Count > 0 Then
                                ' Every shape is made visible again, whatever its visibility was
                                ' before.
                                .Shapes.Range.Visible = MsoTriState.msoTrue
                            End If
                        End With
                    Case MsoFillType.msoFillPatterned
                        ' The pattern type is reused, and the fore and back colors set above give
                        ' its two colors.
                        .Background.Fill.Patterned(sld.Background.Fill.Pattern)
                    Case MsoFillType.msoFillGradient
                        ' Each gradient kind is rebuilt from the source's style and variant. Only
                        ' the one-color case also takes the degree, and only the preset case also
                        ' takes the preset type.
                        Select Case sld.Background.Fill.GradientColorType
                            Case MsoGradientColorType.msoGradientOneColor
                                .Background.Fill.OneColorGradient(sld.Background.Fill.GradientStyle,
                                                           sld.Background.Fill.GradientVariant,
                                                           sld.Background.Fill.GradientDegree)
                            Case MsoGradientColorType.msoGradientTwoColors
                                .Background.Fill.TwoColorGradient(sld.Background.Fill.GradientStyle,
                                                           sld.Background.Fill.GradientVariant)
                            Case MsoGradientColorType.msoGradientPresetColors
                                .Background.Fill.PresetGradient(sld.Background.Fill.GradientStyle,
                                                           sld.Background.Fill.GradientVariant,
                                                           sld.Background.Fill.PresetGradientType)
                        End Select

                End Select
            End If
        End With

        ' Returned as Object; copy_and_trans_file passes it straight to translate_slide.
        Return sld_inserted
    End Function

    Private Class SlideComparer
        Inherits Comparer(Of PowerPoint.Slide)

        Public Overrides Function Compare(x As PowerPoint.Slide, y As PowerPoint.Slide) As Integer
            ' The difference of the indexes gives the order. For example, slides 3 and 5 give -2,
            ' so slide 3 sorts first.
            Return x.SlideIndex - y.SlideIndex
        End Function
    End Class
End Module
