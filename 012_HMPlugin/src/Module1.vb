Imports System.Xml

''' <summary>
''' The network traffic check: its settings under HKLM\SOFTWARE\PelveNia\Check\CheckNetwork and its
''' check; the members every plug-in has are in Template.
''' </summary>
Module Module1
    Public _Name = "CheckNetwork"
    Friend IconName As String = "HM_Plugin.Network.ico"

    ' "Simple", "Medium" or "Accurate", as chosen in the dialog and on the site.
    Public CheckType As String = "Medium"
    ' MB per second of all interfaces above which the check is critical.
    Public CheckThreshold As Double = 5
    ' The rate measured by the last check, set by cNetwork.
    Public MediumMBPerSec As Long

    Friend CheckParameters() As String = {"CheckType", "CheckThreshold"}

    ''' <summary>
    ''' cNetwork answers "OK", or the measured rates when they are over the threshold (critical).
    ''' </summary>
    Function Check(ByRef Details As String) As Integer
        Details = New CheckNetwork.cNetwork().CheckNetworkNow(CheckThreshold)
        Return IIf(Details = "OK", 0, 2)
    End Function

    Function ReadCheckValues(ByVal Key As String) As Boolean
        ReadCheckValues = True
        If Not ReadValue(Key & "CheckType", CheckType) Then CheckType = "Medium" : ReadCheckValues = False
        If Not ReadValue(Key & "CheckThreshold", CheckThreshold) Then CheckThreshold = 5 : ReadCheckValues = False
    End Function

    Sub WriteCheckValues(ByVal Key As String)
        WriteStringValue(Key & "CheckType", CheckType)
        WriteStringValue(Key & "CheckThreshold", CheckThreshold)
    End Sub

    Sub ImportCheckValues(ByVal Doc As XmlDocument)
        CheckType = SearchParameter(Doc, "CheckType")
        CheckThreshold = CDbl(SearchParameter(Doc, "CheckThreshold"))
    End Sub

    Sub ExportCheckValues(ByVal Element As XmlElement)
        CreateAppendElement(Element, "CheckType", CheckType)
        CreateAppendElement(Element, "CheckThreshold", CheckThreshold)
    End Sub

    Function LogFields() As String(,)
        Return {{"MediumMBPerSec", "Integer", CStr(MediumMBPerSec)}}
    End Function

    Public Function GetFieldsList() As String(,)
        'Fields logged to the database: type and name
        Return {{"Integer", "MediumMBPerSec"}}
    End Function
End Module
