' Example: plays Outlook's part. It puts one mail into the selection, loads the add-in, raises its
' ribbon's Load and clicks "Add to CyraNor".
' Usage: AddToCyraNor.exe sender body [selected text] [HTML|Word|plain]
Imports CyraNorOutlook2010
Imports Microsoft.Office.Interop.Outlook

Module Program
    Sub Main(ByVal args As String())
        Dim editor As OlEditorType = OlEditorType.olEditorHTML
        If args.Length > 3 AndAlso LCase(args(3)) = "word" Then editor = OlEditorType.olEditorWord
        If args.Length > 3 AndAlso LCase(args(3)) = "plain" Then editor = OlEditorType.olEditorText
        Dim outlook As New Application()
        outlook.ActiveExplorer.Selection.Add(New MailItem(args(0), args(1), If(args.Length > 2, args(2), ""), editor))
        Dim host As New Microsoft.Office.Tools.Outlook.Factory()
        host.Load(New ThisAddIn(), outlook)
        host.FindButton("Add to CyraNor").PerformClick()
    End Sub
End Module
