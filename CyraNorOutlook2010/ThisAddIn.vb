Public Class ThisAddIn

    ''' <summary>
    ''' The Outlook application that the host hands the add-in; the ribbon's button reads its selection.
    ''' </summary>
    Public Shared outApp As Microsoft.Office.Interop.Outlook.Application

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup
        outApp = Me.Application
    End Sub

End Class
