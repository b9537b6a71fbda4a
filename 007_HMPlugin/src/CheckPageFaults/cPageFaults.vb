' Sums the PageFaults counts of every Win32_Process returned by a WMI query, turns the growth
' since the previous call into a per-second rate using CheckSeconds, and grades that rate against
' the warning and error thresholds. Shared fields carry the previous total between calls, so each
' result depends on the call before it.
Imports System.Management
Namespace CheckPageFaults
Public Class cPageFaults

    Const PF_ERROR As Integer = 2
    Const PF_WARNING As Integer = 1
    Const PF_OK As Integer = 0

    Function CheckPageFaults(ByRef Resultdetails As String) As Integer
        Dim result As Integer = 0
        PFValues = 0 : PFValueDifference = 0
        If _VerboseLogging Then Log("Activating WMI")
        Dim ResultObj As System.Management.ManagementObjectCollection = ExecuteWMIQuery("SELECT * FROM Win32_Process")
        If Not ResultObj Is Nothing Then
            Dim Win32_Process As System.Management.ManagementObject
            For Each Win32_Process In ResultObj
                PFValues = PFValues + Convert.ToDouble(Win32_Process.Properties("PageFaults").Value.ToString)
            Next
        End If
        ' Zero means there is no earlier total, as on the first call or after a failed query, so
        ' the rate is reported as zero.
        If LastPFValues = 0 Then
            PFValueDifference = 0
        Else
            ' For example, totals of 1,200,000 and then 1,260,000 with CheckSeconds 600 give
            ' 60,000 / 600 = 100, and Convert.ToInt32 rounds any fraction to the nearest whole
            ' number.
            PFValueDifference = Convert.ToInt32((PFValues - LastPFValues) / CheckSeconds)
        End If
        ' The error threshold is tested first, so a rate over both thresholds reports critical,
        ' and a rate equal to a threshold counts as reaching it.
        If PFValueDifference >= CheckErrorThreshold Then
            Resultdetails = "Page Faults: " & PFValueDifference.ToString & " is greater then Critical Threshold: " & CheckErrorThreshold.ToString
            result = PF_ERROR
        ElseIf PFValueDifference >= CheckWarningThreshold Then
            Resultdetails = "Page Faults: " & PFValueDifference.ToString & " is greater then Warning Threshold: " & CheckWarningThreshold.ToString
            result = PF_WARNING
        Else
            Resultdetails = "Page Faults: " & PFValueDifference.ToString & " is OK "
            result = PF_OK
        End If
        ' The total is saved after grading, so the next call measures its growth from this total.
        LastPFValues = PFValues
        Return result
    End Function



    ' Various Subroutine Below
    Private Function ExecuteWMIQuery(ByVal wmiQuery As String) As System.Management.ManagementObjectCollection
        Dim result As System.Management.ManagementObjectCollection
        Try
            ' Create a query object
            Dim query As New System.Management.ObjectQuery(wmiQuery)
            ' Return a collection of WMI objects
            Dim searcher As New System.Management.ManagementObjectSearcher(query)
            result = searcher.Get
        Catch ex As Exception
            Log(ex.ToString)
            result = Nothing
        End Try
        ExecuteWMIQuery = result
    End Function

End Class
End Namespace
