''' <summary>
''' Host name and registration helpers shared by the service and the console.
''' </summary>
Public Class clsGeneric

    ''' <summary>
    ''' Same normalisation as the site's SiteUtility, so both sides compare the same text.
    ''' </summary>
    Public Shared Function ReplaceSpecialChar(ByVal value As String) As String
        Return value.Replace("-", "")
    End Function

    Public Shared ReadOnly Property HMSiteURL() As String
        Get
            Return "http://www.vendor.example/WebService/WebService.asmx"
        End Get
    End Property

    ''' <summary>
    ''' Stores the name this client reports under HKLM\SOFTWARE\PelveNia\HostName: the import
    ''' configuration's alias when one is set, else its prefix followed by the machine name.
    ''' </summary>
    Public Shared Sub SetHostnameParameter()
        Dim HostNameAlias As String = ""
        Dim HostNamePrefix As String = ""
        RegistryFunctions.ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\ImportConfiguration\HostNameAlias", HostNameAlias)
        RegistryFunctions.ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\ImportConfiguration\HostNamePrefix", HostNamePrefix)
        If HostNameAlias.Trim <> "" Then
            RegistryFunctions.WriteStringValue("HKLM\SOFTWARE\PelveNia\HostName", HostNameAlias.Trim)
        Else
            RegistryFunctions.WriteStringValue("HKLM\SOFTWARE\PelveNia\HostName", HostNamePrefix.Trim & System.Environment.MachineName)
        End If
    End Sub

    ''' <summary>
    ''' The stored host name, or the machine name when none is stored.
    ''' </summary>
    Public Shared Function ReadHostName() As String
        Dim HostName As String = ""
        If Not RegistryFunctions.ReadValue("HKLM\SOFTWARE\PelveNia\HostName", HostName) OrElse HostName = "" Then
            HostName = System.Environment.MachineName
        End If
        Return HostName
    End Function

End Class
