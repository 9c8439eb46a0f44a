' Stand-in for the Office host program: loads an add-in the way Office does (registry entry as
' its installer makes it, application object holding the document, add-in class with its
' Globals, ribbon built and Load raised) and shows the ribbon and the document in one window.
Imports Microsoft.Office.Tools.Ribbon

Public Module AddinHost

    ''' <summary>An add-in running in its stand-in application.</summary>
    Public Class LoadedAddin
        Public Property Kind As String
        Public Property Application As Object
        Public Property Ribbon As RibbonBase
        Public Property Document As String
    End Class

    ''' <summary>kind → part folder, assembly, root namespace, add-in class, Office's name.</summary>
    Private ReadOnly PARTS As New Dictionary(Of String, String()) From {
        {"powerpoint", {"001_TexTraPP", "TexTraPP", "TexTra_PP", "ThisAddIn", "PowerPoint"}},
        {"excel", {"002_TexTraExcel", "TexTraExcel", "TexTraExcel", "TexTraExcelAddin", "Excel"}},
        {"word", {"003_TexTraWord", "TexTraWord", "TexTraWord", "TexTraWordAddIn", "Word"}}}

    Public Sub Main(ByVal args As String())
        If args.Length < 1 OrElse Not PARTS.ContainsKey(args(0).ToLower) Then
            Console.Error.WriteLine("Host <powerpoint|excel|word> [document]")
            Environment.Exit(2)
        End If
        ' Like Office, the add-in runs in an application domain of its own, which has no entry
        ' assembly: the add-in's My.Application then describes the add-in itself.
        Dim domain = AppDomain.CreateDomain(args(0), Nothing, AppDomain.CurrentDomain.SetupInformation)
        CType(domain.CreateInstanceAndUnwrap(GetType(Runner).Assembly.FullName, GetType(Runner).FullName), Runner).run(args)
    End Sub

    Public Class Runner
        Inherits MarshalByRefObject

        Public Sub run(ByVal args As String())
            Application.EnableVisualStyles()
            ' As Office does, an exception escaping an add-in's handler is shown and the host goes on.
            AddHandler Application.ThreadException, Sub(s, e) MessageBox.Show(e.Exception.ToString, args(0))
            Dim loaded = start(args(0).ToLower, If(args.Length > 1, IO.Path.GetFullPath(args(1)), Nothing))
            Application.Run(New HostForm(loaded))
        End Sub
    End Class

    ''' <summary>Loads the add-in of the given kind into a new stand-in application.</summary>
    Public Function start(ByVal kind As String, Optional ByVal document As String = Nothing) As LoadedAddin
        Dim part = PARTS(kind)
        Dim asm = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName().Name = part(1))
        If asm Is Nothing Then
            asm = Reflection.Assembly.LoadFrom(IO.Path.Combine(repository_root(), part(0), "src", "bin", "Debug", "net48", part(1) & ".dll"))
        End If
        register(part(4), part(1), IO.Path.GetDirectoryName(New Uri(asm.CodeBase).LocalPath))

        Dim app As Object = Nothing
        Dim factory As Object = Nothing
        Select Case kind
            Case "powerpoint"
                Dim pp As New Microsoft.Office.Interop.PowerPoint.Application
                If document Is Nothing Then pp.Presentations.Add().Slides.Add(1) Else pp.Presentations.Open(document)
                app = pp : factory = New Microsoft.Office.Tools.Factory
            Case "excel"
                Dim xl As New Microsoft.Office.Interop.Excel.Application
                If document Is Nothing Then xl.Workbooks.Add() Else xl.Workbooks.Open(document)
                xl.ActiveWorkbook.Sheets(1).Activate()
                app = xl : factory = New Microsoft.Office.Tools.Excel.ApplicationFactory
            Case "word"
                Dim wd As New Microsoft.Office.Interop.Word.Application
                If document Is Nothing Then wd.Documents.Add() Else wd.Documents.Open(document)
                app = wd : factory = New Microsoft.Office.Tools.Word.ApplicationFactory
        End Select

        Activator.CreateInstance(asm.GetType(part(2) & "." & part(3)), factory, app)
        Dim ribbon As RibbonBase = Activator.CreateInstance(asm.GetType(part(2) & ".RibbonTexTra"))
        ribbon.RaiseLoad()
        Return New LoadedAddin With {.Kind = kind, .Application = app, .Ribbon = ribbon, .Document = document}
    End Function

    ''' <summary>The entry the add-in's installer writes, through which the add-in finds its folder.</summary>
    Public Sub register(ByVal office_name As String, ByVal assembly_name As String, ByVal folder As String)
        Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\" & office_name & "\Addins\" & assembly_name)
            key.SetValue("Manifest", "file:///" & IO.Path.Combine(folder, assembly_name & ".vsto") & "|vstolocal")
        End Using
    End Sub

    Public Function repository_root() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(dir, "AddIns.sln"))
            dir = IO.Path.GetDirectoryName(dir.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Return dir
    End Function

End Module
