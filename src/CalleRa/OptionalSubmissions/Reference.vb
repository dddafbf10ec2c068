' Wraps two remote SOAP operations, GetOptionalSubmissions and CreateOptionalSubmissions, each of
' which takes one message string and returns one string. Each operation is offered as a blocking
' method and as an asynchronous method that reports back through its own event.
' OptionalSubmissionsSI loads its endpoint from application settings. Its shadowed Url and
' UseDefaultCredentials properties share a private flag, so default credentials that were enabled
' automatically for a high-port localhost address are withdrawn if the address moves away from
' localhost. The two asynchronous paths use separate callback fields and separate result-argument
' classes, but they share the one CancelAsync.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CalleRa.OptionalSubmissions
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="OptionalSubmissionsSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class OptionalSubmissionsSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the completion callback for GetOptionalSubmissionsAsync. It stays Nothing until
        ''' the first asynchronous call and is then reused.
        ''' </summary>
        Private GetOptionalSubmissionsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the completion callback for CreateOptionalSubmissionsAsync. It is kept apart from
        ''' the Get callback so that each completion raises its own event.
        ''' </summary>
        Private CreateOptionalSubmissionsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True whenever the credentials setting came from a caller, or when the constructor found
        ''' a non-local address. Only a false value lets the Url setter turn credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' This assignment passes through the shadowed setter. The base address is still unset
            ' at this point, so the setter's credential check finds nothing local and changes
            ' nothing.
            Me.Url = My.MySettings.Default.CalleRa_OptionalSubmissions_OptionalSubmissionsSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The property assignment just above sets the flag to true. Resetting it here
                ' marks the credentials as automatic rather than chosen by the caller.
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
                ' All three conditions must hold: the current address is local, the credentials
                ' are automatic, and the new address is not local. Moving from one localhost port
                ' to another, or any change after a caller set credentials, leaves them as they
                ' were.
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
                ' Any caller assignment, even one that repeats the current value, pins the setting
                ' against later Url changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event GetOptionalSubmissionsCompleted As GetOptionalSubmissionsCompletedEventHandler
        
        Public Event CreateOptionalSubmissionsCompleted As CreateOptionalSubmissionsCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOptionalSubmissions", ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function GetOptionalSubmissions(ByVal message As String) As String
            ' The reply is unpacked from the results array by position, and element 0 is the
            ' operation's return string.
            Dim results() As Object = Me.Invoke("GetOptionalSubmissions", New Object() {message})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetOptionalSubmissionsAsync(ByVal message As String)
            Me.GetOptionalSubmissionsAsync(message, Nothing)
        End Sub
        
        Public Overloads Sub GetOptionalSubmissionsAsync(ByVal message As String, ByVal userState As Object)
            If (Me.GetOptionalSubmissionsOperationCompleted Is Nothing) Then
                Me.GetOptionalSubmissionsOperationCompleted = AddressOf Me.OnGetOptionalSubmissionsOperationCompleted
            End If
            ' userState travels with the request and comes back in the event arguments, and it is
            ' also the key CancelAsync uses. The one-argument overload passes Nothing.
            Me.InvokeAsync("GetOptionalSubmissions", New Object() {message}, Me.GetOptionalSubmissionsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetOptionalSubmissionsOperationCompleted(ByVal arg As Object)
            ' With no handler attached the backing field is Nothing, and the result is discarded
            ' without being unpacked.
            If (Not (Me.GetOptionalSubmissionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetOptionalSubmissionsCompleted(Me, New GetOptionalSubmissionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateOptionalSubmissions", ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function CreateOptionalSubmissions(ByVal message As String) As String
            ' This follows the same request and response shape as GetOptionalSubmissions,
            ' differing only in the operation name sent.
            Dim results() As Object = Me.Invoke("CreateOptionalSubmissions", New Object() {message})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CreateOptionalSubmissionsAsync(ByVal message As String)
            Me.CreateOptionalSubmissionsAsync(message, Nothing)
        End Sub
        
        Public Overloads Sub CreateOptionalSubmissionsAsync(ByVal message As String, ByVal userState As Object)
            If (Me.CreateOptionalSubmissionsOperationCompleted Is Nothing) Then
                Me.CreateOptionalSubmissionsOperationCompleted = AddressOf Me.OnCreateOptionalSubmissionsOperationCompleted
            End If
            ' The completion runs OnCreateOptionalSubmissionsOperationCompleted, which converts
            ' the framework's InvokeCompletedEventArgs into the typed arguments below.
            Me.InvokeAsync("CreateOptionalSubmissions", New Object() {message}, Me.CreateOptionalSubmissionsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateOptionalSubmissionsOperationCompleted(ByVal arg As Object)
            ' Like the Get path, this raises CreateOptionalSubmissionsCompleted only if at least
            ' one handler is subscribed.
            If (Not (Me.CreateOptionalSubmissionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateOptionalSubmissionsCompleted(Me, New CreateOptionalSubmissionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call that was started with this userState on either operation, since
        ''' both share the base class's bookkeeping.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both the port limit and the host-name match are required. Example: localhost on port
            ' 1024 counts as local, while localhost on port 443 or another host on port 8080 does
            ' not. The host is compared ignoring case.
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
    Public Class GetOptionalSubmissionsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' If the call failed or was cancelled, this throws before results is read, so
                ' handlers should check Error or Cancelled first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateOptionalSubmissionsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Like the Get result, this needs a successful completion, and it then returns the
                ' service's string from element 0.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    Public Delegate Sub GetOptionalSubmissionsCompletedEventHandler(ByVal sender As Object, ByVal e As GetOptionalSubmissionsCompletedEventArgs)
    Public Delegate Sub CreateOptionalSubmissionsCompletedEventHandler(ByVal sender As Object, ByVal e As CreateOptionalSubmissionsCompletedEventArgs)
End Namespace
