' Wraps two remote SOAP operations, GetCaseSubmission and SubmitDocInSubmissionTask, each of which
' takes one string message and returns one string. Each can be called either blocking or through
' an event. CaseSubmissionSI takes its endpoint from application settings. Its Url and
' UseDefaultCredentials properties share a flag: default credentials switched on automatically for
' a localhost high-port endpoint are switched off again when Url moves elsewhere, unless the
' caller has set them. Each operation has its own lazily created completion callback, its own
' event and its own event-argument class, so results of the two operations never mix.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace CalleRa.CaseSubmission
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CaseSubmissionSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class CaseSubmissionSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private GetCaseSubmissionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SubmitDocInSubmissionTaskOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the default-credential setting was made by the constructor for a local
        ''' endpoint; any assignment through UseDefaultCredentials makes it True for good.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter rather than the base one, so the credential
            ' rule below applies from the first assignment.
            Me.Url = My.MySettings.Default.CalleRa_CaseSubmission_CaseSubmissionSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowed setter flags the choice as explicit, and the next line clears that
                ' flag, so this default stays open to change when Url later points away from
                ' localhost.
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
                ' All three checks must hold: the old Url is local, the caller never chose
                ' credentials, and the new Url is not local. Moving from one localhost high-port
                ' address to another changes nothing.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' The base property is set directly, so this automatic change is not recorded
                    ' as the caller's choice.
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
                ' After this, changes to Url never alter credentials again for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event GetCaseSubmissionCompleted As GetCaseSubmissionCompletedEventHandler
        
        Public Event SubmitDocInSubmissionTaskCompleted As SubmitDocInSubmissionTaskCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCaseSubmission", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCaseSubmission(ByVal message As String) As String
            ' Blocks until the service answers; a SOAP fault or transport failure surfaces as an
            ' exception here rather than as a result.
            Dim results() As Object = Me.Invoke("GetCaseSubmission", New Object() {message})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCaseSubmissionAsync(ByVal message As String)
            Me.GetCaseSubmissionAsync(message, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once; the outcome arrives later through GetCaseSubmissionCompleted.
        ''' </summary>
        Public Overloads Sub GetCaseSubmissionAsync(ByVal message As String, ByVal userState As Object)
            ' Creating the delegate only once lets repeated calls share one callback instance.
            If (Me.GetCaseSubmissionOperationCompleted Is Nothing) Then
                Me.GetCaseSubmissionOperationCompleted = AddressOf Me.OnGetCaseSubmissionOperationCompleted
            End If
            Me.InvokeAsync("GetCaseSubmission", New Object() {message}, Me.GetCaseSubmissionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCaseSubmissionOperationCompleted(ByVal arg As Object)
            ' GetCaseSubmissionCompletedEvent is the backing field behind the event; when nothing
            ' is subscribed, the completion is ignored.
            If (Not (Me.GetCaseSubmissionCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs to this callback, so the
                ' cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCaseSubmissionCompleted(Me, New GetCaseSubmissionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SubmitDocInSubmissionTask", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SubmitDocInSubmissionTask(ByVal message As String) As String
            ' The reply's single return value is the first element of the object array that Invoke
            ' returns.
            Dim results() As Object = Me.Invoke("SubmitDocInSubmissionTask", New Object() {message})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SubmitDocInSubmissionTaskAsync(ByVal message As String)
            Me.SubmitDocInSubmissionTaskAsync(message, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState lets a caller tell apart several calls in progress at once and cancel one of
        ''' them with CancelAsync.
        ''' </summary>
        Public Overloads Sub SubmitDocInSubmissionTaskAsync(ByVal message As String, ByVal userState As Object)
            ' This uses its own cached callback, separate from GetCaseSubmission's, so each
            ' completion raises only its own event.
            If (Me.SubmitDocInSubmissionTaskOperationCompleted Is Nothing) Then
                Me.SubmitDocInSubmissionTaskOperationCompleted = AddressOf Me.OnSubmitDocInSubmissionTaskOperationCompleted
            End If
            Me.InvokeAsync("SubmitDocInSubmissionTask", New Object() {message}, Me.SubmitDocInSubmissionTaskOperationCompleted, userState)
        End Sub
        
        Private Sub OnSubmitDocInSubmissionTaskOperationCompleted(ByVal arg As Object)
            ' Handlers are checked first, so a call made with no subscribers finishes without
            ' building arguments.
            If (Not (Me.SubmitDocInSubmissionTaskCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SubmitDocInSubmissionTaskCompleted(Me, New SubmitDocInSubmissionTaskCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call that was started with the same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            Dim serverUri As System.Uri = New System.Uri(serviceUrl)
            ' Example: a localhost address on port 5000 counts as local; the same host on port 80,
            ' or another host on port 5000, does not.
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
    Public Class GetCaseSubmissionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws the stored error, wrapped in TargetInvocationException, or
                ' InvalidOperationException when the call was cancelled, before any result is
                ' read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SubmitDocInSubmissionTaskCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' On success the value is the service's string reply, taken from element 0 of the
                ' results array.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Handlers for GetCaseSubmissionCompleted receive the CaseSubmissionSI instance as sender.
    ''' </summary>
    Public Delegate Sub GetCaseSubmissionCompletedEventHandler(ByVal sender As Object, ByVal e As GetCaseSubmissionCompletedEventArgs)
    ''' <summary>
    ''' Handlers for SubmitDocInSubmissionTaskCompleted receive the CaseSubmissionSI instance as
    ''' sender.
    ''' </summary>
    Public Delegate Sub SubmitDocInSubmissionTaskCompletedEventHandler(ByVal sender As Object, ByVal e As SubmitDocInSubmissionTaskCompletedEventArgs)
End Namespace
