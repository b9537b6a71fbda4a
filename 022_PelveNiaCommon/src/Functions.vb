Imports System.Xml
Imports System.Management

''' <summary>
''' Registry access in the WScript.Shell form ("HKLM\...").
''' </summary>
Public Module RegistryFunctions

    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        ReadValue = False
        Try
            Dim WshShell = CreateObject("Wscript.Shell")
            KeyValue = WshShell.RegRead(KeyName)
            ReadValue = True
        Catch
        End Try
    End Function

    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        WriteStringValue = True
        Try
            Dim WshShell = CreateObject("Wscript.Shell")
            WshShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch
            WriteStringValue = False
        End Try
    End Function

End Module

Public Module WMIFunctions

    ''' <summary>
    ''' The asset add-on's WQL query against root\CIMV2; Nothing on failure.
    ''' </summary>
    Public Function ExecuteWMIQuery(ByVal wmiQuery As String) As ManagementObjectCollection
        Return AddOn.AssetMgmt.ExecuteWMIQuery(wmiQuery)
    End Function

End Module

''' <summary>
''' Settings kept in an XML file as &lt;Config&gt;&lt;Name&gt;value&lt;/Name&gt;...&lt;/Config&gt;.
''' </summary>
Public Class Config
    Private m_Doc As New XmlDocument

    Public Sub Initialize(ByVal FileName As String)
        m_Doc = New XmlDocument
        m_Doc.XmlResolver = Nothing
        If IO.File.Exists(FileName) Then
            m_Doc.Load(FileName)
        Else
            m_Doc.AppendChild(m_Doc.CreateElement("Config"))
        End If
    End Sub

    ''' <summary>
    ''' The option's text, or "" when the file has none.
    ''' </summary>
    Public Function GetOption(ByVal Name As String) As String
        Dim Value As String = XMLFunctions.XMLFunction.SearchParameter(m_Doc, "Config/" & Name)
        If Value = "**Error**" Then Return ""
        Return Value
    End Function

    ''' <summary>
    ''' Protect is kept as the element's Protected attribute; the value is stored as given.
    ''' </summary>
    Public Sub SetOption(ByVal Name As String, ByVal Value As String, ByVal Protect As Boolean)
        Dim Element As XmlElement = m_Doc.DocumentElement.Item(Name)
        If Element Is Nothing Then Element = XMLFunctions.XMLFunction.CreateAppendElement(m_Doc.DocumentElement, Name)
        Element.InnerText = Value
        Element.SetAttribute("Protected", CStr(Protect))
    End Sub

    Public Sub Store(ByVal FileName As String)
        m_Doc.Save(FileName)
    End Sub
End Class

Namespace Global.XMLFunctions
    Public Module XMLFunction

        ''' <summary>
        ''' Text of the first node matching ParameterName anywhere in Doc, or "**Error**".
        ''' </summary>
        Public Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
            Try
                SearchParameter = Doc.SelectSingleNode("//" & ParameterName).InnerText
            Catch ex As Exception
                SearchParameter = "**Error**"
            End Try
        End Function

        Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
            Dim element As XmlElement = parentNode.OwnerDocument.CreateElement(name)
            If Not innerText Is Nothing Then element.InnerText = innerText
            parentNode.AppendChild(element)
            Return element
        End Function

    End Module
End Namespace
