Imports Xunit
Imports TexTraExcel

Public Class ServerAccessorTests

    <Fact>
    Public Sub 応答コード0は成功で結果を読む()
        Dim bean As New ServerAccessor.APIResponseBean("<resultset><code>0</code><message/><result><text>訳</text></result></resultset>")
        Assert.False(bean.is_error)
        Assert.Equal("訳", bean.result.SelectSingleNode("/result/text").InnerText)
    End Sub

    <Fact>
    Public Sub 応答のエラーコードはメッセージ表の文になる()
        Dim bean As New ServerAccessor.APIResponseBean("<resultset><code>500</code><message>bad</message></resultset>")
        Assert.True(bean.is_error)
        Assert.Equal("500", bean.code)
        Assert.Contains(TexTraExcel.My.Resources.Resources.mes_1204, bean.error_message)
        Dim none As New ServerAccessor.APIResponseBean("<resultset><code>532</code><message/></resultset>")
        Assert.True(none.is_error)
        Assert.Equal(TexTraExcel.My.Resources.Resources.mes_1215, none.code_message)
    End Sub

End Class
