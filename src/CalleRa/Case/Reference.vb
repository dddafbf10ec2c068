' Sends one string to the remote SOAP operation CreateCase and returns the string the service
' replies with, either by blocking or through an event. CaseSI reads its endpoint from application
' settings when constructed. It keeps the base class's default-credential setting in step with
' that endpoint: a localhost endpoint on a high port gets default credentials unless the caller
' chooses otherwise, and moving off it turns them back off. Asynchronous calls share one cached
' callback, which wraps the raw result array in CreateCaseCompletedEventArgs and raises
' CreateCaseCompleted.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace CalleRa.[Case]
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CaseSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class CaseSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private CreateCaseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once credentials count as decided, either by the caller or by the constructor for a
        ''' non-local endpoint; the Url setter only clears default credentials while this is False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.CalleRa_Case_CaseSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which sets the flag to True, so the next
                ' line must reset it; otherwise a later move to a remote Url would keep default
                ' credentials on.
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
                ' Example: while Url is a localhost address on port 8080 and nobody has set
                ' credentials, assigning a remote address turns default credentials off; had the
                ' caller set UseDefaultCredentials, it would be left as set.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit-choice flag stays False.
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
        
        Public Event CreateCaseCompleted As CreateCaseCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateCase", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateCase(ByVal request As String) As String
            ' Invoke sends the request as the single wrapped parameter and blocks until the reply
            ' comes; the reply's only value is element 0.
            Dim results() As Object = Me.Invoke("CreateCase", New Object() {request})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CreateCaseAsync(ByVal request As String)
            Me.CreateCaseAsync(request, Nothing)
        End Sub
        
        Public Overloads Sub CreateCaseAsync(ByVal request As String, ByVal userState As Object)
            ' The callback delegate is built on first use and reused by every later call.
            If (Me.CreateCaseOperationCompleted Is Nothing) Then
                Me.CreateCaseOperationCompleted = AddressOf Me.OnCreateCaseOperationCompleted
            End If
            ' userState travels to the completion arguments and is the key that CancelAsync uses
            ' to pick this call.
            Me.InvokeAsync("CreateCase", New Object() {request}, Me.CreateCaseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateCaseOperationCompleted(ByVal arg As Object)
            ' CreateCaseCompletedEvent is the event's hidden backing delegate; with no handlers
            ' attached, no arguments are built.
            If (Not (Me.CreateCaseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateCaseCompleted(Me, New CreateCaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only when the host equals localhost, ignoring case, and the port is 1024 or
        ''' above: port 8080 passes, the default HTTP port 80 does not. Nothing returns False before
        ''' any parsing, and a string that is not an absolute URI makes the Uri constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            Dim serverUri As System.Uri = New System.Uri(serviceUrl)
            If ((serverUri.Port >= 1024)  _
                        AndAlso (String.Compare(serverUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateCaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' When the call failed, this throws a TargetInvocationException that wraps the
                ' error, and when it was cancelled it throws InvalidOperationException, so element
                ' 0 is read only after a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    Public Delegate Sub CreateCaseCompletedEventHandler(ByVal sender As Object, ByVal e As CreateCaseCompletedEventArgs)
End Namespace
