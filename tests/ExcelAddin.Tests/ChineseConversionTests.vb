Imports Xunit
Imports TexTraExcel
Imports TexTraExcel.ModuleConstants

Public Class ChineseConversionTests

    Private Shared Function translated(ByVal text As String, ByVal tgt As Language) As String
        Dim res = ServerAccessor.get_auto_trans_single(text, Language.ja, tgt)
        Assert.False(res.is_error, res.error_message & res.message_processing)
        Return CType(res.value, ModuleBean.AutoTransInfo).text_translated
    End Function

    <Fact>
    Public Sub 中国語への訳文は設定により訳言語の字体に変わる()
        ServerStandIn.use()
        ' With the setting on, characters left in the other script are converted to the target's:
        ' 機械 becomes 机械 for cn and 国 becomes 國 for tw. With it off, those characters come back
        ' unchanged.
        TexTraExcel.My.Settings.繁簡自動変換 = True
        Assert.Equal("机器翻译和机械", translated("機械翻訳と機械", Language.cn))
        Assert.Equal("機器翻譯和國", translated("機械翻訳と国", Language.tw))
        TexTraExcel.My.Settings.繁簡自動変換 = False
        Assert.Equal("机器翻译和機械", translated("機械翻訳と機械", Language.cn))
        Assert.Equal("機器翻譯和国", translated("機械翻訳と国", Language.tw))
        ' The setting is switched back on because My.Settings is shared by the tests that run
        ' later in the same process.
        TexTraExcel.My.Settings.繁簡自動変換 = True
    End Sub

End Class
