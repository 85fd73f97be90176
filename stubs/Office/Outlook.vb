' Stand-in for Outlook 2010's object model (Microsoft.Office.Interop.Outlook), which can't be had
' here: only the types and members that the add-in calls, holding real state. The host puts mails into
' the active explorer's selection; a mail answers its sender, body, editor and selected text.
Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlEditorType
        olEditorText = 1
        olEditorHTML = 2
        olEditorWord = 4
    End Enum

    Public Class Application
        Public ReadOnly Property ActiveExplorer As New Explorer()
    End Class

    Public Class Explorer
        Public ReadOnly Property Selection As New Selection()
    End Class

    ''' <summary>
    ''' The selected items, counted from one as Outlook counts. The host adds and clears them.
    ''' </summary>
    Public Class Selection
        Private ReadOnly items As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return items(index - 1)
            End Get
        End Property

        Public Sub Add(ByVal item As Object)
            items.Add(item)
        End Sub

        Public Sub Clear()
            items.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' A mail: its sender, its body, the editor it is shown in and the text selected in that editor.
    ''' A sender that is an Exchange user has its primary SMTP address as well.
    ''' </summary>
    Public Class MailItem
        Public ReadOnly Property SenderEmailAddress As String
        Public ReadOnly Property Body As String
        Public ReadOnly Property Sender As AddressEntry
        Public ReadOnly Property PropertyAccessor As PropertyAccessor
        Public ReadOnly Property GetInspector As Inspector

        Public Sub New(ByVal senderEmailAddress As String, ByVal body As String, Optional ByVal selectedText As String = "", Optional ByVal editorType As OlEditorType = OlEditorType.olEditorHTML, Optional ByVal exchangeSmtpAddress As String = Nothing)
            Me.SenderEmailAddress = senderEmailAddress
            Me.Body = body
            Sender = New AddressEntry(exchangeSmtpAddress)
            PropertyAccessor = New PropertyAccessor(Me)
            GetInspector = New Inspector(editorType, New EditorSelection(selectedText))
        End Sub
    End Class

    ''' <summary>
    ''' Reads a mail's MAPI properties by tag; the stand-in holds only the sender's address.
    ''' </summary>
    Public Class PropertyAccessor
        Private Const SenderEmailAddressTag As String = "http://schemas.microsoft.com/mapi/proptag/0x0C1F001E"
        Private ReadOnly mail As MailItem

        Friend Sub New(ByVal mail As MailItem)
            Me.mail = mail
        End Sub

        Public Function GetProperty(ByVal schemaName As String) As Object
            If schemaName <> SenderEmailAddressTag Then Throw New ArgumentException("The property is unknown: " & schemaName)
            Return mail.SenderEmailAddress
        End Function
    End Class

    Public Class AddressEntry
        Private ReadOnly exchangeSmtpAddress As String

        Friend Sub New(ByVal exchangeSmtpAddress As String)
            Me.exchangeSmtpAddress = exchangeSmtpAddress
        End Sub

        ''' <summary>
        ''' Nothing for a sender that is not an Exchange user.
        ''' </summary>
        Public Function GetExchangeUser() As ExchangeUser
            If exchangeSmtpAddress Is Nothing Then Return Nothing
            Return New ExchangeUser(exchangeSmtpAddress)
        End Function
    End Class

    Public Class ExchangeUser
        Public ReadOnly Property PrimarySmtpAddress As String

        Friend Sub New(ByVal primarySmtpAddress As String)
            Me.PrimarySmtpAddress = primarySmtpAddress
        End Sub
    End Class

    ''' <summary>
    ''' The window that shows a mail. Its HTML and Word editors are late bound, as in Outlook.
    ''' </summary>
    Public Class Inspector
        Public ReadOnly Property EditorType As OlEditorType
        Private ReadOnly editor As EditorSelection

        Friend Sub New(ByVal editorType As OlEditorType, ByVal editor As EditorSelection)
            Me.EditorType = editorType
            Me.editor = editor
        End Sub

        Public ReadOnly Property HTMLEditor As Object
            Get
                Return If(EditorType = OlEditorType.olEditorHTML, editor, Nothing)
            End Get
        End Property

        Public ReadOnly Property WordEditor As Object
            Get
                Return If(EditorType = OlEditorType.olEditorWord, editor, Nothing)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The selected text of an editor, reached as HTMLEditor.Selection.CreateRange.Text and as
    ''' WordEditor.Application.Selection.Text.
    ''' </summary>
    Public Class EditorSelection
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal text As String)
            Me.Text = text
        End Sub

        Public ReadOnly Property Application As EditorSelection
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Selection As EditorSelection
            Get
                Return Me
            End Get
        End Property

        Public Function CreateRange() As EditorSelection
            Return Me
        End Function
    End Class
End Namespace
