' Wraps a remote SOAP operation that takes a message string and returns a system table as a
' string, by a blocking call or through an event. SystemTableSI forwards to the base protocol's
' Invoke or InvokeAsync. Asynchronous replies return through a lazily stored callback that raises
' GetSystemTableCompleted with a GetSystemTableCompletedEventArgs. Url and UseDefaultCredentials
' share a flag, so default credentials enabled automatically for a local address are disabled when
' the address moves to a non-local one.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CalleRa.SystemTables
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SystemTableSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class SystemTableSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first call to GetSystemTableAsync and reused by all later calls.
        ''' </summary>
        Private GetSystemTableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while credentials were enabled automatically for a local address. Any
        ''' explicit assignment sets it to true for good.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.CalleRa_SystemTables_SystemTableSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Needed after the previous line, which routes through the shadowed setter and
                ' marks the flag true.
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
                ' All three conditions must hold: the old address is local, the credentials are
                ' automatic, and the new address is not local. From localhost:9000 to a remote
                ' host they are cleared, but from localhost:9000 to localhost:9001 they are not.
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
        
        Public Event GetSystemTableCompleted As GetSystemTableCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSystemTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSystemTable(ByVal message As String) As String
            ' Invoke uses this name to find the method's SOAP metadata, so it must match exactly.
            ' The return value comes back as element 0.
            Dim results() As Object = Me.Invoke("GetSystemTable", New Object() {message})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetSystemTableAsync(ByVal message As String)
            Me.GetSystemTableAsync(message, Nothing)
        End Sub
        
        Public Overloads Sub GetSystemTableAsync(ByVal message As String, ByVal userState As Object)
            If (Me.GetSystemTableOperationCompleted Is Nothing) Then
                Me.GetSystemTableOperationCompleted = AddressOf Me.OnGetSystemTableOperationCompleted
            End If
            ' userState is returned in the completed event and is what CancelAsync matches
            ' against.
            Me.InvokeAsync("GetSystemTable", New Object() {message}, Me.GetSystemTableOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSystemTableOperationCompleted(ByVal arg As Object)
            ' Without a handler the event's backing field is Nothing, and the result is dropped
            ' unread.
            If (Not (Me.GetSystemTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSystemTableCompleted(Me, New GetSystemTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call started with the same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns true only for a localhost host, in any case, on port 1024 or above. Null or
        ''' empty input returns false, and unparseable input throws from the Uri constructor.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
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
    Public Class GetSystemTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows a failure or reports a cancellation as an exception before the value is
                ' read, so check Error and Cancelled first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    Public Delegate Sub GetSystemTableCompletedEventHandler(ByVal sender As Object, ByVal e As GetSystemTableCompletedEventArgs)
End Namespace
