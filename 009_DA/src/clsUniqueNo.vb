' Builds an identifier string from the first network adapter that reports a MAC address, through a
' WMI query, followed by the last segment of the web application's virtual path. It returns ""
' when no adapter has a MAC address.
Imports Microsoft.VisualBasic
Imports System
Imports System.Management
Imports System.IO

Public Class clsUniqueNo
    Public Shared Function UniqueNo() As String
        Dim id As String = ""
        Dim myObjectQuery As New ObjectQuery("SELECT * FROM Win32_NetworkAdapter")
        Dim mySearch As New ManagementObjectSearcher(myObjectQuery)
        Dim myCollection As ManagementObjectCollection = mySearch.Get()
        Dim myObject As ManagementObject

        For Each myObject In myCollection
            If Not myObject("MACAddress") Is Nothing Then
                id = myObject("MACAddress").ToString()
                ' For an ApplicationPath such as "/Monitor", GetFileName adds "Monitor"; this
                ' needs a current HTTP request.
                If id <> "" Then
                    id &= Path.GetFileName(Web.HttpContext.Current.Request.ApplicationPath)
                End If
                ' Stops at the first adapter whose MACAddress is not Nothing, so adapter order
                ' decides the result.
                Exit For
            End If
        Next

        myObjectQuery = Nothing
        mySearch.Dispose()
        myCollection.Dispose()

        UniqueNo = id
    End Function
End Class
