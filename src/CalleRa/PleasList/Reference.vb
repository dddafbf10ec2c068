' Requests a plea list from a remote SOAP service by sending a message string and receiving a
' string back, either synchronously or through GetPleaListCompleted. PleasListSI takes its
' endpoint from application settings. A private flag lets the Url setter withdraw default
' credentials that were switched on automatically for a localhost address on port 1024 or above.
' When a caller sets UseDefaultCredentials directly, that value stays in force.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CalleRa.PleasList
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PleasListSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class PleasListSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private GetPleaListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Is false only after the constructor enabled credentials on its own, and any use of the
        ''' UseDefaultCredentials setter makes it true.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.CalleRa_PleasList_PleasListSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This is cleared after the assignment above because that setter always sets the
                ' flag. The order matters: swapping the two lines would pin the credentials on.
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
                ' Example: local on port 5000, then a remote host, with credentials never set by a
                ' caller, turns credentials off. If the caller had set them, they are kept.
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
        
        Public Event GetPleaListCompleted As GetPleaListCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPleaList", ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function GetPleaList(ByVal message As String) As String
            ' Invoke serializes message as the operation's only parameter and returns the reply
            ' values in order, so the plea list string is element 0.
            Dim results() As Object = Me.Invoke("GetPleaList", New Object() {message})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetPleaListAsync(ByVal message As String)
            Me.GetPleaListAsync(message, Nothing)
        End Sub
        
        Public Overloads Sub GetPleaListAsync(ByVal message As String, ByVal userState As Object)
            ' The callback is bound once per instance, so repeated asynchronous calls share one
            ' delegate.
            If (Me.GetPleaListOperationCompleted Is Nothing) Then
                Me.GetPleaListOperationCompleted = AddressOf Me.OnGetPleaListOperationCompleted
            End If
            Me.InvokeAsync("GetPleaList", New Object() {message}, Me.GetPleaListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPleaListOperationCompleted(ByVal arg As Object)
            ' GetPleaListCompletedEvent is the event's backing field, and it is Nothing when no
            ' handler is attached. Results are then not wrapped.
            If (Not (Me.GetPleaListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPleaListCompleted(Me, New GetPleaListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the outstanding GetPleaListAsync call that was started with the same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Parsing throws for a relative or malformed address. That exception propagates out of
            ' the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPleaListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws the stored failure, or throws if the call was cancelled, before element 0
                ' of results is returned.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    Public Delegate Sub GetPleaListCompletedEventHandler(ByVal sender As Object, ByVal e As GetPleaListCompletedEventArgs)
End Namespace
