' Stand-in for the VSTO runtime's ribbon types (Microsoft.Office.Tools.Ribbon), which exist only
' inside Office on Windows. Only the members the add-ins call, plus the Raise* methods through
' which the host stand-in (stubs/Host) forwards its clicks, as Office does.
Imports System.ComponentModel
Imports System.Drawing

Namespace Microsoft.Office.Tools.Ribbon

    Public Enum RibbonControlIdType
        Custom
        Office
    End Enum

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
        Public Property Control As RibbonControl
    End Class

    ''' <summary>Everything on a ribbon: tab, group and control.</summary>
    Public MustInherit Class RibbonComponent
        Inherits Component
        Public Property Name As String
        Public Property Label As String
        Public Property Tag As Object

        ''' <summary>
        ''' Does nothing in this stub, and neither do ResumeLayout and PerformLayout below, whereas
        ''' VSTO uses these three to suspend the component's layout and then lay it out again.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public MustInherit Class RibbonControl
        Inherits RibbonComponent
        Public Property ScreenTip As String
        Public Property SuperTip As String
        Public Property KeyTip As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True

        Protected Function Args() As RibbonControlEventArgs
            Return New RibbonControlEventArgs With {.Control = Me}
        End Function
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Property Image As Image
        Public Property ShowImage As Boolean
        Public Property ShowLabel As Boolean = True
        Public Property ControlSize As Global.Microsoft.Office.Core.RibbonControlSize
        Public Event Click As EventHandler(Of RibbonControlEventArgs)

        Public Sub RaiseClick()
            RaiseEvent Click(Me, Args())
        End Sub
    End Class

    Public Class RibbonCheckBox
        Inherits RibbonControl
        Public Property Checked As Boolean
        Public Event Click As EventHandler(Of RibbonControlEventArgs)

        ''' <summary>A click toggles the check first, as Office does.</summary>
        Public Sub RaiseClick()
            Checked = Not Checked
            RaiseEvent Click(Me, Args())
        End Sub
    End Class

    Public Class RibbonDropDownItem
        Inherits RibbonComponent
        Public Property Image As Image
    End Class

    Public Class RibbonDropDown
        Inherits RibbonControl
        Public ReadOnly Property Items As New List(Of RibbonDropDownItem)
        Public Property SelectedItem As RibbonDropDownItem
        Public Event SelectionChanged As EventHandler(Of RibbonControlEventArgs)

        Public Property SelectedItemIndex As Integer
            Get
                Return Items.IndexOf(SelectedItem)
            End Get
            Set(ByVal value As Integer)
                SelectedItem = Items(value)
            End Set
        End Property

        Public Sub RaiseSelectionChanged(ByVal index As Integer)
            SelectedItemIndex = index
            RaiseEvent SelectionChanged(Me, Args())
        End Sub
    End Class

    Public Class RibbonComboBox
        Inherits RibbonControl
        Public ReadOnly Property Items As New List(Of RibbonDropDownItem)
        Public Property Text As String
        Public Event TextChanged As EventHandler(Of RibbonControlEventArgs)

        Public Sub RaiseTextChanged(ByVal value As String)
            Text = value
            RaiseEvent TextChanged(Me, Args())
        End Sub
    End Class

    Public Class RibbonSeparator
        Inherits RibbonControl
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent
        Public ReadOnly Property ControlId As New RibbonControlId
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonFactory
        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function
        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function
        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function
        Public Function CreateRibbonSeparator() As RibbonSeparator
            Return New RibbonSeparator
        End Function
        Public Function CreateRibbonDropDown() As RibbonDropDown
            Return New RibbonDropDown
        End Function
        Public Function CreateRibbonDropDownItem() As RibbonDropDownItem
            Return New RibbonDropDownItem
        End Function
        Public Function CreateRibbonComboBox() As RibbonComboBox
            Return New RibbonComboBox
        End Function
        Public Function CreateRibbonCheckBox() As RibbonCheckBox
            Return New RibbonCheckBox
        End Function
    End Class

    Public Class RibbonBase
        Inherits Component
        Public ReadOnly Property Factory As RibbonFactory
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Property Name As String
        Public Property RibbonType As String
        Public Event Load As EventHandler(Of RibbonUIEventArgs)
        Public Event Close As EventHandler

        Public Sub New(ByVal factory As RibbonFactory)
            _Factory = factory
        End Sub

        ''' <summary>
        ''' These are empty here as well, whereas VSTO suspends and resumes the layout of the whole
        ''' ribbon through them.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub

        Public Sub RaiseLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub

        Public Sub RaiseClose()
            RaiseEvent Close(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Base of the generated ThisRibbonCollection: one ribbon of each type.</summary>
    Public Class RibbonCollectionBase
        Private ReadOnly _ribbons As New Dictionary(Of Type, RibbonBase)

        Public Sub New(ByVal factory As RibbonFactory)
        End Sub

        Protected Function GetRibbon(Of T As {RibbonBase, New})() As T
            If Not _ribbons.ContainsKey(GetType(T)) Then _ribbons(GetType(T)) = New T
            Return _ribbons(GetType(T))
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Tools
    ''' <summary>What the generated Globals.Factory hands out.</summary>
    Public Class Factory
        Private ReadOnly _ribbon_factory As New Global.Microsoft.Office.Tools.Ribbon.RibbonFactory

        Public Function GetRibbonFactory() As Global.Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return _ribbon_factory
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Excel
    Public Class ApplicationFactory
        Inherits Global.Microsoft.Office.Tools.Factory
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Word
    Public Class ApplicationFactory
        Inherits Global.Microsoft.Office.Tools.Factory
    End Class
End Namespace
