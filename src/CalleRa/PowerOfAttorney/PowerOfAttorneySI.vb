' Wraps a remote SOAP service that takes a power-of-attorney message string and returns a string
' reply, either by a blocking call or through events. PowerOfAttorneySI sends each call through
' the base protocol's Invoke or InvokeAsync. Asynchronous replies come back through a cached
' callback, which wraps the raw result array in a typed completed-event argument whose Result
' property rethrows any failure. The Url and UseDefaultCredentials properties share the
' useDefaultCredentialsSetExplicitly flag. Default credentials switched on automatically for a
' local endpoint are switched off again when the address moves elsewhere, but a caller's own
' choice is kept.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CalleRa.PowerOfAttorney
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PowerOfAttorneySISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class PowerOfAttorneySI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Set on the first asynchronous call and reused afterwards, so repeated calls share one
        ''' delegate.
        ''' </summary>
        Private CreatePowerOfAttorneyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreatePowerOfAttorneyForBatchOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor turned default credentials on because the configured
        ''' address was local. Any assignment through UseDefaultCredentials makes it true, which
        ''' stops the Url setter from turning them off later.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The address comes from application settings and is assigned through the shadowed Url
            ' setter below.
            Me.Url = My.MySettings.Default.CalleRa_PowerOfAttorney_PowerOfAttorneySI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the line above, because the UseDefaultCredentials setter marks the
                ' flag true. Resetting it records that the choice was automatic.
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
                ' Clears default credentials only when all three hold: the current address is
                ' local, the credentials were set automatically, and the new address is not local.
                ' Moving from localhost port 8080 to a remote host turns them off, while moving
                ' between two local ports keeps them.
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
                ' Any caller assignment, even one repeating the current value, pins the setting so
                ' a later Url change leaves it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once a reply, an error or a cancellation arrives. With no subscriber the outcome
        ''' is dropped.
        ''' </summary>
        Public Event CreatePowerOfAttorneyCompleted As CreatePowerOfAttorneyCompletedEventHandler
        
        Public Event CreatePowerOfAttorneyForBatchCompleted As CreatePowerOfAttorneyForBatchCompletedEventHandler
        
        ''' <summary>
        ''' On the wire the operation is named SubmitPowerOfAttorney, with its return value in a
        ''' SubmitPowerOfAttorneyResult element, although the method is called
        ''' CreatePowerOfAttorney.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SubmitPowerOfAttorney", RequestElementName:="SubmitPowerOfAttorney", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SubmitPowerOfAttorneyResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreatePowerOfAttorney(ByVal message As String) As <System.Xml.Serialization.XmlElementAttribute("SubmitPowerOfAttorneyResult")> String
            ' Invoke finds the SOAP metadata by this method name, so the string must match the
            ' method's own name. The single return value sits at index 0.
            Dim results() As Object = Me.Invoke("CreatePowerOfAttorney", New Object() {message})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CreatePowerOfAttorneyAsync(ByVal message As String)
            Me.CreatePowerOfAttorneyAsync(message, Nothing)
        End Sub
        
        Public Overloads Sub CreatePowerOfAttorneyAsync(ByVal message As String, ByVal userState As Object)
            If (Me.CreatePowerOfAttorneyOperationCompleted Is Nothing) Then
                Me.CreatePowerOfAttorneyOperationCompleted = AddressOf Me.OnCreatePowerOfAttorneyOperationCompleted
            End If
            ' userState identifies this call for CancelAsync and is handed back in the completed
            ' event.
            Me.InvokeAsync("CreatePowerOfAttorney", New Object() {message}, Me.CreatePowerOfAttorneyOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreatePowerOfAttorneyOperationCompleted(ByVal arg As Object)
            ' CreatePowerOfAttorneyCompletedEvent is the backing field Visual Basic creates for
            ' the event. It is Nothing when no handler is attached, and then nothing is wrapped or
            ' raised.
            If (Not (Me.CreatePowerOfAttorneyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreatePowerOfAttorneyCompleted(Me, New CreatePowerOfAttorneyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreatePowerOfAttorneyForBatch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreatePowerOfAttorneyForBatch(ByVal message As String, ByVal interfaceID As Integer) As String
            ' The array must list message before interfaceID, matching the method's parameter
            ' order, because values are serialized by position.
            Dim results() As Object = Me.Invoke("CreatePowerOfAttorneyForBatch", New Object() {message, interfaceID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CreatePowerOfAttorneyForBatchAsync(ByVal message As String, ByVal interfaceID As Integer)
            Me.CreatePowerOfAttorneyForBatchAsync(message, interfaceID, Nothing)
        End Sub
        
        Public Overloads Sub CreatePowerOfAttorneyForBatchAsync(ByVal message As String, ByVal interfaceID As Integer, ByVal userState As Object)
            If (Me.CreatePowerOfAttorneyForBatchOperationCompleted Is Nothing) Then
                Me.CreatePowerOfAttorneyForBatchOperationCompleted = AddressOf Me.OnCreatePowerOfAttorneyForBatchOperationCompleted
            End If
            Me.InvokeAsync("CreatePowerOfAttorneyForBatch", New Object() {message, interfaceID}, Me.CreatePowerOfAttorneyForBatchOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreatePowerOfAttorneyForBatchOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreatePowerOfAttorneyForBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreatePowerOfAttorneyForBatchCompleted(Me, New CreatePowerOfAttorneyForBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancellation is matched by the userState given to the asynchronous call, so each call
        ''' that may be cancelled needs its own state object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Counts an address as local only when its host is localhost, in any case, and its port is
        ''' 1024 or higher. A null or empty string counts as not local.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address makes the Uri constructor throw, and the exception
            ' reaches whoever set Url.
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
    Public Class CreatePowerOfAttorneyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' RaiseExceptionIfNecessary throws if the call failed or was cancelled, so check Error and
        ''' Cancelled first when a throw is unwanted.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreatePowerOfAttorneyForBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Handler shape for CreatePowerOfAttorneyCompleted. The sender is the proxy instance that made
    ''' the call.
    ''' </summary>
    Public Delegate Sub CreatePowerOfAttorneyCompletedEventHandler(ByVal sender As Object, ByVal e As CreatePowerOfAttorneyCompletedEventArgs)
    Public Delegate Sub CreatePowerOfAttorneyForBatchCompletedEventHandler(ByVal sender As Object, ByVal e As CreatePowerOfAttorneyForBatchCompletedEventArgs)
End Namespace
