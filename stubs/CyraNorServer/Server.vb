' Stand-in for the CyraNor web server, which can't be had here: a small program that serves the two
' pages the project calls. OutlookNoteTypes.asmx answers the SOAP 1.1 call GetNoteTypes with the
' list in NoteTypes.txt beside this program. Any path ending in Outlook.aspx takes a posted
' <CROutlook> document, keeps it as a note in Notes.xml beside this program (the password left out)
' and answers <CRResponse>...</CRResponse>.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Public Module Server
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Crvs As XNamespace = "CRVS"

    ''' <summary>
    ''' Usage: CyraNorServer [prefix]. The prefix is by default the address that the settings name.
    ''' </summary>
    Sub Main(ByVal args As String())
        Dim prefix As String = If(args.Length > 0, args(0), "http://localhost:8085/")
        Start(prefix)
        Console.WriteLine("CyraNor server stand-in listening on " & prefix)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Listens on the prefix and answers the requests, one at a time, on a background thread.
    ''' </summary>
    Public Function Start(ByVal prefix As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Dim worker As New Thread(Sub()
                                     Do
                                         Answer(listener.GetContext())
                                     Loop
                                 End Sub)
        worker.IsBackground = True
        worker.Start()
        Return listener
    End Function

    Private Function NoteTypes() As String()
        Return File.ReadAllLines(Path.Combine(Folder, "NoteTypes.txt")).Where(Function(line) line.Trim() <> "").ToArray()
    End Function

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim page As String = context.Request.Url.AbsolutePath
        Dim status As Integer = 200
        Dim reply As String
        Try
            Dim posted As String = New StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd()
            If page.EndsWith("/OutlookNoteTypes.asmx", StringComparison.OrdinalIgnoreCase) AndAlso context.Request.Headers("SOAPAction") = """CRVS/GetNoteTypes""" Then
                reply = New XElement(Soap + "Envelope", New XElement(Soap + "Body",
                    New XElement(Crvs + "GetNoteTypesResponse", New XElement(Crvs + "GetNoteTypesResult",
                        NoteTypes().Select(Function(noteType) New XElement(Crvs + "string", noteType)))))).ToString()
                context.Response.ContentType = "text/xml; charset=utf-8"
            ElseIf page.EndsWith("/Outlook.aspx", StringComparison.OrdinalIgnoreCase) Then
                reply = "<CRResponse>" & AddNote(XElement.Parse(posted)) & "</CRResponse>"
            Else
                status = 404
                reply = "Not found: " & page
            End If
        Catch ex As Exception
            status = 500
            reply = ex.Message
        End Try
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(reply)
        context.Response.StatusCode = status
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    ''' <summary>
    ''' Keeps the posted note and says what was kept. A note type that is not in NoteTypes.txt is refused.
    ''' </summary>
    Private Function AddNote(ByVal posted As XElement) As String
        Dim noteType As String = posted.Element("NoteType").Value
        If Not NoteTypes().Contains(noteType) Then
            Return "Note type """ & noteType & """ is not known. The note was not added."
        End If
        Dim notesFile As String = Path.Combine(Folder, "Notes.xml")
        Dim notes As XElement = If(File.Exists(notesFile), XElement.Load(notesFile), New XElement("Notes"))
        notes.Add(New XElement("Note", posted.Elements().Where(Function(field) field.Name <> "Password")))
        notes.Save(notesFile)
        Dim sender As String = {"Email", "Email2", "Email3"}.Select(Function(name) posted.Element(name).Value).FirstOrDefault(Function(address) address <> "")
        Return "Note added as """ & noteType & """ from " & sender & "."
    End Function
End Module
