' Calls a remote SOAP web service that records per-host check results, asset and action data,
' configuration details and notes, and returns stored data or a validity flag. Each remote
' operation has a blocking method and a Begin/End pair. All of them pass a positional argument
' array to the base class Invoke, BeginInvoke or EndInvoke, which serialize the call from the
' attribute on the blocking method of that name. The only state is the endpoint Url set by the
' constructor, and every request goes through the GetWebRequest override. A Begin call is finished
' by the matching End call, given the IAsyncResult it returned.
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
    ''' The binding name and namespace here are the ones the operation attributes below repeat as
    ''' request and response namespaces; the base protocol class reads all of them through
    ''' reflection when it serializes each call.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The server name is inserted verbatim between the http scheme and the
        ''' /HMLogger/Service.asmx path, so it may carry a port, as in name:8080; a Nothing or empty
        ''' name leaves the host part empty, because string concatenation treats Nothing as empty
        ''' text.
        ''' </summary>
        Public Sub New(ByVal ServerName As String)
            MyBase.New
            Dim urlSetting As String = ("http://" _
                        + (ServerName + "/HMLogger/Service.asmx"))
            If (Not (urlSetting) Is Nothing) Then
                Me.Url = (urlSetting + "")
            Else
                Me.Url = "http://localhost/Hmweb2k5/HMLogger/Service.asmx"
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length array, meaning the operation takes no parameters;
            ' Invoke returns the return value in slot 0 of the results array, and when the reply
            ' carries none the CType yields Nothing.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking: callback runs when the response arrives, and
        ''' asyncState comes back through the IAsyncResult, which must then be handed to
        ''' EndHelloWorld to get the string or have any failure rethrown.
        ''' </summary>
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke blocks until the request has completed if it has not yet, then returns a
        ''' results array shaped like the one from Invoke.
        ''' </summary>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Log", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Log(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues As System.Data.DataSet) As String
            ' Element order must follow the parameter order of Log, since Invoke maps array
            ' elements to the serialized parameters by position; the DataSet is written as XML
            ' together with its schema, and Result travels as an integer.
            Dim results() As Object = Me.Invoke("Log", New Object() {Hostname, CheckName, Result, MessageString, LogValues})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The operation name string must stay equal to the attributed blocking method's name,
            ' because BeginInvoke finds the SOAP metadata through that method; renaming one
            ' without the other breaks the asynchronous call.
            Return Me.BeginInvoke("Log", New Object() {Hostname, CheckName, Result, MessageString, LogValues}, callback, asyncState)
        End Function
        
        Public Function EndLog(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LastCheckLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LastCheckLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As String, ByVal LastCheck As String) As String
            ' Unlike Log, every value here, including Result and LastCheck, travels as text, so
            ' any formatting of them is up to the caller.
            Dim results() As Object = Me.Invoke("LastCheckLog", New Object() {Hostname, CheckName, Result, LastCheck})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginLastCheckLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As String, ByVal LastCheck As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LastCheckLog", New Object() {Hostname, CheckName, Result, LastCheck}, callback, asyncState)
        End Function
        
        Public Function EndLastCheckLog(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConfigGroupLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConfigGroupLog(ByVal Hostname As String, ByVal WorkGroup As String, ByVal OSName As String, ByVal HMClientVersion As String, ByVal OSSerialNo As String) As String
            ' All five values are strings placed by position; swapping two arguments still
            ' compiles but sends each value under the other's element name.
            Dim results() As Object = Me.Invoke("ConfigGroupLog", New Object() {Hostname, WorkGroup, OSName, HMClientVersion, OSSerialNo})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginConfigGroupLog(ByVal Hostname As String, ByVal WorkGroup As String, ByVal OSName As String, ByVal HMClientVersion As String, ByVal OSSerialNo As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ConfigGroupLog", New Object() {Hostname, WorkGroup, OSName, HMClientVersion, OSSerialNo}, callback, asyncState)
        End Function
        
        Public Function EndConfigGroupLog(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LogAssets", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LogAssets(ByVal Hostname As String, ByVal CheckName As String, ByVal AssetsData As System.Data.DataSet) As String
            ' AssetsData is serialized as a complete DataSet with its schema, the same way
            ' LogValues is in Log.
            Dim results() As Object = Me.Invoke("LogAssets", New Object() {Hostname, CheckName, AssetsData})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginLogAssets(ByVal Hostname As String, ByVal CheckName As String, ByVal AssetsData As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LogAssets", New Object() {Hostname, CheckName, AssetsData}, callback, asyncState)
        End Function
        
        Public Function EndLogAssets(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetData(ByVal Hostname As String, ByVal CheckName As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetData", New Object() {Hostname, CheckName})
            ' The reply is deserialized back into a DataSet; if the response carries no value, the
            ' cast gives Nothing, so callers should check for it before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BeginGetData(ByVal Hostname As String, ByVal CheckName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetData", New Object() {Hostname, CheckName}, callback, asyncState)
        End Function
        
        Public Function EndGetData(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LogActionResult", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LogActionResult(ByVal Hostname As String, ByVal CheckName As String, ByVal ActionResultData As System.Data.DataSet) As String
            ' Same shape as LogAssets: host, check name and a DataSet go out, and the service's
            ' text reply comes back.
            Dim results() As Object = Me.Invoke("LogActionResult", New Object() {Hostname, CheckName, ActionResultData})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginLogActionResult(ByVal Hostname As String, ByVal CheckName As String, ByVal ActionResultData As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LogActionResult", New Object() {Hostname, CheckName, ActionResultData}, callback, asyncState)
        End Function
        
        Public Function EndLogActionResult(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsValid(ByVal Hostname As String) As Boolean
            Dim results() As Object = Me.Invoke("IsValid", New Object() {Hostname})
            ' With Option Strict Off this CType converts the boxed reply to Boolean; a missing
            ' value (Nothing) converts to False rather than throwing.
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginIsValid(ByVal Hostname As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("IsValid", New Object() {Hostname}, callback, asyncState)
        End Function
        
        Public Function EndIsValid(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NewTroubleTicket", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NewTroubleTicket(ByVal Hostname As String, ByVal Notes As String) As String
            ' Both values are plain strings, and the returned string is whatever text the service
            ' sends back for this call.
            Dim results() As Object = Me.Invoke("NewTroubleTicket", New Object() {Hostname, Notes})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginNewTroubleTicket(ByVal Hostname As String, ByVal Notes As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("NewTroubleTicket", New Object() {Hostname, Notes}, callback, asyncState)
        End Function
        
        Public Function EndNewTroubleTicket(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Importparameter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Importparameter(ByVal HostName As String, ByVal CheckName As String, ByVal xNode As System.Xml.XmlNode) As String
            ' The XmlNode is written into the request as literal XML under the xNode element, so
            ' markup inside it arrives as XML rather than as escaped text.
            Dim results() As Object = Me.Invoke("Importparameter", New Object() {HostName, CheckName, xNode})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginImportparameter(ByVal HostName As String, ByVal CheckName As String, ByVal xNode As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Importparameter", New Object() {HostName, CheckName, xNode}, callback, asyncState)
        End Function
        
        Public Function EndImportparameter(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Every blocking and asynchronous call obtains its HTTP request here, so these settings
        ''' apply to all operations of this client.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.HttpWebRequest = CType(MyBase.GetWebRequest(uri),System.Net.HttpWebRequest)
            ' With keep-alive off and the protocol forced to HTTP/1.0, each SOAP call opens and
            ' closes its own connection instead of reusing a pooled one.
            request.KeepAlive = false
            request.ProtocolVersion = System.Net.HttpVersion.Version10
            Return request
        End Function
    End Class
    
End Namespace
