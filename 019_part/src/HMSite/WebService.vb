Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace HMSite

    ''' <summary>
    ''' The site's client proxy for the vendor's registration service (GetKey2, RegisterTrial), as
    ''' SiteConfiguration calls it; the caller sets Url (SiteUtility.HMSiteURL) and the proxy.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"), _
     WebServiceBindingAttribute(Name:="WebServiceSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class WebService
        Inherits SoapHttpClientProtocol

        <SoapDocumentMethodAttribute("http://tempuri.org/GetKey2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetKey2(ByVal CompanyName As String, ByVal Email As String, ByVal Key1 As String, ByVal HDid As String) As String
            Return CType(Me.Invoke("GetKey2", New Object() {CompanyName, Email, Key1, HDid})(0), String)
        End Function

        <SoapDocumentMethodAttribute("http://tempuri.org/RegisterTrial", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function RegisterTrial(ByVal CompanyName As String, ByVal Email As String, ByVal HDid As String) As String
            Return CType(Me.Invoke("RegisterTrial", New Object() {CompanyName, Email, HDid})(0), String)
        End Function
    End Class
End Namespace
