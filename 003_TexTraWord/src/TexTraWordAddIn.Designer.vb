Partial Public NotInheritable Class TexTraWordAddIn
    Friend WithEvents Application As Microsoft.Office.Interop.Word.Application

    ''' <summary>
    ''' Office がアドインを読み込むときに呼びます。Globals を設定します。
    ''' </summary>
    Public Sub New(ByVal factory As Microsoft.Office.Tools.Word.ApplicationFactory, ByVal application As Microsoft.Office.Interop.Word.Application)
        Me.Application = application
        Globals.Factory = factory
        Globals.TexTraWordAddIn = Me
    End Sub
End Class
