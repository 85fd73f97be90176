' Example: lists the CyraNor server's note types. Usage: NoteTypes.exe [service Url]
Imports PelneRen.OutlookNoteTypes2010

Module Program
    Sub Main(ByVal args As String())
        Dim service As New OutlookNoteTypes()
        If args.Length > 0 Then service.Url = args(0)
        For Each noteType As String In service.GetNoteTypes()
            Console.WriteLine(noteType)
        Next
    End Sub
End Module
