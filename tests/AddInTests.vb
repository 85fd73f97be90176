Imports System.IO
Imports System.Reflection
Imports CyraNorOutlook2010
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' "Add to CyraNor" as Outlook runs it: the add-in loaded through ThisAddIn, its settings in the
''' registry, the server stand-in answering, each message box read and closed.
''' </summary>
Public Class AddInTests
    ''' <summary>
    ''' The tests write the add-in's settings under this key of the current user's registry, and one
    ''' test deletes the whole key.
    ''' </summary>
    Private Const SettingsKey As String = "SOFTWARE\Visibility Software\CROutlook"
    ''' <summary>
    ''' Configure passes this folder as LogPath, and the HTML-mail test reads CROutlookLog.txt from
    ''' it.
    ''' </summary>
    Private ReadOnly logPath As String = Path.Combine(Path.GetTempPath(), "CyraNorTestLog")
    Private ReadOnly outlook As New Application()
    Private ReadOnly host As New Microsoft.Office.Tools.Outlook.Factory()

    ''' <summary>
    ''' Each test gets a new instance with fresh settings, a fresh Application and a freshly loaded
    ''' ThisAddIn. TestServer's Lazy starts the listener only for the first instance.
    ''' </summary>
    Public Sub New()
        TestServer.Start()
        Directory.CreateDirectory(logPath)
        ' This is the host and port that TestServer listens on.
        Configure("http://localhost:8085/CyraNor")
        host.Load(New ThisAddIn(), outlook)
    End Sub

    ''' <summary>
    ''' The note-adding tests expect "Email" to be accepted, so NoteTypes.txt must list it. Passing
    ''' an empty noteType is how one test produces the configuration message.
    ''' </summary>
    Private Sub Configure(ByVal url As String, Optional ByVal noteType As String = "Email")
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(SettingsKey)
            key.SetValue("CRURL", url)
            key.SetValue("CRUserID", "ann")
            key.SetValue("CRPassword", "s3cret")
            key.SetValue("NoteType", noteType)
            key.SetValue("LogPath", logPath)
        End Using
    End Sub

    ''' <summary>
    ''' Clicks "Add to CyraNor" with these items selected; answers the message boxes' texts.
    ''' </summary>
    Private Function Click(ByVal ParamArray items As Object()) As List(Of String)
        ' The selection is never cleared here, so a second Click in the same test still holds the
        ' earlier items. Click() with no arguments clicks again on them.
        For Each item As Object In items
            outlook.ActiveExplorer.Selection.Add(item)
        Next
        Dim shown As New List(Of String)
        ' PerformClick blocks this thread while a message box is open. A Forms timer ticks on the
        ' same thread inside the box's message loop, and every 50 ms it reads each open form's
        ' non-public msgbox_text field by reflection and closes the form. ToList copies OpenForms
        ' so that closing a form does not change the collection being enumerated.
        Dim timer As New System.Windows.Forms.Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each box As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList()
                                       shown.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                       box.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            host.FindButton("Add to CyraNor").PerformClick()
        Finally
            ' Disposing the timer stops it even when the click throws.
            timer.Dispose()
        End Try
        Return shown
    End Function

    <Fact>
    Public Sub LoadingShowsTheButtonAndKeepsOutlook()
        ' FindButton gives Nothing when no loaded ribbon has this label, and then button.Image
        ' throws.
        Dim button As Microsoft.Office.Tools.Ribbon.RibbonButton = host.FindButton("Add to CyraNor")
        Assert.NotNull(button.Image)
        Assert.Same(outlook, ThisAddIn.outApp)
    End Sub

    <Fact>
    Public Sub SelectedTextOfAnHtmlMailIsAddedAsANote()
        ' The stored note keeps the posted fields in this order, minus Password: user ID, sender
        ' address twice, Exchange primary SMTP address, selected text with its spaces kept, and
        ' note type. The reply names the first non-empty address.
        Dim shown As List(Of String) = Click(New MailItem("ann@example.com", "The whole mail.", " Please call back. ", OlEditorType.olEditorHTML, "ann.smith@example.com"))

        Assert.Equal({"Note added as ""Email"" from ann@example.com."}, shown)
        Dim note As XElement = TestServer.Notes().Last()
        Assert.Equal({"ann", "ann@example.com", "ann@example.com", "ann.smith@example.com", " Please call back. ", "Email"}, note.Elements().Select(Function(field) field.Value))
        ' The log holds the posted XML with the password masked.
        Dim log As String = File.ReadAllText(logPath & "\CROutlookLog.txt")
        Assert.Contains("<Password><![CDATA[********]]></Password>", log)
        Assert.DoesNotContain("s3cret", log)
    End Sub

    <Fact>
    Public Sub MissingSettingsShowTheConfigurationMessageAndPostNothing()
        Dim count As Integer = TestServer.Notes().Count
        ' Two cases end in the same message and no post: the key deleted outright, and then an
        ' empty NoteType.
        Registry.CurrentUser.DeleteSubKeyTree(SettingsKey)
        Assert.Equal({"CyraNor configuration information has not been entered."}, Click(New MailItem("ann@example.com", "The whole mail.")))
        Configure("http://localhost:8085/CyraNor", "")
        Assert.Equal({"CyraNor configuration information has not been entered."}, Click())
        Assert.Equal(count, TestServer.Notes().Count)
    End Sub

    <Fact>
    Public Sub APlainTextMailWarnsAndSendsTheWholeBody()
        Dim shown As List(Of String) = Click(New MailItem("ann@example.com", "The whole mail.", "Please call back.", OlEditorType.olEditorText))
        ' A plain-text mail's inspector gives Nothing for both editors. So a warning box comes
        ' first, and the whole body is sent.
        Assert.Equal(2, shown.Count)
        Assert.StartsWith("Email is not of type HTML or MS Word.", shown(0))
        Assert.Equal("The whole mail.", TestServer.Notes().Last().Element("Body").Value)
    End Sub

    <Fact>
    Public Sub FiveSelectedCharactersOrFewerSendTheWholeBody()
        ' "  call  " has eight characters with its spaces and four without. The whole body is
        ' still sent, so the surrounding spaces are not counted.
        Click(New MailItem("ann@example.com", "The whole mail.", "  call  ", OlEditorType.olEditorWord))
        Assert.Equal("The whole mail.", TestServer.Notes().Last().Element("Body").Value)
    End Sub

    <Fact>
    Public Sub SeveralItemsOrAnItemThatIsNotAMailPostNothing()
        Dim count As Integer = TestServer.Notes().Count
        Assert.Empty(Click(New MailItem("ann@example.com", "One."), New MailItem("bob@example.com", "Two.")))
        outlook.ActiveExplorer.Selection.Clear()
        Assert.Empty(Click("a calendar item"))
        Assert.Equal(count, TestServer.Notes().Count)
    End Sub

    <Fact>
    Public Sub AnUnreachableServerShowsOnlyTheException()
        ' Nothing listens on port 9 here, so the post fails, and the single box starts with the
        ' exception's type name.
        Configure("http://localhost:9/CyraNor")
        Dim shown As List(Of String) = Click(New MailItem("ann@example.com", "The whole mail."))
        Assert.StartsWith("System.Net.WebException", Assert.Single(shown))
    End Sub

    <Fact>
    Public Sub TextThatACdataSectionCannotHoldArrives()
        ' "]]>" would end a CDATA section early, yet the body arrives intact.
        Click(New MailItem("ann@example.com", "if a[b[0]]>1 then"))
        Assert.Equal("if a[b[0]]>1 then", TestServer.Notes().Last().Element("Body").Value)
        outlook.ActiveExplorer.Selection.Clear()
        ' Chr(11), a vertical tab, is not a legal XML 1.0 character, and it arrives as a space.
        Click(New MailItem("ann@example.com", "The whole mail.", "Dear Ann," & Chr(11) & "please call back.", OlEditorType.olEditorWord))
        Assert.Equal("Dear Ann, please call back.", TestServer.Notes().Last().Element("Body").Value)
    End Sub
End Class
