Imports System.IO
Imports System.Net

''' <summary>
''' The server stand-in, started once for all tests at the address that the settings name.
''' </summary>
Module TestServer
    Private ReadOnly listener As New Lazy(Of HttpListener)(Function() CyraNorServer.Server.Start("http://localhost:8085/"))

    Sub Start()
        Dim started As HttpListener = listener.Value
    End Sub

    Function Notes() As List(Of XElement)
        Dim notesFile As String = Path.Combine(CyraNorServer.Server.Folder, "Notes.xml")
        If Not File.Exists(notesFile) Then Return New List(Of XElement)
        Return XElement.Load(notesFile).Elements("Note").ToList()
    End Function
End Module
