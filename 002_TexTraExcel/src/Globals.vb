''' <summary>
''' Keeps shared references for the add-in: the add-in instance, the Excel application factory, and
''' a ribbon collection that is created lazily. TexTraExcelAddin and Factory can each be assigned
''' once; a second assignment throws NotSupportedException. Ribbons builds its collection on first
''' read from the factory's ribbon factory, so Factory must be set before Ribbons is first read.
''' ThisRibbonCollection hands out the RibbonTexTra ribbon by type.
''' </summary>
<System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "15.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend ReadOnly Property Ribbon1() As RibbonTexTra
        Get
            ' The ribbon is found by its type, not by a name or index.
            Return Me.GetRibbon(Of RibbonTexTra)()
        End Get
    End Property
End Class

<System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "15.0.0.0")> _
Friend NotInheritable Class Globals

    Private Shared _TexTraExcelAddin As TexTraExcelAddin

    Private Shared _factory As Microsoft.Office.Tools.Excel.ApplicationFactory

    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    ''' <summary>
    ''' The constructor is private and every member is Shared, so the class only serves as a shared
    ''' holder.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Friend Shared Property TexTraExcelAddin() As TexTraExcelAddin
        Get
            Return _TexTraExcelAddin
        End Get
        Set(ByVal value As TexTraExcelAddin)
            If (_TexTraExcelAddin Is Nothing) Then
                _TexTraExcelAddin = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Microsoft.Office.Tools.Excel.ApplicationFactory
        Get
            Return _factory
        End Get
        Set(ByVal value As Microsoft.Office.Tools.Excel.ApplicationFactory)
            If (_factory Is Nothing) Then
                _factory = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            ' The collection is created on first access and reused afterwards; if Factory is still
            ' Nothing at that point, the call on _factory fails.
            If (_ThisRibbonCollection Is Nothing) Then
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property
End Class
