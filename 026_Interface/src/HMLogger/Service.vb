' Acts as a client proxy for a remote SOAP logging service. Each public function packs its
' arguments into an object array in the service's parameter order. It passes that array, with the
' operation name, to the inherited SoapHttpClientProtocol, which serializes the request, posts it
' to Url and returns the reply parts with the return value at index 0. Each operation comes as a
' blocking call plus a Begin/End pair, and End must receive the IAsyncResult returned by the
' matching Begin. The constructor sets Url once from a server name, and GetWebRequest shapes the
' HTTP request that the base class creates for every call.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace HMLogger

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members. The binding name ties every
    ''' SoapDocumentMethod attribute below to one SOAP binding of the service.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Builds the endpoint from ServerName alone, so the service must be published under the
        ''' fixed HMLogger/Service.asmx path on that host. ServerName may carry a port, as in
        ''' "srv01:8080".
        ''' </summary>
        Public Sub New(ByVal ServerName As String)
            MyBase.New()
            ' VB's + on two Strings concatenates and treats Nothing as an empty string. A
            ' ServerName of "srv01:8080" yields that host and port followed by the fixed path, and
            ' Nothing yields a URL with an empty host.
            Dim urlSetting As String = "http://" + ServerName + "/HMLogger/Service.asmx"
            If (Not (urlSetting) Is Nothing) Then
                Me.Url = (urlSetting + "")
            Else
                Me.Url = "http://localhost/Hmweb2k5/HMLogger/Service.asmx"
            End If
        End Sub

        ''' <summary>
        ''' The wrapped literal style wraps the arguments in an element named after the operation,
        ''' with one child element per parameter name. Renaming a VB parameter therefore changes the
        ''' XML that is sent and can break the contract with the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length array, since the upper bound is -1, and matches
            ' an operation that takes no arguments. Invoke finds this method's SOAP attribute by
            ' the name "HelloWorld", so that string must match the function name.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' A SOAP fault from the server is raised by Invoke as a SoapException before this cast
            ' runs.
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Starts the same request without blocking. The callback runs when the reply arrives, and
        ''' asyncState is handed back through the IAsyncResult.
        ''' </summary>
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Blocks until the call started by BeginHelloWorld finishes. Any fault or transport error
        ''' from that call is raised here rather than in Begin.
        ''' </summary>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Log", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function Log(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues As System.Data.DataSet) As String
            ' Invoke maps array items to parameters by position, so this order must match the
            ' parameter list above. The DataSet is written into the request as XML together with
            ' its schema.
            Dim results() As Object = Me.Invoke("Log", New Object() {Hostname, CheckName, Result, MessageString, LogValues})
            Return CType(results(0), String)
        End Function

        Public Function BeginLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Uses the same argument order as Log. Passing the IAsyncResult from this call to
            ' EndLog yields Log's string reply.
            Return Me.BeginInvoke("Log", New Object() {Hostname, CheckName, Result, MessageString, LogValues}, callback, asyncState)
        End Function

        Public Function EndLog(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LastCheckLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function LastCheckLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As String, ByVal LastCheck As String) As String
            Dim results() As Object = Me.Invoke("LastCheckLog", New Object() {Hostname, CheckName, Result, LastCheck})
            Return CType(results(0), String)
        End Function

        Public Function BeginLastCheckLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As String, ByVal LastCheck As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LastCheckLog", New Object() {Hostname, CheckName, Result, LastCheck}, callback, asyncState)
        End Function

        Public Function EndLastCheckLog(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' All five values travel as plain strings in a single request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConfigGroupLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ConfigGroupLog(ByVal Hostname As String, ByVal WorkGroup As String, ByVal OSName As String, ByVal HMClientVersion As String, ByVal OSSerialNo As String) As String
            Dim results() As Object = Me.Invoke("ConfigGroupLog", New Object() {Hostname, WorkGroup, OSName, HMClientVersion, OSSerialNo})
            Return CType(results(0), String)
        End Function

        Public Function BeginConfigGroupLog(ByVal Hostname As String, ByVal WorkGroup As String, ByVal OSName As String, ByVal HMClientVersion As String, ByVal OSSerialNo As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ConfigGroupLog", New Object() {Hostname, WorkGroup, OSName, HMClientVersion, OSSerialNo}, callback, asyncState)
        End Function

        Public Function EndConfigGroupLog(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LogAssets", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function LogAssets(ByVal Hostname As String, ByVal CheckName As String, ByVal AssetsData As System.Data.DataSet) As String
            ' AssetsData is serialized as XML, so large tables make the request grow accordingly.
            Dim results() As Object = Me.Invoke("LogAssets", New Object() {Hostname, CheckName, AssetsData})
            Return CType(results(0), String)
        End Function

        Public Function BeginLogAssets(ByVal Hostname As String, ByVal CheckName As String, ByVal AssetsData As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LogAssets", New Object() {Hostname, CheckName, AssetsData}, callback, asyncState)
        End Function

        Public Function EndLogAssets(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetData(ByVal Hostname As String, ByVal CheckName As String) As System.Data.DataSet
            ' The reply's DataSet is rebuilt from the XML in the response, and the cast only
            ' retypes the deserialized object.
            Dim results() As Object = Me.Invoke("GetData", New Object() {Hostname, CheckName})
            Return CType(results(0), System.Data.DataSet)
        End Function

        Public Function BeginGetData(ByVal Hostname As String, ByVal CheckName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetData", New Object() {Hostname, CheckName}, callback, asyncState)
        End Function

        Public Function EndGetData(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), System.Data.DataSet)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LogActionResult", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function LogActionResult(ByVal Hostname As String, ByVal CheckName As String, ByVal ActionResultData As System.Data.DataSet) As String
            ' Takes the same shape as LogAssets, differing only in the operation name and the
            ' element name of the DataSet parameter.
            Dim results() As Object = Me.Invoke("LogActionResult", New Object() {Hostname, CheckName, ActionResultData})
            Return CType(results(0), String)
        End Function

        Public Function BeginLogActionResult(ByVal Hostname As String, ByVal CheckName As String, ByVal ActionResultData As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LogActionResult", New Object() {Hostname, CheckName, ActionResultData}, callback, asyncState)
        End Function

        Public Function EndLogActionResult(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function IsValid(ByVal Hostname As String) As Boolean
            ' The server's boolean reply is deserialized as a Boolean, so CType here only unboxes
            ' it.
            Dim results() As Object = Me.Invoke("IsValid", New Object() {Hostname})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginIsValid(ByVal Hostname As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("IsValid", New Object() {Hostname}, callback, asyncState)
        End Function

        Public Function EndIsValid(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NewTroubleTicket", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function NewTroubleTicket(ByVal Hostname As String, ByVal Notes As String) As String
            ' Sends the host name and free-text notes, and returns whatever string the server
            ' replies with.
            Dim results() As Object = Me.Invoke("NewTroubleTicket", New Object() {Hostname, Notes})
            Return CType(results(0), String)
        End Function

        Public Function BeginNewTroubleTicket(ByVal Hostname As String, ByVal Notes As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("NewTroubleTicket", New Object() {Hostname, Notes}, callback, asyncState)
        End Function

        Public Function EndNewTroubleTicket(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Importparameter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function Importparameter(ByVal HostName As String, ByVal CheckName As String, ByVal xNode As System.Xml.XmlNode) As String
            ' The XmlNode is embedded as literal XML inside the request element, so its content
            ' reaches the server as markup rather than as escaped text.
            Dim results() As Object = Me.Invoke("Importparameter", New Object() {HostName, CheckName, xNode})
            Return CType(results(0), String)
        End Function

        Public Function BeginImportparameter(ByVal HostName As String, ByVal CheckName As String, ByVal xNode As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Passing the IAsyncResult from this call to EndImportparameter yields the same string
            ' reply as the blocking call.
            Return Me.BeginInvoke("Importparameter", New Object() {HostName, CheckName, xNode}, callback, asyncState)
        End Function

        Public Function EndImportparameter(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Called by the base class for every request, whether it is blocking or started through a
        ''' Begin method.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            ' DirectCast succeeds only for http or https URLs. Any other scheme in Url makes every
            ' call fail with InvalidCastException.
            Dim request As System.Net.HttpWebRequest = DirectCast(MyBase.GetWebRequest(uri), System.Net.HttpWebRequest)
            ' Closes the connection after each reply instead of reusing it, so each call opens a
            ' fresh TCP connection to the server.
            request.KeepAlive = False
            ' HTTP/1.0 keeps HttpWebRequest from sending an Expect: 100-continue header, so the
            ' request body goes out without waiting for an interim reply from the server.
            request.ProtocolVersion = System.Net.HttpVersion.Version10
            Return request
        End Function
    End Class
End Namespace
