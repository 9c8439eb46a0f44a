''' <summary>
''' What VSTO generates for a PowerPoint add-in: the add-in and the factory, each set once
''' when the add-in loads.
''' </summary>
Friend NotInheritable Class Globals

    Private Shared _ThisAddIn As ThisAddIn

    Private Shared _factory As Microsoft.Office.Tools.Factory

    Private Sub New()
    End Sub

    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return _ThisAddIn
        End Get
        Set(ByVal value As ThisAddIn)
            If _ThisAddIn IsNot Nothing Then Throw New System.NotSupportedException()
            _ThisAddIn = value
        End Set
    End Property

    Friend Shared Property Factory() As Microsoft.Office.Tools.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Microsoft.Office.Tools.Factory)
            If _factory IsNot Nothing Then Throw New System.NotSupportedException()
            _factory = value
        End Set
    End Property
End Class
