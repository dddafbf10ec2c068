' Calls two remote SOAP fee calculations, CalcMotionFee and CalcOpenCaseFee, each taking a request
' string and returning a reply string. Each can run as a blocking call or as an asynchronous call
' whose completion raises its own event with its own argument type. The constructor reads the
' endpoint from application settings and turns on default credentials for localhost endpoints on
' port 1024 or above. A flag shared by the constructor and the shadowed Url and
' UseDefaultCredentials properties lets a later Url change undo that automatic choice but never a
' caller's choice.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CalleRa.Financial
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FinancialSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class FinancialSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One callback per operation, each built on that operation's first async call and reused
        ''' afterwards, so completions route to the matching handler and event.
        ''' </summary>
        Private CalcMotionFeeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalcOpenCaseFeeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller assigns UseDefaultCredentials or the start URL is not local; only
        ''' while False may the Url setter switch credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url property below, so its credential check also runs
            ' during construction.
            Me.Url = My.MySettings.Default.CalleRa_Financial_FinancialSI
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Undoes the True that the shadowed UseDefaultCredentials setter just stored, so
                ' the credentials count as automatic; swapping these two lines would leave them
                ' permanently explicit.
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
                ' All three conditions are needed: the old URL was local, the credentials were
                ' never set by a caller, and the new URL is not local; for example, localhost:5000
                ' to a remote host turns them off.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Uses the base property so the flag stays False.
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
        
        '''<remarks/>
        Public Event CalcMotionFeeCompleted As CalcMotionFeeCompletedEventHandler
        
        '''<remarks/>
        Public Event CalcOpenCaseFeeCompleted As CalcOpenCaseFeeCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CalcMotionFee", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalcMotionFee(ByVal requestXML As String) As String
            ' The operation name selects the SOAP method described by the attribute above;
            ' requestXML travels as its single parameter, and the first reply element is cast to
            ' String.
            Dim results() As Object = Me.Invoke("CalcMotionFee", New Object() {requestXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalcMotionFeeAsync(ByVal requestXML As String)
            Me.CalcMotionFeeAsync(requestXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalcMotionFeeAsync(ByVal requestXML As String, ByVal userState As Object)
            ' Lazily binds the completion handler once per instance; later calls reuse the same
            ' delegate.
            If (Me.CalcMotionFeeOperationCompleted Is Nothing) Then
                Me.CalcMotionFeeOperationCompleted = AddressOf Me.OnCalcMotionFeeOperationCompleted
            End If
            Me.InvokeAsync("CalcMotionFee", New Object() {requestXML}, Me.CalcMotionFeeOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalcMotionFeeOperationCompleted(ByVal arg As Object)
            ' The event's hidden backing field is Nothing when no handler is attached, and then
            ' the completed call is ignored.
            If (Not (Me.CalcMotionFeeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Result on these arguments re-throws invokeArgs.Error, or reports cancellation,
                ' before it hands back the reply.
                RaiseEvent CalcMotionFeeCompleted(Me, New CalcMotionFeeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CalcOpenCaseFee", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalcOpenCaseFee(ByVal requestXML As String) As String
            ' Same request and reply shape as CalcMotionFee; only the SOAP operation name differs.
            Dim results() As Object = Me.Invoke("CalcOpenCaseFee", New Object() {requestXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalcOpenCaseFeeAsync(ByVal requestXML As String)
            Me.CalcOpenCaseFeeAsync(requestXML, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalcOpenCaseFeeAsync(ByVal requestXML As String, ByVal userState As Object)
            If (Me.CalcOpenCaseFeeOperationCompleted Is Nothing) Then
                Me.CalcOpenCaseFeeOperationCompleted = AddressOf Me.OnCalcOpenCaseFeeOperationCompleted
            End If
            Me.InvokeAsync("CalcOpenCaseFee", New Object() {requestXML}, Me.CalcOpenCaseFeeOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalcOpenCaseFeeOperationCompleted(ByVal arg As Object)
            ' Mirrors the motion-fee handler: with no handler attached, the open-case result is
            ' discarded.
            If (Not (Me.CalcOpenCaseFeeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalcOpenCaseFeeCompleted(Me, New CalcOpenCaseFeeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base cancel, which finds the pending call by its userState, so calls
            ' started without a state object cannot be told apart here.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Throws UriFormatException for a relative or malformed URL, which would also abort
            ' the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CalcMotionFeeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading Result on a failed or cancelled call throws instead of returning
                ' Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CalcOpenCaseFeeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers receive the FinancialSI instance as sender, and reading e.Result from a failed call
    ''' re-throws its error.
    ''' </summary>
    Public Delegate Sub CalcMotionFeeCompletedEventHandler(ByVal sender As Object, ByVal e As CalcMotionFeeCompletedEventArgs)
    Public Delegate Sub CalcOpenCaseFeeCompletedEventHandler(ByVal sender As Object, ByVal e As CalcOpenCaseFeeCompletedEventArgs)
End Namespace
