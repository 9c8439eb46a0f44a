''' <summary>
''' What VSTO generates for a Word add-in: the add-in and the factory, each set once
''' when the add-in loads.
''' </summary>
Friend NotInheritable Class Globals

    Private Shared _TexTraWordAddIn As TexTraWordAddIn

    Private Shared _factory As Microsoft.Office.Tools.Word.ApplicationFactory

    Private Sub New()
    End Sub

    Friend Shared Property TexTraWordAddIn() As TexTraWordAddIn
        Get
            Return _TexTraWordAddIn
        End Get
        Set(ByVal value As TexTraWordAddIn)
            If _TexTraWordAddIn IsNot Nothing Then Throw New System.NotSupportedException()
            _TexTraWordAddIn = value
        End Set
    End Property

    Friend Shared Property Factory() As Microsoft.Office.Tools.Word.ApplicationFactory
        Get
            Return _factory
        End Get
        Set(ByVal value As Microsoft.Office.Tools.Word.ApplicationFactory)
            If _factory IsNot Nothing Then Throw New System.NotSupportedException()
            _factory = value
        End Set
    End Property
End Class
