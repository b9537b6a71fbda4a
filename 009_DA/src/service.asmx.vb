' Exposes logging, data retrieval, license checking, ticket creation and parameter import as ASMX
' web methods. Six methods hand their arguments straight to one DBLog.Universal instance held by
' the service object and return its result unchanged. IsValid, NewTroubleTicket and
' Importparameter instead build a clsLiceance, TroubleTicket or clsImportParameters. They turn its
' outcome into a Boolean or a "Success"/"Fail" string.
Imports System.Web.Services
Imports System.Web.Services.Protocols

<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Service
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Created with each Service object and shared by Log, LastCheckLog, ConfigGroupLog, LogAssets,
    ''' GetData and LogActionResult.
    ''' </summary>
    Dim objUniversal As New DBLog.Universal()
    <WebMethod()> _
    Public Function HelloWorld() As String
        Return "Hello World"
    End Function

    <WebMethod()> _
    Public Function Log(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues As DataSet) As String

        Return objUniversal.Log(Hostname, CheckName, Result, MessageString, LogValues)

    End Function

    <WebMethod()> _
    Public Function LastCheckLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As String, ByVal LastCheck As String) As String
        Return objUniversal.LastCheckLog(Hostname, CheckName, Result, LastCheck)
    End Function

    <WebMethod()> _
    Public Function ConfigGroupLog(ByVal Hostname As String, ByVal WorkGroup As String, ByVal OSName As String, ByVal HMClientVersion As String, ByVal OSSerialNo As String) As String
        Return objUniversal.ConfigGroupLog(Hostname, WorkGroup, OSName, HMClientVersion, OSSerialNo)
    End Function

    <WebMethod()> _
    Public Function LogAssets(ByVal Hostname As String, ByVal CheckName As String, ByVal AssetsData As DataSet) As String
        Return objUniversal.LogAssets(Hostname, CheckName, AssetsData)
    End Function
    <WebMethod()> _
    Public Function GetData(ByVal Hostname As String, ByVal CheckName As String) As DataSet
        Return objUniversal.GetData(Hostname, CheckName)
    End Function

    <WebMethod()> _
    Public Function LogActionResult(ByVal Hostname As String, ByVal CheckName As String, ByVal ActionResultData As DataSet) As String
        Return objUniversal.LogActionResult(Hostname, CheckName, ActionResultData)
    End Function
    <WebMethod()> _
    Public Function IsValid(ByVal Hostname As String) As Boolean
        Try

            ' Hostname is not used. Every call reruns the full clsLiceance constructor, including
            ' the live client count, and any exception thrown there, such as a failed number
            ' conversion, is reported as false.
            Dim licCheck As New clsLiceance
            If licCheck.IsExpired = False And licCheck.IsRegistred = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False

        End Try

    End Function

    <WebMethod()> _
    Public Function NewTroubleTicket(ByVal Hostname As String, ByVal Notes As String) As String
        Dim objTro As New TroubleTicket
        objTro.HostName = Hostname
        objTro.Notes = Notes
        objTro.TicketStatus = TroubleTicket.Status.Open

        Dim RetValue As Long
        ' Only a return value of exactly 1 counts as success; any other value, including 0 or a
        ' larger number, is reported as "Fail".
        RetValue = TroubleTicket.Insert(objTro)
        If RetValue = 1 Then
            Return "Success"
        Else
            Return "Fail"
        End If
    End Function
    <WebMethod()> _
    Public Function Importparameter(ByVal HostName As String, ByVal CheckName As String, ByVal xNode As Xml.XmlNode) As String
        Dim objImport As New clsImportParameters
        ' The Boolean from Import is mapped to the same "Success"/"Fail" strings that
        ' NewTroubleTicket returns.
        If objImport.Import(HostName, CheckName, xNode) Then
            Return "Success"
        Else
            Return "Fail"
        End If
    End Function
End Class
