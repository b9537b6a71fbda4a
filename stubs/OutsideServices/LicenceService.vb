' Stand-in for the vendor's licence and registration web service (SOAP 1.1, namespace http://tempuri.org/,
' reached at .../WebService/WebService.asmx through the caller's proxy setting). It always refuses: no key and
' no trial are ever issued; the refusal comes back in-band with the "ERROR: " prefix the callers test.
Public Class LicenceService
    Public Shared Function Answer(ByVal soapAction As String, ByRef status As Integer) As String
        Dim method As String = If(soapAction, "").Trim(""""c)
        method = method.Substring(method.LastIndexOf("/"c) + 1)
        Dim result As String
        Select Case method
            Case "HelloWorld"
                result = "Hello World"
            Case "GetKey2"
                result = "ERROR: The licence server issues no key."
            Case "RegisterTrial"
                result = "ERROR: The licence server issues no trial."
            Case Else
                status = 500
                Return Envelope("<soap:Fault><faultcode>soap:Client</faultcode><faultstring>Unknown method " & Web.HttpUtility.HtmlEncode(method) & "</faultstring></soap:Fault>")
        End Select
        Return Envelope("<" & method & "Response xmlns=""http://tempuri.org/""><" & method & "Result>" & result & "</" & method & "Result></" & method & "Response>")
    End Function

    Private Shared Function Envelope(ByVal body As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" & body & "</soap:Body></soap:Envelope>"
    End Function
End Class
