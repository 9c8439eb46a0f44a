Partial Public NotInheritable Class ThisAddIn
    Friend WithEvents Application As Microsoft.Office.Interop.PowerPoint.Application

    ''' <summary>
    ''' Office がアドインを読み込むときに呼びます。Globals を設定します。
    ''' </summary>
    Public Sub New(ByVal factory As Microsoft.Office.Tools.Factory, ByVal application As Microsoft.Office.Interop.PowerPoint.Application)
        Me.Application = application
        Globals.Factory = factory
        Globals.ThisAddIn = Me
    End Sub
End Class
