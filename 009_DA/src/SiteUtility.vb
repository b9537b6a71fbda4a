' Provides shared helpers: one removes hyphens from a string before comparison, and the other
' returns a fixed web service address.
Imports Microsoft.VisualBasic

Public Class SiteUtility
    Public Sub New()
    End Sub

    Public Shared Function ReplaceSpecialChar(ByVal value As String) As String
        Return value.Replace("-", "")
    End Function

    Public Shared ReadOnly Property HMSiteURL()
        Get
            Return "http://www.vendor.example/WebService/WebService.asmx"
        End Get
    End Property
End Class
