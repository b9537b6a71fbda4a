' Acts as a client proxy for a second SOAP service that has a fixed endpoint. It offers a
' HelloWorld call and GetKey2, which sends four strings and returns one string. Each call passes
' its operation name and arguments to the inherited SOAP client, and the reply value is read from
' index 0. Every request passes through the same GetWebRequest override as the logging proxy.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace HMSite

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebServiceSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class WebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Unlike the logging proxy, the endpoint is hard-coded. Callers can still point the proxy
        ''' elsewhere by setting Url after construction.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = "http://www.vendor.example/WebService/WebService.asmx"
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function HelloWorld() As String
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0), String)
        End Function

        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetKey2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetKey2(ByVal CompanyName As String, ByVal Email As String, ByVal Key1 As String, ByVal HDid As String) As String
            ' The array order must match the parameter list, because Invoke binds arguments by
            ' position.
            Dim results() As Object = Me.Invoke("GetKey2", New Object() {CompanyName, Email, Key1, HDid})
            Return CType(results(0), String)
        End Function

        Public Function BeginGetKey2(ByVal CompanyName As String, ByVal Email As String, ByVal Key1 As String, ByVal HDid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetKey2", New Object() {CompanyName, Email, Key1, HDid}, callback, asyncState)
        End Function

        Public Function EndGetKey2(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Applies per-request settings to each HTTP request the base class builds.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.HttpWebRequest = DirectCast(MyBase.GetWebRequest(uri), System.Net.HttpWebRequest)
            ' Disables connection reuse, so each call opens its own connection.
            request.KeepAlive = False
            ' HTTP/1.0 prevents the Expect: 100-continue handshake before the request body is
            ' sent.
            request.ProtocolVersion = System.Net.HttpVersion.Version10
            Return request
        End Function
    End Class
End Namespace
