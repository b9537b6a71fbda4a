' Stands in for the GsmLink GSM modem library named by 013's Imports GsmLink; nothing calls the
' device (SMS goes through the HTTP gateway), so the type is only declared.
Namespace Global.GsmLink
    Public Class GsmDevice
    End Class
End Namespace
