Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CalleRa.CaseParties
    
    ''' <summary>
    ''' A synchronous SOAP client for one operation that sends a string and returns a string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CasePartiesSISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class CasePartiesSI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Each new instance reads its endpoint from application settings, so changing Url
            ' afterwards redirects only that instance.
            Me.Url = My.MySettings.Default.CalleRa_CaseParties_CasePartiesSI
        End Sub
        
        ''' <summary>
        ''' In the wrapped literal style, the request element is named after the operation and
        ''' carries message as its only child.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCaseParties", ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped, RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function GetCaseParties(ByVal message As String) As String
            ' Invoke blocks until the reply arrives. Element 0 of the result array holds the
            ' returned string, and a SOAP fault is raised as a SoapException.
            Dim results() As Object = Me.Invoke("GetCaseParties", New Object() {message})
            Return CType(results(0),String)
        End Function
    End Class
End Namespace
