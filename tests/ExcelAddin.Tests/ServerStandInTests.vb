Imports Xunit
Imports TexTraExcel
Imports TexTraExcel.ModuleConstants

''' <summary>The stand-in's work, through the add-in's own client calls.</summary>
Public Class ServerStandInTests

    ''' <summary>
    ''' get_auto_trans returns a list, and only its first entry is checked and read.
    ''' </summary>
    Private Shared Function translated(ByVal text As String, ByVal src As Language, ByVal tgt As Language) As String
        Dim res = ServerAccessor.get_auto_trans(text, src, tgt)
        Assert.False(res(0).is_error, res(0).error_message)
        Return CType(res(0).value, ModuleBean.AutoTransInfo).text_translated
    End Function

    <Fact>
    Public Sub 翻訳は翻訳メモリの文を優先し残りを用語で置き換える()
        ServerStandIn.use()
        ' Both sentences come back translated, joined by one space. The unknown token BBBBBAAAA
        ' passes unchanged into the Japanese output.
        Assert.Equal("Machine translation is convenient. this is dictionary.", translated("機械翻訳は便利です。これは辞書です。", Language.ja, Language.en))
        Assert.Equal("これは BBBBBAAAA。", translated("This is BBBBBAAAA.", Language.en, Language.ja))
    End Sub

    <Fact>
    Public Sub 翻訳制限長を超える文は分割して翻訳され全体が戻る()
        ServerStandIn.use()
        Dim sentence = "これはテストです。"
        ' Sixty copies of one sentence are cut by split_sentence into 60 parts. The translation
        ' still comes back whole: 60 English sentences separated by single spaces, with none
        ' before the first.
        Dim text = String.Concat(Enumerable.Repeat(sentence, 60))
        Dim res = ServerAccessor.split_sentence(text, Language.ja)
        Assert.Equal(60, CType(res.value, ModuleBean.SplitSentenceResultInfo).list_text.Count)
        Assert.Equal(String.Concat(Enumerable.Repeat("This is a test.", 60).Select(Function(s, i) If(i = 0, s, " " & s))), translated(text, Language.ja, Language.en))
    End Sub

    <Fact>
    Public Sub 辞書引きは位置と長さと訳語を返す()
        ServerStandIn.use()
        Dim bean As New ModuleBean.LookUpDicInfo With {.language = Language.ja, .text = "機械翻訳は便利"}
        Dim res = ServerAccessor.lookup_dic(bean, Language.en)
        Assert.False(res.is_error, res.error_message)
        Dim items = CType(res.value, List(Of ModuleBean.LookUpDicResultInfo))
        ' Positions and lengths count characters in 機械翻訳は便利: 0:4 is 機械翻訳, 2:2 is 翻訳, 4:1 is は and
        ' 5:2 is 便利. Entries may overlap.
        Assert.Equal({"0:4", "2:2", "4:1", "5:2"}, items.Select(Function(i) i.position & ":" & i.length).ToArray)
        Assert.Equal("machine translation", items(0).list_term(0).target)
    End Sub

    <Fact>
    Public Sub 登録した対訳はすぐに検索と翻訳に使われる()
        ServerStandIn.use()
        ' A pair registered under pid 2001 is found by search and used for translation at once.
        ' Registering under pid 2009 is refused with code 510.
        Dim reg = ServerAccessor.regist_taiyaku(New ModuleBean.RegistTaiyaku With {.pid = "2001", .text_s = "辞書を引く。", .text_t = "Look it up."})
        Assert.False(reg.is_error, reg.error_message)
        Dim found = ServerAccessor.search_taiyaku(New ModuleBean.SearchTaiyakuInfo With {.text = "辞書"}, Language.ja, Language.en)
        Assert.Contains(CType(found.value, List(Of ModuleBean.TaiyakuInfo)), Function(t) t.target = "Look it up.")
        Assert.Equal("Look it up.", translated("辞書を引く。", Language.ja, Language.en))
        Dim refused = ServerAccessor.regist_taiyaku(New ModuleBean.RegistTaiyaku With {.pid = "2009", .text_s = "a", .text_t = "b"})
        Assert.Equal("510", refused.code)
    End Sub

    <Fact>
    Public Sub 秘密鍵が違うと署名で拒まれる()
        ' With a different secret the signature check fails, so is_online returns False and fills
        ' res with code 500. Calling use() again makes the check pass.
        ServerStandIn.use("wrong-secret")
        Dim res As ServerAccessor.APIResponseBean = Nothing
        Assert.False(CommonInfo.is_online(res))
        Assert.Equal("500", res.code)
        ServerStandIn.use()
        Assert.True(CommonInfo.is_online(res))
    End Sub

End Class
