Imports Xunit
Imports TexTraExcel.ModuleConstants

Public Class ModuleConstantsTests

    <Fact>
    Public Sub 言語コードは往復で同じ言語に戻る()
        ' Every Language member must come back from its own code, so two members sharing a code
        ' would fail this loop.
        For Each lang As Language In [Enum].GetValues(GetType(Language))
            Assert.Equal(lang, get_language_from_cd(get_lang_cd(lang)))
        Next
        Assert.Equal("zh-CN", get_lang_cd(Language.cn))
        Assert.Equal("pt-BR", get_lang_cd(Language.pt_BR))
    End Sub

End Class
