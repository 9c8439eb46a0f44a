Imports Xunit
Imports TexTraWord.ModuleConstants
Imports TexTraWord.ModuleTranslationReplace

Public Class TranslationReplaceTests

    <Fact>
    Public Sub 非翻訳領域は置き換えて送り訳文でタグを外して戻す()
        ' Each protected {[...]} region becomes a placeholder, numbered in order of appearance:
        ' here BBBBBAAAA, then BBBBBAAAB.
        Dim info = do_翻訳補正_翻訳前("これは{[ABC]}と{[x y]}です", Language.ja, Language.en)
        Assert.Equal("これはBBBBBAAAAとBBBBBAAABです", info.text_org_rep)
        ' The translation is set directly and keeps both placeholders, so they can be restored.
        info.text_trs = "This is BBBBBAAAA, and BBBBBAAAB."
        Assert.Equal("This is ABC, and x y.", do_翻訳補正_翻訳後(info))
        ' Japanese output gets Japanese punctuation; the language pair stays as it was.
        Dim back = do_翻訳補正_翻訳前("This, {[ABC]}.", Language.en, Language.ja)
        ' The ASCII comma after これ must become 、 and the space after 。 must disappear.
        back.text_trs = "これ,BBBBBAAAA。 です"
        Assert.Equal("これ、ABC。です", do_翻訳補正_翻訳後(back))
        Assert.Equal(Language.ja, back.lang_trs)
    End Sub

End Class
