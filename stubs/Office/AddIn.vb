' Stand-in for the Outlook part of the Office tools runtime (Microsoft.Office.Tools.Outlook), which
' can't be had here: the add-in base class and the host's factory. The factory also does the host's
' part: it loads an add-in, shows its ribbons and raises their Load, and finds a button to click.
Imports Microsoft.Office.Tools.Ribbon

Namespace Microsoft.Office.Tools.Outlook

    Public MustInherit Class OutlookAddInBase
        Public Event Startup As EventHandler

        Protected Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Called by the host when the add-in loads; it answers the add-in's ribbons.
        ''' </summary>
        Public MustOverride Function Initialize(ByVal factory As Factory, ByVal application As Microsoft.Office.Interop.Outlook.Application) As RibbonBase()
    End Class

    Public Class Factory
        Private ReadOnly ribbonFactory As New RibbonFactory()

        Public Function GetRibbonFactory() As RibbonFactory
            Return ribbonFactory
        End Function

        ''' <summary>
        ''' The host's part: loads the add-in into the Outlook application, shows its ribbons and
        ''' raises their Load.
        ''' </summary>
        Public Sub Load(ByVal addIn As OutlookAddInBase, ByVal application As Microsoft.Office.Interop.Outlook.Application)
            For Each ribbon As RibbonBase In addIn.Initialize(Me, application)
                ribbonFactory.Ribbons.Add(ribbon)
                ribbon.OnLoad()
            Next
        End Sub

        ''' <summary>
        ''' The shown button with this label, or Nothing.
        ''' </summary>
        Public Function FindButton(ByVal label As String) As RibbonButton
            Return ribbonFactory.Ribbons.SelectMany(Function(ribbon) ribbon.Tabs).SelectMany(Function(tab) tab.Groups).SelectMany(Function(group) group.Items).OfType(Of RibbonButton)().FirstOrDefault(Function(button) button.Label = label)
        End Function
    End Class
End Namespace
