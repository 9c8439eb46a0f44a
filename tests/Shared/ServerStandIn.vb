''' <summary>
''' The web API stand-in, started once for this test run on a free port with a copy of its seed
''' data, and the add-in's API settings pointed at it (plain values, which decrypt passes through).
''' </summary>
Public Module ServerStandIn
    Public ReadOnly Property Port As Integer
    Private ReadOnly _server As Process = start()

    ''' <summary>Makes sure the stand-in runs and the settings point at it, with the right secret.</summary>
    Public Sub use(Optional ByVal secret As String = "secret-0001")
        Dim settings = CType(Started.Loaded.Ribbon.GetType.Assembly.GetTypes.First(Function(t) t.Name = "MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        settings("API_USER") = "user01"
        settings("API_KEY") = "key-0001"
        settings("API_SECRET") = secret
        settings("API_server_URL") = "127.0.0.1:" & Port
        settings("API_protocol") = "http"
        settings("dic_word_dont_use") = ""
        settings("dic_taiyaku_dont_use") = ""
    End Sub

    Private Function start() As Process
        Dim root = Host.AddinHost.repository_root()
        Dim data = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(data)
        For Each f In IO.Directory.GetFiles(IO.Path.Combine(root, "stubs", "Server", "data"), "*.tsv")
            If Not f.EndsWith("registered.tsv") Then IO.File.Copy(f, IO.Path.Combine(data, IO.Path.GetFileName(f)))
        Next
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        _Port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" --port {1} --data ""{2}""", IO.Path.Combine(root, "stubs", "Server", "bin", "Debug", "net48", "Server.exe"), Port, data)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() server.Kill()
        Return server
    End Function
End Module
