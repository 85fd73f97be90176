' Adds a ribbon button that sends the selected Outlook mail message to a web address stored in the
' current user's registry. The click handler reads the URL, user ID, password, note type and an
' optional log folder, and checks that the first four are not blank. It then builds an XML
' document holding the credentials, three forms of the sender's address, and either the
' highlighted text or the whole body. CDataText prepares each value for its CDATA section, and
' PostXMLTransaction sends the document as a UTF-8 POST and returns the reply text. The text
' between the reply's CRResponse tags is shown in a message box.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports System.Net
Imports System.Text
Imports System.Windows.Forms

Public Class Ribbon1


    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Work is done only when the explorer has exactly one item selected and that item is a
    ''' MailItem; any other selection ends the handler with no message. Each Exit Sub inside the Try
    ''' still passes through Finally, so the log file is closed on every path.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles Button1.Click
        Dim objReg As Microsoft.Win32.RegistryKey
        Dim oOutlook As Microsoft.Office.Interop.Outlook.Application
        Dim strPassword As String
        Dim strCRUrl As String
        Dim strCRUserID As String
        Dim strCRNoteType As String

        ' The key is opened read-only. A missing key stops the handler before the log is created,
        ' so nothing needs closing on that path.
        objReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Visibility Software\CROutlook", False)
        If objReg Is Nothing Then
            MessageBox.Show("CyraNor configuration information has not been entered.", "CyraNor")
            Exit Sub
        End If
        ' GetValue returns Nothing for an absent value, and Len(Trim()) treats that the same as an
        ' empty string in every check below.
        strCRUrl = objReg.GetValue("CRURL")

        strCRUserID = objReg.GetValue("CRUserID")
        strPassword = objReg.GetValue("CRPassword")
        strCRNoteType = objReg.GetValue("NoteType")

        Dim strLogPath As String = objReg.GetValue("LogPath")
        objReg.Close()
        Dim boolLog As Boolean = False

        ' A trailing backslash is added so that "D:\Logs" and "D:\Logs\" both give the file
        ' D:\Logs\CROutlookLog.txt.
        If Len(Trim(strLogPath)) > 0 Then
            boolLog = True
            If Right(strLogPath, 1) <> "\" Then
                strLogPath = strLogPath & "\"
            End If

        End If

        Dim sw As StreamWriter
        If boolLog = True Then
            ' File.CreateText overwrites any earlier log, so the file only ever holds the most
            ' recent click.
            sw = File.CreateText(strLogPath & "CROutlookLog" & ".txt")
        End If

        Try
            If boolLog = True Then sw.WriteLine("URL: " & strCRUrl)
            If boolLog = True Then sw.WriteLine("CR User ID: " & strCRUserID)
            If boolLog = True Then sw.WriteLine("Note Type: " & strCRNoteType)

            ' Each required value is checked separately, all with the same message. The values are
            ' logged first, so a blank one can be spotted in the log.
            If Len(Trim(strCRUrl)) <= 0 Then
                MessageBox.Show("CyraNor configuration information has not been entered.", "CyraNor")
                Exit Sub
            End If

            If Len(Trim(strCRUserID)) <= 0 Then
                MessageBox.Show("CyraNor configuration information has not been entered.", "CyraNor")
                Exit Sub
            End If
            If Len(Trim(strPassword)) <= 0 Then
                MessageBox.Show("CyraNor configuration information has not been entered.", "CyraNor")
                Exit Sub
            End If

            If Len(Trim(strCRNoteType)) <= 0 Then
                MessageBox.Show("CyraNor configuration information has not been entered.", "CyraNor")
                Exit Sub
            End If
            ' For example, a stored URL "abc" becomes "abc/Outlook.aspx", while "abc/" only gains
            ' "Outlook.aspx".
            If Right(Trim(strCRUrl), 1) <> "/" Then
                strCRUrl = strCRUrl & "/"
            End If
            strCRUrl = strCRUrl & "Outlook.aspx"


            If boolLog = True Then sw.WriteLine("URL (2): " & strCRUrl)
            oOutlook = ThisAddIn.outApp
            If boolLog = True Then sw.WriteLine("Item Count: " & oOutlook.ActiveExplorer.Selection.Count.ToString)

            If oOutlook.ActiveExplorer.Selection.Count = 1 Then
                ' TryCast yields Nothing for non-mail items such as meeting requests, and those
                ' skip the rest silently.
                Dim mailItem As Microsoft.Office.Interop.Outlook.MailItem = TryCast(oOutlook.ActiveExplorer.Selection(1), Microsoft.Office.Interop.Outlook.MailItem)

                If boolLog = True AndAlso mailItem IsNot Nothing Then sw.WriteLine("Mail Item: " & mailItem.ToString)

                If IsNothing(mailItem) = False Then
                    If boolLog = True Then sw.WriteLine("mailItem OK")
                    Dim bodySelected As String = ""
                    Dim emailType As String = mailItem.GetInspector.EditorType.ToString
                    If boolLog = True Then sw.WriteLine("Email Type: " & emailType)

                    ' HTML and Word editors expose the highlighted text in different ways. Any
                    ' other editor type leaves bodySelected empty, so the whole body is sent after
                    ' the warning.
                    If mailItem.GetInspector.EditorType = Microsoft.Office.Interop.Outlook.OlEditorType.olEditorHTML Then
                        bodySelected = mailItem.GetInspector.HTMLEditor.Selection.CreateRange.Text
                    ElseIf mailItem.GetInspector.EditorType = Microsoft.Office.Interop.Outlook.OlEditorType.olEditorWord Then
                        bodySelected = mailItem.GetInspector.WordEditor.Application.Selection.Text
                    Else
                        MessageBox.Show("Email is not of type HTML or MS Word.  If you have selected particular text, it can't be read. The entire email will be imported.", "CyraNor")
                    End If

                    If boolLog = True Then sw.WriteLine("Selected Text: " & bodySelected & vbCrLf & vbCrLf)


                    Dim strXML As String = ""

                    Dim strEmail As String = ""
                    Dim strEmail2 As String = ""
                    Dim strEmail3 As String = ""


                    Dim strBody As String = ""

                    ' Each sender lookup has its own Try so that one failure leaves only that
                    ' field empty. For example, GetExchangeUser returns Nothing for a non-Exchange
                    ' sender, and reading PrimarySmtpAddress then throws.
                    Try
                        strEmail = mailItem.SenderEmailAddress
                    Catch ex As Exception
                    End Try

                    Try
                        strEmail2 = mailItem.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x0C1F001E")
                    Catch ex As Exception
                    End Try

                    Try
                        strEmail3 = mailItem.Sender.GetExchangeUser.PrimarySmtpAddress
                    Catch ex As Exception
                    End Try

                    strBody = mailItem.Body

                    If boolLog = True Then sw.WriteLine("Sender Email: " & strEmail)
                    If boolLog = True Then sw.WriteLine("Sender Email (2): " & strEmail2)
                    If boolLog = True Then sw.WriteLine("Sender Email (3): " & strEmail3)
                    If boolLog = True Then sw.WriteLine("Email Text: " & strBody & vbCrLf & vbCrLf)

                    ' Every value goes in its own CDATA section, so characters such as "<" and "&"
                    ' in the body need no entity escaping.
                    strXML = strXML & "<CROutlook>"
                    strXML = strXML & "<UserID><![CDATA[" & CDataText(strCRUserID) & "]]></UserID>"
                    strXML = strXML & "<Password><![CDATA[" & CDataText(strPassword) & "]]></Password>"
                    strXML = strXML & "<Email><![CDATA[" & CDataText(strEmail) & "]]></Email>"
                    strXML = strXML & "<Email2><![CDATA[" & CDataText(strEmail2) & "]]></Email2>"
                    strXML = strXML & "<Email3><![CDATA[" & CDataText(strEmail3) & "]]></Email3>"

                    ' A selection is used only if more than five characters remain after trimming.
                    ' A highlighted "Hi" falls back to the whole body, while "Please call" is sent
                    ' on its own.
                    If Len(Trim(bodySelected)) > 5 Then
                        strXML = strXML & "<Body><![CDATA[" & CDataText(bodySelected) & "]]></Body>"
                    Else
                        strXML = strXML & "<Body><![CDATA[" & CDataText(strBody) & "]]></Body>"
                    End If

                    strXML = strXML & "<NoteType><![CDATA[" & CDataText(strCRNoteType) & "]]></NoteType>"
                    strXML = strXML & "</CROutlook>"
                    ' The password element is rebuilt with the same CDataText call, so Replace
                    ' matches exactly the text that was appended and the log shows asterisks
                    ' instead.
                    If boolLog = True Then sw.WriteLine("Posted Data: " & strXML.Replace("<Password><![CDATA[" & CDataText(strPassword) & "]]></Password>", "<Password><![CDATA[********]]></Password>") & vbCrLf & vbCrLf)
                    Dim doc = New XmlDocument()
                    ' LoadXml throws on malformed markup, which leaves the handler; the Finally
                    ' still closes the log.
                    doc.LoadXml(strXML)
                    Dim strResult As String = PostXMLTransaction(strCRUrl, doc)

                    If boolLog = True Then sw.WriteLine("Response: " & strResult & vbCrLf & vbCrLf)
                    ' A reply without both tags, including the empty string returned after a failed
                    ' post or a reply cut off before "</CRResponse>", shows nothing.
                    If InStr(strResult, "<CRResponse>") > 0 AndAlso InStr(strResult, "</CRResponse>") > InStr(strResult, "<CRResponse>") Then
                        ' 12 is the length of "<CRResponse>". For
                        ' "<CRResponse>Saved</CRResponse>", the start tag is at 1 and the end tag
                        ' at 18, so Mid takes 18 - 1 - 12 = 5 characters from position 13, giving
                        ' "Saved".
                        Dim strPageInformation As String = Trim(Mid(strResult, InStr(strResult, "<CRResponse>") + 12, InStr(strResult, "</CRResponse>") - InStr(strResult, "<CRResponse>") - 12))

                        MessageBox.Show(strPageInformation, "CyraNor")
                    End If
                End If
            End If

        Finally
            If boolLog = True Then
                ' sw exists only when logging is on, so the same flag guards the Close.
                sw.Close()
                sw = Nothing
            End If
        End Try
    End Sub
    Private Function CDataText(ByVal value As String) As String
        ' Returning an empty string lets missing registry or sender values produce empty CDATA
        ' sections instead of throwing.
        If value Is Nothing Then Return ""
        ' A CDATA section cannot contain "]]>", so each occurrence is split across two sections.
        ' For example, "a]]>b" becomes "a]]]]><![CDATA[>b", which a parser reads back as "a]]>b".
        ' Control characters that XML cannot hold, such as the line break (Chr(11)) in Word's
        ' selected text, become spaces.
        Return System.Text.RegularExpressions.Regex.Replace(value, "[\x00-\x08\x0B\x0C\x0E-\x1F]", " ").Replace("]]>", "]]]]><![CDATA[>")
    End Function

    Private Function PostXMLTransaction(ByVal v_strURL As String, ByVal v_objXMLDoc As XmlDocument) As String
        'open connection to the url
        'post the xml
        'return resulting string

        Dim responseData As String = ""

        Dim ResponseStream As Stream = Nothing

        Dim strData As String = ""
        strData = v_objXMLDoc.InnerXml

        'open connection        
        Dim request As HttpWebRequest = WebRequest.Create(v_strURL)
        Dim response As HttpWebResponse = Nothing
        Dim streamWriter As Stream = Nothing

        Try
            Dim formContent As Byte() = System.Text.Encoding.UTF8.GetBytes(strData)
            request.Method = "POST"
            ' ContentLength must be the byte count after UTF-8 encoding, not the character count;
            ' "é" is one character but two bytes.
            request.ContentLength = formContent.Length
            request.ContentType = "text/xml; encoding='utf-8'"
            streamWriter = request.GetRequestStream()

            streamWriter.Write(formContent, 0, formContent.Length)
            streamWriter.Close()

            ' GetResponse throws a WebException for error statuses such as 404 or 500, and the
            ' Catch shows it and leaves responseData empty. A success status other than 200
            ' returns no exception, and responseData also stays empty.
            response = request.GetResponse()
            If response.StatusCode = HttpStatusCode.OK Then
                ResponseStream = response.GetResponseStream()
                Dim ReceiveStream As New StreamReader(ResponseStream)

                responseData = ReceiveStream.ReadToEnd()
            End If
            response.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "CyraNor")
        End Try
        'close connection
        Try
            ' After a successful post, the writer and response are already closed and closing them
            ' again has no effect. After an earlier failure, a Nothing reference throws here and
            ' the empty Catch ends the block.
            streamWriter.Close()
            ResponseStream.Close()
            response.Close()


            streamWriter = Nothing
            ResponseStream = Nothing
            response = Nothing
            request = Nothing
        Catch ex As Exception

        End Try
        ' The result is an empty string whenever the post failed or the status was not OK, and the
        ' caller's tag check treats that as no reply.
        Return responseData



    End Function

End Class
