Imports Xunit
Imports Microsoft.Office.Interop

Public Class ModulePPTests

    ''' <summary>
    ''' The application of the add-in started once for the run; RibbonJobsTests reaches it and open
    ''' through this class.
    ''' </summary>
    Friend Shared ReadOnly App As PowerPoint.Application = Started.Loaded.Application

    ''' <summary>Opens a presentation written in the host's plain text form.</summary>
    Friend Shared Function open(ParamArray lines As String()) As PowerPoint.Presentation
        ' GetTempFileName creates an empty file, and the host reads the overwritten lines as its
        ' plain text form.
        Dim path = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(path, lines)
        Return App.Presentations.Open(path)
    End Function

    <Fact>
    Public Sub 訳文の一覧はタグのあるシェイプだけから作る()
        ' Slide 1 has one untagged text shape. Slide 2 has a shape "訳文" tagged TEXTRA_TEXT_ORG
        ' with a two-line original, and an untagged shape "別".
        open("slide", "text" & vbTab & "そのまま", "slide", "text" & vbTab & "訳文", "tag" & vbTab & "TEXTRA_TEXT_ORG" & vbTab & "原文\v二行目", "text" & vbTab & "別")
        Dim list = TexTra_PP.ModulePP.get_list_text_info()
        ' Only the tagged shape yields a pair, so both untagged shapes are skipped.
        Assert.Single(list)
        Assert.Equal(2, list(0).page)
        ' The \v in the tag's value comes back as CRLF in text_org.
        Assert.Equal("原文" & vbCrLf & "二行目", list(0).text_org)
        Assert.Equal("訳文", list(0).text_trans)
        ' A slide counts as translated only if one of its shapes carries the tag.
        Assert.False(TexTra_PP.ModulePP.is_translated_slide(App.ActivePresentation.Slides(1)))
        Assert.True(TexTra_PP.ModulePP.is_translated_slide(App.ActivePresentation.Slides(2)))
    End Sub

End Class
