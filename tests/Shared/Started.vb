' One add-in, one ribbon and one settings store per test run: tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The add-in of this test project (named after its application), started once by the host
''' stand-in as Office starts it: registered, its Globals set, the ribbon built and loaded.
''' </summary>
Public Module Started
    Public ReadOnly Loaded As Host.AddinHost.LoadedAddin =
        Host.AddinHost.start(GetType(Started).Assembly.GetName().Name.Replace("Addin.Tests", "").ToLower)
End Module
