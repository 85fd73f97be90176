Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddInBase

    Friend Application As Microsoft.Office.Interop.Outlook.Application

    ''' <summary>
    ''' Called by the host when the add-in loads: takes the host's factory and Outlook application,
    ''' raises Startup and hands the host the add-in's ribbons.
    ''' </summary>
    Public Overrides Function Initialize(ByVal factory As Microsoft.Office.Tools.Outlook.Factory, ByVal application As Microsoft.Office.Interop.Outlook.Application) As Microsoft.Office.Tools.Ribbon.RibbonBase()
        Globals.Factory = factory
        Me.Application = application
        Me.OnStartup()
        Return New Microsoft.Office.Tools.Ribbon.RibbonBase() {New Ribbon1()}
    End Function

End Class

Friend NotInheritable Class Globals

    Friend Shared Property Factory As Microsoft.Office.Tools.Outlook.Factory

    ''' <summary>
    ''' The add-in's ribbons as the host shows them.
    ''' </summary>
    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            Return New ThisRibbonCollection(Factory.GetRibbonFactory())
        End Get
    End Property

End Class
