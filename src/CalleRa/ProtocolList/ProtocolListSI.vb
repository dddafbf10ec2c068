' Wraps a remote SOAP operation that takes a request string, strRequestXML, and returns a protocol
' list as a string, either by a blocking call or through a completion event. ProtocolListSI
' forwards both forms to the base protocol's Invoke and InvokeAsync. The asynchronous path ends in
' OnGetProtocolListOperationCompleted, which raises GetProtocolListCompleted with a typed
' argument. Automatic default credentials for local addresses are tracked through the
' useDefaultCredentialsSetExplicitly flag shared by Url and UseDefaultCredentials.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CalleRa.ProtocolList
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ProtocolListSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ProtocolListSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Set on first use by GetProtocolListAsync and kept for every later call.
        ''' </summary>
        Private GetProtocolListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller sets UseDefaultCredentials, or when the configured address is not
        ''' local. While it is false, changing Url to a non-local address turns default credentials
        ''' off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.CalleRa_ProtocolList_ProtocolListSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Comes after the assignment above because that setter marks the flag true. The
                ' reset records the choice as automatic.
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
                ' Turns credentials off only when leaving a local address for a non-local one
                ' while they are still automatic. Moving from localhost:5000 to a remote server
                ' clears them, while a move to localhost:6000 keeps them.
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
        
        Public Event GetProtocolListCompleted As GetProtocolListCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProtocolList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProtocolList(ByVal strRequestXML As String) As String
            ' The name passed to Invoke must equal this method's name so its SOAP metadata is
            ' found. The reply's return value is element 0.
            Dim results() As Object = Me.Invoke("GetProtocolList", New Object() {strRequestXML})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetProtocolListAsync(ByVal strRequestXML As String)
            Me.GetProtocolListAsync(strRequestXML, Nothing)
        End Sub
        
        Public Overloads Sub GetProtocolListAsync(ByVal strRequestXML As String, ByVal userState As Object)
            If (Me.GetProtocolListOperationCompleted Is Nothing) Then
                Me.GetProtocolListOperationCompleted = AddressOf Me.OnGetProtocolListOperationCompleted
            End If
            ' The userState travels with the call and is the key CancelAsync uses to find it.
            Me.InvokeAsync("GetProtocolList", New Object() {strRequestXML}, Me.GetProtocolListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProtocolListOperationCompleted(ByVal arg As Object)
            ' The event's backing field is Nothing without subscribers, and then the outcome is
            ' silently ignored.
            If (Not (Me.GetProtocolListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProtocolListCompleted(Me, New GetProtocolListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels only the pending call started with the same userState.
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
            ' Local means host text equal to localhost, ignoring case, with a port of at least
            ' 1024. An address with no port takes its scheme's default, such as 80, and so is not
            ' local.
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
    Public Class GetProtocolListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws when the call failed or was cancelled, so inspect Error or Cancelled
                ' first to avoid an exception.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    Public Delegate Sub GetProtocolListCompletedEventHandler(ByVal sender As Object, ByVal e As GetProtocolListCompletedEventArgs)
End Namespace
