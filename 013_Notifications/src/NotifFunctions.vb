Imports System.Drawing
Imports System.Xml

''' <summary>
''' Registry, XML, log and icon helpers the notification classes call (ReadValue and WriteStringValue are
''' PelveNia.Common's RegistryFunctions).
''' </summary>
Module NotifFunctions

    Public Function DeleteValue(ByVal KeyName As String) As Boolean
        DeleteValue = True
        Try
            Dim WshShell = CreateObject("Wscript.Shell")
            WshShell.RegDelete(KeyName)
        Catch
            DeleteValue = False
        End Try
    End Function

    ''' <summary>
    ''' Text of the first node matching ParameterName anywhere in Doc, or "**Error**" when absent.
    ''' </summary>
    Public Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            SearchParameter = Doc.SelectSingleNode("//" & ParameterName).InnerText
        Catch ex As Exception
            SearchParameter = "**Error**"
        End Try
    End Function

    Public Function TextFileLogging(ByVal MessageString As String)
        Try
            Dim objFSO, objLogFile As Object
            objFSO = CreateObject("Scripting.FileSystemObject")
            objLogFile = objFSO.OpenTextFile(System.AppDomain.CurrentDomain.BaseDirectory & "\log.txt", 8, True)
            objLogFile.WriteLine(Now & vbCrLf & "Notifications: " & MessageString & vbCrLf & "------------------------------------------------------------------------")
            objLogFile.Close()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' The icon embedded in this assembly under Name, as a bitmap.
    ''' </summary>
    Public Function GetImage(ByVal Name As String) As Image
        Try
            Return New Icon(GetType(NotifFunctions).Assembly.GetManifestResourceStream(Name)).ToBitmap()
        Catch ex As Exception
            TextFileLogging(ex.ToString)
            Return Nothing
        End Try
    End Function

End Module
