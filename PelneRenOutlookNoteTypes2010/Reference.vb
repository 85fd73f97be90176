' Calls a SOAP web service operation named GetNoteTypes, which returns a string array, either by
' blocking or by starting an asynchronous call. The constructor reads the endpoint URL from
' application settings. For a localhost endpoint on port 1024 or higher it turns on default
' credentials, and the shadowed Url and UseDefaultCredentials properties track whether anyone has
' since set credentials by hand. Asynchronous completion goes to a private callback, which wraps
' the results in GetNoteTypesCompletedEventArgs and raises GetNoteTypesCompleted.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="OutlookNoteTypesSoap", [Namespace]:="CRVS")>  _
Public Class OutlookNoteTypes
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Created on the first asynchronous call and reused by every later call.
    ''' </summary>
    Private GetNoteTypesOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' False only when the constructor itself turned on default credentials for a local endpoint;
    ''' any assignment through UseDefaultCredentials sets it to true.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    Public Sub New()
        MyBase.New
        Me.Url = Global.PelneRen.OutlookNoteTypes2010.My.MySettings.Default.PelneRen_OutlookNoteTypes2010_OutlookNoteTypes
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    Public Event GetNoteTypesCompleted As GetNoteTypesCompletedEventHandler
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CRVS/GetNoteTypes", RequestNamespace:="CRVS", ResponseNamespace:="CRVS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetNoteTypes() As String()
        ' The operation takes no parameters, so the argument array is empty; element zero of the
        ' results holds the returned string array.
        Dim results() As Object = Me.Invoke("GetNoteTypes", New Object(-1) {})
        Return CType(results(0),String())
    End Function
    
    Public Overloads Sub GetNoteTypesAsync()
        Me.GetNoteTypesAsync(Nothing)
    End Sub
    
    Public Overloads Sub GetNoteTypesAsync(ByVal userState As Object)
        If (Me.GetNoteTypesOperationCompleted Is Nothing) Then
            Me.GetNoteTypesOperationCompleted = AddressOf Me.OnGetNoteTypesOperationCompleted
        End If
        Me.InvokeAsync("GetNoteTypes", New Object(-1) {}, Me.GetNoteTypesOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetNoteTypesOperationCompleted(ByVal arg As Object)
        ' GetNoteTypesCompletedEvent is the event's backing field, so nothing is raised or cast
        ' when no handler is attached.
        If (Not (Me.GetNoteTypesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetNoteTypesCompleted(Me, New GetNoteTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' Throws if the text is not an absolute URI.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetNoteTypesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String()
        Get
            ' Throws if the call failed or was cancelled, before the result array is read.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String())
        End Get
    End Property
End Class

''' <summary>
''' Handlers receive the client as sender and the args carrying the result or error.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
Public Delegate Sub GetNoteTypesCompletedEventHandler(ByVal sender As Object, ByVal e As GetNoteTypesCompletedEventArgs)
