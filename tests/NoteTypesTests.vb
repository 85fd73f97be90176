Imports System.IO
Imports System.Threading
Imports PelneRen.OutlookNoteTypes2010
Imports Xunit

Public Class NoteTypesTests
    ''' <summary>
    ''' The file is read unfiltered, while the server drops blank lines, so the two lists match only
    ''' if NoteTypes.txt has no blank lines.
    ''' </summary>
    Private ReadOnly expected As String() = File.ReadAllLines(Path.Combine(CyraNorServer.Server.Folder, "NoteTypes.txt"))

    Public Sub New()
        TestServer.Start()
    End Sub

    <Fact>
    Public Sub GetNoteTypesReturnsTheServersList()
        ' The default Url must reach the listener on port 8085.
        Assert.Equal(expected, New OutlookNoteTypes().GetNoteTypes())
    End Sub

    ''' <summary>
    ''' The Completed event may be raised on another thread, so the test waits up to 20 seconds on
    ''' the ManualResetEvent before returning the event's arguments.
    ''' </summary>
    Private Function CompleteAsync(ByVal service As OutlookNoteTypes) As GetNoteTypesCompletedEventArgs
        Dim completed As GetNoteTypesCompletedEventArgs = Nothing
        Dim done As New ManualResetEvent(False)
        AddHandler service.GetNoteTypesCompleted, Sub(sender, e)
                                                      completed = e
                                                      done.Set()
                                                  End Sub
        service.GetNoteTypesAsync()
        Assert.True(done.WaitOne(20000))
        Return completed
    End Function

    <Fact>
    Public Sub GetNoteTypesAsyncRaisesCompletedWithTheListOrTheError()
        Assert.Equal(expected, CompleteAsync(New OutlookNoteTypes()).Result)

        Dim failed As GetNoteTypesCompletedEventArgs = CompleteAsync(New OutlookNoteTypes() With {.Url = "http://localhost:9/OutlookNoteTypes.asmx"})
        Assert.IsType(Of System.Net.WebException)(failed.Error)
        ' When Error is set, reading Result throws, with the error wrapped in a
        ' TargetInvocationException.
        Assert.Throws(Of Reflection.TargetInvocationException)(Function() failed.Result)
    End Sub

    <Fact>
    Public Sub DefaultCredentialsFollowTheUrlUnlessSetByTheCaller()
        ' UseDefaultCredentials starts true and turns false when Url moves to another host. It
        ' stays true once the caller has set it explicitly.
        Dim service As New OutlookNoteTypes()
        Assert.True(service.UseDefaultCredentials)
        service.Url = "http://cyranor.example/OutlookNoteTypes.asmx"
        Assert.False(service.UseDefaultCredentials)

        service.Url = "http://localhost:8085/OutlookNoteTypes.asmx"
        service.UseDefaultCredentials = True
        service.Url = "http://cyranor.example/OutlookNoteTypes.asmx"
        Assert.True(service.UseDefaultCredentials)
    End Sub
End Class
