Module Generic
    ''' <summary>
    ''' Appends to log.txt in the application folder (8 means append, True creates the file). Errors
    ''' are ignored so logging never stops the caller.
    ''' </summary>
    Public Function TextFileLogging(ByVal MessageString As String)
        '************ Use to log APPLICATION information *****************
        '************ Writes to %rootdir%\log.txt *********************
        Try
            Dim objFileSystem As Object
            Dim objFileOpen As Object

            'Create text file object
            objFileSystem = CreateObject("Scripting.FileSystemObject")
            objFileOpen = objFileSystem.OpenTextFile(System.AppDomain.CurrentDomain.BaseDirectory & "\log.txt", 8, True)

            objFileOpen.writeline(Now() & vbCrLf & "DBLogging: " & MessageString & vbCrLf & "-------------------------")

            'Close your text file
            objFileOpen.Close()
        Catch ex As Exception
            'Do Nothing
        End Try


    End Function
End Module
