Imports System.Net
Imports System.Net.NetworkInformation

Namespace ICMP_Packet
    ''' <summary>
    ''' One echo request to HostName: Open resolves the name, Ping sends the request and Close
    ''' frees the sender.
    ''' </summary>
    Public Class CPing
        Public HostName As String
        Private Address As IPAddress
        Private Sender As Ping

        ''' <summary>
        ''' False when the name does not resolve.
        ''' </summary>
        Public Function Open() As Boolean
            Try
                Address = Dns.GetHostAddresses(HostName)(0)
                Sender = New Ping
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Round-trip time in milliseconds, or -1 when no reply came within the timeout.
        ''' </summary>
        Public Function Ping() As Long
            Dim Reply As PingReply = Sender.Send(Address, 1000)
            If Reply.Status = IPStatus.Success Then Return Reply.RoundtripTime
            Return -1
        End Function

        Public Sub Close()
            If Sender IsNot Nothing Then Sender.Dispose()
            Sender = Nothing
        End Sub
    End Class
End Namespace
