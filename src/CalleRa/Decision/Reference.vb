' Exposes two remote SOAP operations, GetDecisionList and GetProcessList, each of which sends one
' request string and returns one reply string, either blocking or through a completion event.
' DecisionSI sets its endpoint from application settings. It switches default credentials on for a
' localhost endpoint on port 1024 or above, and switches them off again when Url moves to a
' non-local address, unless the caller set them. Asynchronous calls go through per-operation
' cached callbacks that convert the raw result array into event arguments before the event is
' raised.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace CalleRa.Decision
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DecisionSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class DecisionSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private GetDecisionListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProcessListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Shared by the constructor, the Url setter and the UseDefaultCredentials setter; it is
        ''' False only while credentials were turned on automatically for a local endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning through the shadowed property runs the credential check in the setter
            ' below.
            Me.Url = My.MySettings.Default.CalleRa_Decision_DecisionSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The shadowed setter just set this flag to True, so resetting it here marks the
                ' choice as automatic and lets a later Url change undo it.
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
                ' Credentials are cleared only when leaving a local endpoint for a non-local one
                ' and only if the caller never chose them; every other case just stores the new
                ' address.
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
                ' Any explicit assignment, even one that repeats the current value, stops later
                ' Url changes from touching credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event GetDecisionListCompleted As GetDecisionListCompletedEventHandler
        
        Public Event GetProcessListCompleted As GetProcessListCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDecisionList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDecisionList(ByVal strRequestXML As String) As String
            ' The call blocks; the reply has exactly one value, which is cast from element 0 back
            ' to String.
            Dim results() As Object = Me.Invoke("GetDecisionList", New Object() {strRequestXML})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetDecisionListAsync(ByVal strRequestXML As String)
            Me.GetDecisionListAsync(strRequestXML, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call without waiting; its completion is reported through
        ''' GetDecisionListCompleted along with userState.
        ''' </summary>
        Public Overloads Sub GetDecisionListAsync(ByVal strRequestXML As String, ByVal userState As Object)
            ' The callback is bound once and reused, so repeated calls do not allocate a new
            ' delegate each time.
            If (Me.GetDecisionListOperationCompleted Is Nothing) Then
                Me.GetDecisionListOperationCompleted = AddressOf Me.OnGetDecisionListOperationCompleted
            End If
            Me.InvokeAsync("GetDecisionList", New Object() {strRequestXML}, Me.GetDecisionListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDecisionListOperationCompleted(ByVal arg As Object)
            ' GetDecisionListCompletedEvent is the event's backing delegate; a completion with no
            ' subscribers is dropped.
            If (Not (Me.GetDecisionListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDecisionListCompleted(Me, New GetDecisionListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProcessList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProcessList(ByVal strRequestXML As String) As String
            ' Same pattern as GetDecisionList but for the GetProcessList operation; a fault or
            ' transport error is thrown rather than returned.
            Dim results() As Object = Me.Invoke("GetProcessList", New Object() {strRequestXML})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetProcessListAsync(ByVal strRequestXML As String)
            Me.GetProcessListAsync(strRequestXML, Nothing)
        End Sub
        
        Public Overloads Sub GetProcessListAsync(ByVal strRequestXML As String, ByVal userState As Object)
            ' This is a separate cached callback, so GetProcessList completions never raise
            ' GetDecisionListCompleted.
            If (Me.GetProcessListOperationCompleted Is Nothing) Then
                Me.GetProcessListOperationCompleted = AddressOf Me.OnGetProcessListOperationCompleted
            End If
            Me.InvokeAsync("GetProcessList", New Object() {strRequestXML}, Me.GetProcessListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProcessListOperationCompleted(ByVal arg As Object)
            ' Nothing is raised, and no arguments are built, unless a handler is attached.
            If (Not (Me.GetProcessListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProcessListCompleted(Me, New GetProcessListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Matches the pending call by the userState given when it was started.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            ' Throws for a non-empty string that is not an absolute URI; the Url setter calls this
            ' on both the old and the new address.
            Dim serverUri As System.Uri = New System.Uri(serviceUrl)
            ' Example: a localhost address on port 8080 returns True, while port 443 on the same
            ' host returns False.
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
    Public Class GetDecisionListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Raises the call's stored error, wrapped in TargetInvocationException, or
                ' InvalidOperationException if it was cancelled, so a result is returned only
                ' after success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers for GetDecisionListCompleted receive the DecisionSI instance as sender.
    ''' </summary>
    Public Delegate Sub GetDecisionListCompletedEventHandler(ByVal sender As Object, ByVal e As GetDecisionListCompletedEventArgs)
    ''' <summary>
    ''' Handlers for GetProcessListCompleted receive the DecisionSI instance as sender.
    ''' </summary>
    Public Delegate Sub GetProcessListCompletedEventHandler(ByVal sender As Object, ByVal e As GetProcessListCompletedEventArgs)
End Namespace
