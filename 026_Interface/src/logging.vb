''' <summary>
''' Writes diagnostic messages either to log.txt in the application folder or to the Windows event
''' log under a fixed source name.
''' </summary>
Module Logging
    Public Function TextFileLogging(ByVal MessageString As String)
        Dim objFSO As Object
        Dim objLFile As Object
        Try
            objFSO = CreateObject("Scripting.FileSystemObject")
            ' Mode 8 is ForAppending and True creates the file if missing. Any error is swallowed,
            ' so logging never raises to the caller.
            objLFile = objFSO.OpenTextFile(System.AppDomain.CurrentDomain.BaseDirectory & "\log.txt", 8, True)
            objLFile.writeline(Now & vbCrLf & MessageString & vbCrLf & "-------------------------")
            objLFile.Close()
        Catch ex As Exception
        End Try
    End Function

    Public Function EventLogging(ByVal MessageString As String, ByVal Priority As String, ByVal Number As Integer)
        ' "High" maps to Error and "Medium" to Warning; any other text becomes Information.
        Select Case Priority
            Case "High"
                System.Diagnostics.EventLog.WriteEntry("PelveNia", MessageString, System.Diagnostics.EventLogEntryType.Error, Number)
            Case "Medium"
                System.Diagnostics.EventLog.WriteEntry("PelveNia", MessageString, System.Diagnostics.EventLogEntryType.Warning, Number)
            Case Else
                System.Diagnostics.EventLog.WriteEntry("PelveNia", MessageString, System.Diagnostics.EventLogEntryType.Information, Number)
        End Select

    End Function
End Module
