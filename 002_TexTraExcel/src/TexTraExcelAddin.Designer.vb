Partial Class TexTraExcelAddin
    Friend WithEvents Application As Microsoft.Office.Interop.Excel.Application

    ''' <summary>
    ''' Office がアドインを読み込むときに呼びます。Globals を設定します。
    ''' </summary>
    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.ApplicationFactory, ByVal application As Microsoft.Office.Interop.Excel.Application)
        Me.Application = application
        Globals.Factory = factory
        Globals.TexTraExcelAddin = Me
    End Sub
End Class
