' The host stand-in's window: the ribbon's controls and a plain view of the document.
Public Class HostForm
    Inherits Form

    Private ReadOnly _loaded As AddinHost.LoadedAddin

    Public Sub New(ByVal loaded As AddinHost.LoadedAddin)
        _loaded = loaded
        Text = loaded.Kind
    End Sub
End Class
