Imports Xunit
Imports TexTraExcel

Public Class ServerAccessorTests

    <Fact>
    Public Sub 応答コード0は成功で結果を読む()
        ' Code 0 leaves is_error False, and the text is read from the result node with the path
        ' /result/text.
        Dim bean As New ServerAccessor.APIResponseBean("<resultset><code>0</code><message/><result><text>訳</text></result></resultset>")
        Assert.False(bean.is_error)
        Assert.Equal("訳", bean.result.SelectSingleNode("/result/text").InnerText)
    End Sub

    <Fact>
    Public Sub 応答のエラーコードはメッセージ表の文になる()
        ' Any nonzero code is an error. The code is kept as the text "500", and error_message
        ' includes the mes_1204 text. With an empty message element, code 532 still gives mes_1215
        ' as code_message.
        Dim bean As New ServerAccessor.APIResponseBean("<resultset><code>500</code><message>bad</message></resultset>")
        Assert.True(bean.is_error)
        Assert.Equal("500", bean.code)
        Assert.Contains(TexTraExcel.My.Resources.Resources.mes_1204, bean.error_message)
        Dim none As New ServerAccessor.APIResponseBean("<resultset><code>532</code><message/></resultset>")
        Assert.True(none.is_error)
        Assert.Equal(TexTraExcel.My.Resources.Resources.mes_1215, none.code_message)
    End Sub

    <Fact>
    Public Sub 長さのない応答も本文を読む()
        ' Binding port 0 lets the OS choose a free port. It is released straight away so that
        ' HttpListener can register the same port in its prefix.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim url = "http://127.0.0.1:" & CType(free.LocalEndpoint, Net.IPEndPoint).Port & "/"
        free.Stop()
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add(url)
        listener.Start()
        Dim body = "<resultset><code>0</code></resultset>"
        Dim reply = Threading.Tasks.Task.Run(
            Sub()
                Dim ctx = listener.GetContext()
                ' A chunked reply carries no Content-Length, so GetContent must read the body
                ' until the stream ends.
                ctx.Response.SendChunked = True
                Dim bytes = Text.Encoding.UTF8.GetBytes(body)
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                ctx.Response.Close()
            End Sub)
        ServerAccessor.HttpConnection.InitializeConnection(30, ServerAccessor.HttpConnection.ProxyType.None, "", 0, "", "")
        Dim cn As New ServerAccessor.HttpConnection
        cn.Initialize("key-0001", "secret-0001", "", "", "")
        Dim content = ""
        cn.GetContent("POST", New Uri(url), New Dictionary(Of String, String) From {{"text", "a"}}, content, Nothing)
        ' The test waits for the reply task before stopping the listener, so the response has been
        ' fully written.
        reply.Wait()
        listener.Stop()
        Assert.Equal(body, content)
    End Sub

End Class
