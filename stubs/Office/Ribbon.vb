' Stand-in for the ribbon part of the Office tools runtime (Microsoft.Office.Tools.Ribbon), which
' can't be had here: only the types and members that the add-in's ribbon calls. The factory keeps
' the ribbons the host shows, and a button raises Click when the host clicks it.
Imports System.ComponentModel

Namespace Microsoft.Office.Core
    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum
End Namespace

Namespace Microsoft.Office.Tools.Ribbon

    Public Enum RibbonControlIdType
        Custom
        Office
    End Enum

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Creates the parts of a ribbon and holds the ribbons that the host shows.
    ''' </summary>
    Public Class RibbonFactory
        Public ReadOnly Property Ribbons As New List(Of RibbonBase)

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab()
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup()
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton()
        End Function
    End Class

    Public Class RibbonBase
        Inherits Component

        Public ReadOnly Property Factory As RibbonFactory
        Public Property Name As String
        Public Property RibbonType As String
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Event Load As EventHandler(Of RibbonUIEventArgs)

        Public Sub New(ByVal factory As RibbonFactory)
            Me.Factory = factory
        End Sub

        Friend Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub
    End Class

    ''' <summary>
    ''' What the tab, group and button share. Layout is the host's, so its calls do nothing here.
    ''' </summary>
    Public Class RibbonComponent
        Public Property Name As String
        Public Property Label As String

        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType
        Public Property OfficeId As String
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent
        Public ReadOnly Property ControlId As New RibbonControlId()
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent
        Public ReadOnly Property Items As New List(Of RibbonComponent)
    End Class

    Public Class RibbonButton
        Inherits RibbonComponent

        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property Image As System.Drawing.Image
        Public Property ShowImage As Boolean
        Public Event Click As EventHandler(Of RibbonControlEventArgs)

        ''' <summary>
        ''' The host's part: a click on the button.
        ''' </summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs())
        End Sub
    End Class

    ''' <summary>
    ''' Hands an add-in the ribbons of the host's factory, by type.
    ''' </summary>
    Public Class RibbonCollectionBase
        Private ReadOnly factory As RibbonFactory

        Protected Sub New(ByVal factory As RibbonFactory)
            Me.factory = factory
        End Sub

        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return factory.Ribbons.OfType(Of T)().FirstOrDefault()
        End Function

        ''' <summary>
        ''' The host has one window, so the ribbons of any inspector or explorer are these.
        ''' </summary>
        Protected Function GetRibbonContextCollection(Of T As RibbonCollectionBase)(ByVal context As Object) As T
            Return CType(CObj(Me), T)
        End Function
    End Class
End Namespace
