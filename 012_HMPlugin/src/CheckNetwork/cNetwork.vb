' Measures network throughput by reading the WMI raw TCP/IP interface counters twice, about one
' second apart, and turning the differences into per-second rates. CheckNetworkNow creates a
' private Network helper and calls its blocking Calculate. It then reads the helper's rate
' properties and compares the MB/s figure with the caller's threshold. Any exception is logged,
' and the function still returns "OK" because that value is assigned before any work starts.
Imports System
Imports System.Management
Imports System.Threading
Imports System.Windows.Forms

Namespace CheckNetwork
Public Class cNetwork

    Const NETWORK_ERROR = 2
    Const NETWORK_WARNING = 1
    Const NETWORK_OK = 0

    ''' <summary>
    ''' Returns "OK" unless the rounded MB/s rate is strictly above the rounded threshold, in which
    ''' case it returns a CRLF-separated report; for example threshold 5 and speed 5.4 round to 5
    ''' and 5, so the result is "OK".
    ''' </summary>
    Public Function CheckNetworkNow(ByVal CheckThreshold As Double) As String
        Dim pippo As Network

        Try
            Dim mess As String
            CheckNetworkNow = "OK"
            pippo = New Network
            pippo.Calculate()
            ' Converting the Double to Long rounds to the nearest whole number, so any rate below
            ' 0.5 MB/s counts as 0.
            MediumMBPerSec = CType(pippo.SpeedInMB, Long)
            If CType(MediumMBPerSec, Integer) > CType(CheckThreshold, Integer) Then
                mess = "Received KB/Sec: " & pippo.Received.ToString & vbCrLf
                mess = mess & "Sent KB/Sec: " & pippo.Sent.ToString & vbCrLf
                mess = mess & "Total KB/Sec: " & pippo.Total.ToString & vbCrLf
                mess = mess & "MB/Sec: " & MediumMBPerSec.ToString & vbCrLf
                CheckNetworkNow = mess
            End If
        Catch ex As Exception
            Log(ex.ToString())
        Finally
            pippo = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Holds byte-per-second rates from the last Calculate call; the properties rescale them on
    ''' each read.
    ''' </summary>
    Private Class Network

        Private m_TotalSent As Double
        Private m_TotalReceived As Double
        Private m_Total As Double
        Private m_TotalSpeedInMB As Double
        ReadOnly Property Sent() As Double
            Get
                ' Converts bytes/s to KB/s rounded to two decimals; FormatNumber yields a string
                ' that is converted back to Double, e.g. 1536 bytes/s gives 1.5.
                Return FormatNumber(m_TotalSent / 1024, 2)
            End Get
        End Property

        ReadOnly Property Received() As Double
            Get
                Return FormatNumber(m_TotalReceived / 1024, 2)
            End Get
        End Property

        ReadOnly Property Total() As Double
            Get
                Return FormatNumber(m_Total / 1024, 2)
            End Get
        End Property

        ReadOnly Property SpeedInMB() As Double
            Get
                ' Divides by 1,048,576, so 3,145,728 bytes/s reads as 3.00 MB/s.
                Return FormatNumber(m_Total / (1024 ^ 2), 2)
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the query fails; iterating that result in Calculate then throws,
        ''' and CheckNetworkNow's handler catches the exception.
        ''' </summary>
        Private Function ExecuteWMIQuery(ByVal wmiQuery As String) As ManagementObjectCollection
            Try
                Dim mos As New ManagementObjectSearcher("root/CIMV2", wmiQuery)
                Return mos.Get()
            Catch ex As Exception
                Log(ex.ToString())
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Rate = counter delta / (timestamp delta / Frequency_PerfTime); e.g. totals of 10,000,000
        ''' then 12,000,000 bytes with a 10,000,000-tick gap at 10,000,000 ticks/s give 2,000,000
        ''' bytes/s.
        ''' </summary>
        Sub Calculate()
            Dim moc As ManagementObjectCollection
            Dim mo As ManagementObject
            Dim TempReceived As Double = 0
            Dim TempSent As Double = 0
            Dim Temptotal As Double = 0

            Dim TempReceived_1 As Double
            Dim TempSent_1 As Double
            Dim Temptotal_1 As Double

            Dim Frequency_PerfTime As Double
            Dim Timestamp_PerfTime As Double

            Dim Timestamp_PerfTime_1 As Double

            TempReceived_1 = 0
            TempSent_1 = 0
            Timestamp_PerfTime = 0
            Temptotal_1 = 0
            Timestamp_PerfTime_1 = 0

            Dim query As Object = "SELECT * " & _
               "FROM Win32_PerfRawData_Tcpip_NetworkInterface"
            moc = ExecuteWMIQuery(query)

            For Each mo In moc
                ' Only an interface whose name matches this exact string is excluded; every other
                ' instance adds to the sums.
                If mo("Name").ToString <> "MS TCP Loopback interface" Then
                    TempSent += CType(mo("BytesSentPersec").ToString, Double)
                    TempReceived += CType(mo("BytesReceivedPersec").ToString, Double)
                    Temptotal += CType(mo("BytesTotalPersec").ToString, Double)

                    ' Each pass keeps the frequency and timestamp of the last matching instance
                    ' only, so the elapsed time is taken from that instance.
                    Frequency_PerfTime = CType(mo("Frequency_PerfTime").ToString, Double)
                    Timestamp_PerfTime = CType(mo("Timestamp_PerfTime").ToString, Double)

                End If
            Next

            ' The sleep only spaces the samples; the elapsed time comes from the counter
            ' timestamps, so an inexact sleep does not skew the rate.
            Thread.Sleep(1000)
            moc = ExecuteWMIQuery(query)

            For Each mo In moc
                If mo("Name").ToString <> "MS TCP Loopback interface" Then
                    TempSent_1 += CType(mo("BytesSentPersec").ToString, Double)
                    TempReceived_1 += CType(mo("BytesReceivedPersec").ToString, Double)
                    Temptotal_1 += CType(mo("BytesTotalPersec").ToString, Double)

                    Frequency_PerfTime = CType(mo("Frequency_PerfTime").ToString, Double)
                    Timestamp_PerfTime_1 = CType(mo("Timestamp_PerfTime").ToString, Double)
                End If
            Next

            m_TotalSent = (TempSent_1 - TempSent) / ((Timestamp_PerfTime_1 - Timestamp_PerfTime) / Frequency_PerfTime)
            m_TotalReceived = (TempReceived_1 - TempReceived) / ((Timestamp_PerfTime_1 - Timestamp_PerfTime) / Frequency_PerfTime)
            m_Total = (Temptotal_1 - Temptotal) / ((Timestamp_PerfTime_1 - Timestamp_PerfTime) / Frequency_PerfTime)
        End Sub

    End Class

End Class
End Namespace
