' One add-in, one ribbon and one settings store per test run: tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: StartedFirst>

''' <summary>
''' The add-in of this test project (named after its application), started once by the host
''' stand-in as Office starts it: registered, its Globals set, the ribbon built and loaded.
''' </summary>
Public Module Started
    Public ReadOnly Loaded As Host.AddinHost.LoadedAddin =
        Host.AddinHost.start(GetType(Started).Assembly.GetName().Name.Replace("Addin.Tests", "").ToLower)
End Module

''' <summary>Starts the add-in before each test's code runs, so that the add-in's modules read the
''' registry entry the start writes (a fresh HOME has none) whichever test comes first.</summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class StartedFirstAttribute
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    Public Overrides Sub Before(ByVal method As Reflection.MethodInfo)
        If Started.Loaded Is Nothing Then Throw New InvalidOperationException("add-in not started")
    End Sub
End Class
