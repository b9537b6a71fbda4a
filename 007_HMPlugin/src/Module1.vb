Imports System.Xml

''' <summary>
''' The page fault check: its settings under HKLM\SOFTWARE\PelveNia\Check\CheckPageFaults and its
''' check; the members every plug-in has are in Template (012).
''' </summary>
Module Module1
    Public _Name = "CheckPageFaults"
    Friend IconName As String = "HM_Plugin.PageFaults.ico"

    ' Page faults per second at or above which the check warns, and is critical.
    Public CheckWarningThreshold As Double = 45000
    Public CheckErrorThreshold As Double = 55000
    ' Sum of Win32_Process.PageFaults now and at the previous check, and their change per second.
    Public PFValues As Double = 0
    Public LastPFValues As Double = 0
    Public PFValueDifference As Integer = 0

    Friend CheckParameters() As String = {"CheckWarningThreshold", "CheckErrorThreshold"}

    Function Check(ByRef Details As String) As Integer
        Return New CheckPageFaults.cPageFaults().CheckPageFaults(Details)
    End Function

    Function ReadCheckValues(ByVal Key As String) As Boolean
        ReadCheckValues = True
        If Not ReadValue(Key & "CheckWarningThreshold", CheckWarningThreshold) Then CheckWarningThreshold = 45000 : ReadCheckValues = False
        If Not ReadValue(Key & "CheckErrorThreshold", CheckErrorThreshold) Then CheckErrorThreshold = 55000 : ReadCheckValues = False
    End Function

    Sub WriteCheckValues(ByVal Key As String)
        WriteStringValue(Key & "CheckWarningThreshold", CheckWarningThreshold)
        WriteStringValue(Key & "CheckErrorThreshold", CheckErrorThreshold)
    End Sub

    Sub ImportCheckValues(ByVal Doc As XmlDocument)
        CheckWarningThreshold = CDbl(SearchParameter(Doc, "CheckWarningThreshold"))
        CheckErrorThreshold = CDbl(SearchParameter(Doc, "CheckErrorThreshold"))
    End Sub

    Sub ExportCheckValues(ByVal Element As XmlElement)
        CreateAppendElement(Element, "CheckWarningThreshold", CheckWarningThreshold)
        CreateAppendElement(Element, "CheckErrorThreshold", CheckErrorThreshold)
    End Sub

    Function LogFields() As String(,)
        Return {{"PageFaults", "Integer", CStr(PFValueDifference)}}
    End Function

    Public Function GetFieldsList() As String(,)
        'Fields logged to the database: type and name
        Return {{"Integer", "PageFaults"}}
    End Function
End Module
