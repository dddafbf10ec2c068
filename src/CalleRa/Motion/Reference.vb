' Sends a motion XML string to the remote CreateNewMotion SOAP operation and returns the string it
' answers with, either as a blocking call or through a completion event. MotionSI reads its
' endpoint address from application settings. If that address is a localhost address on port 1024
' or above, MotionSI switches on default network credentials. A private flag tracks whether the
' caller chose the credentials setting, so the Url setter can undo the automatic choice but never
' the caller's. The asynchronous path goes from CreateNewMotionAsync to
' OnCreateNewMotionOperationCompleted, which wraps the outcome in
' CreateNewMotionCompletedEventArgs and raises CreateNewMotionCompleted.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CalleRa.Motion
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MotionSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class MotionSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private CreateNewMotionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays false only while credentials were switched on by the constructor's localhost
        ''' check. Any assignment through UseDefaultCredentials sets it true, and from then on the
        ''' Url setter leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.CalleRa_Motion_MotionSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must come after the assignment above, because the UseDefaultCredentials
                ' setter marks the value as explicit. Clearing the flag lets a later move to a
                ' non-local Url drop the credentials again.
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
                ' Example: built with a localhost address on port 8080 and then given a remote
                ' host. The old address is local, the flag is false and the new address is not
                ' local, so credentials go off. Writing MyBase directly keeps the flag false.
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
        
        Public Event CreateNewMotionCompleted As CreateNewMotionCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateNewMotion", ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function CreateNewMotion(ByVal motionXML As String) As String
            ' The operation's single return value is element 0 of the results array. A SOAP fault
            ' surfaces as an exception from Invoke instead.
            Dim results() As Object = Me.Invoke("CreateNewMotion", New Object() {motionXML})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CreateNewMotionAsync(ByVal motionXML As String)
            Me.CreateNewMotionAsync(motionXML, Nothing)
        End Sub
        
        Public Overloads Sub CreateNewMotionAsync(ByVal motionXML As String, ByVal userState As Object)
            ' The callback delegate is created on first use and reused for every later
            ' asynchronous call on this instance.
            If (Me.CreateNewMotionOperationCompleted Is Nothing) Then
                Me.CreateNewMotionOperationCompleted = AddressOf Me.OnCreateNewMotionOperationCompleted
            End If
            Me.InvokeAsync("CreateNewMotion", New Object() {motionXML}, Me.CreateNewMotionOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateNewMotionOperationCompleted(ByVal arg As Object)
            ' CreateNewMotionCompletedEvent is the event's backing field. It is Nothing when no
            ' handler is attached, and in that case the completion is dropped.
            If (Not (Me.CreateNewMotionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateNewMotionCompleted(Me, New CreateNewMotionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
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
            ' A relative or malformed address makes the Uri constructor throw, and that exception
            ' reaches whichever of the constructor or the Url setter called this. Example:
            ' localhost on port 8080 is local, while localhost on port 80 is not.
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
    Public Class CreateNewMotionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows the call's error, or throws if the call was cancelled, so results is
                ' only read after a successful completion.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    Public Delegate Sub CreateNewMotionCompletedEventHandler(ByVal sender As Object, ByVal e As CreateNewMotionCompletedEventArgs)
End Namespace
