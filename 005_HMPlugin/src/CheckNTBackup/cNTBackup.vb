' Finds the most recently written *.log file in a folder and counts, ignoring case, how often each
' given keyword occurs in it. CheckNTBackup reads the file once, stores its full path in
' Module1.LogPath and calls FindNumberOfOccurrences for each keyword. It returns 0, 1 or 2 and
' writes a readable summary into resultdetails.
Imports System
Imports System.IO
Imports System.Net.Sockets
Imports System.Runtime.InteropServices

Namespace CheckNTBackup
Public Class cNTBackup
    ''' <summary>
    ''' Status codes returned by CheckNTBackup: any keyword hit or any exception gives NTB_ERROR,
    ''' and a folder with no .log file gives NTB_WARNING.
    ''' </summary>
    Const NTB_ERROR As Integer = 2
    Const NTB_WARNING As Integer = 1
    Const NTB_OK As Integer = 0

    Public Function CheckNTBackup(ByVal Path As String, ByVal SearchArray() As String, ByRef resultdetails As String) As Integer
        
        Dim stream As System.IO.StreamReader

        Dim result As Integer
        Dim i As Integer
        Dim BackupLogFile As String = ""


        i = 0
        Dim SearchFor, keywords As String
        Dim CompleteFileRetrieved As String = ""
        SearchFor = ""
        keywords = ""
        Dim FileLastWriteTime As DateTime
        Dim found As Integer = 0
        Try
            ' A null keyword array returns OK without scanning the folder; an empty but non-null
            ' array still reads the log and also ends in OK.
            If IsNothing(SearchArray) = False Then
                Dim myLogFiles As New System.IO.DirectoryInfo(Path)
                Dim myLogInfo As System.IO.FileInfo() = myLogFiles.GetFiles("*.log")
                If myLogInfo.Length > 0 Then
                    BackupLogFile = myLogInfo(0).Name
                    FileLastWriteTime = myLogInfo(0).LastWriteTime
                    'use the latest log file
                    For i = 1 To myLogInfo.Length - 1
                        If DateTime.Compare(myLogInfo(i).LastWriteTime, FileLastWriteTime) > 0 Then
                            BackupLogFile = myLogInfo(i).Name
                            FileLastWriteTime = myLogInfo(i).LastWriteTime
                        End If
                    Next
                    myLogFiles = Nothing
                    myLogInfo = Nothing
                    Module1.LogPath = System.IO.Path.Combine(Path, BackupLogFile)

                    stream = IO.File.OpenText(System.IO.Path.Combine(Path, BackupLogFile))
                    CompleteFileRetrieved = stream.ReadToEnd
                    stream.Close()
                    ' Upper-casing the text here and each keyword at the call below makes matching
                    ' case-insensitive, while the report still shows each keyword as it was passed
                    ' in.
                    CompleteFileRetrieved = CompleteFileRetrieved.ToUpper()
                    For Each SearchFor In SearchArray


                        found = FindNumberOfOccurrences(SearchFor.ToUpper(), CompleteFileRetrieved)
                        If found > 0 Then
                            ' Builds a list such as ERROR(3),FAILED(1), whose trailing comma is
                            ' cut off after the loop.
                            keywords = keywords & SearchFor & "(" & found.ToString & "),"
                        End If

                    Next
                    If keywords <> "" Then
                        keywords = keywords.Substring(0, keywords.Length - 1)
                        resultdetails = " This Keywords:" & keywords & " are found in Backup Log file: " & Module1.LogPath
                        result = NTB_ERROR
                    Else
                        resultdetails = " No keyword found in Backup Log File: " & Module1.LogPath
                        result = NTB_OK
                    End If
                Else
                    resultdetails = "No Backup Log file found in this path: " & Path
                    result = NTB_WARNING
                End If

            Else
                resultdetails = "There is no keyword to search for Backup Log file "
                result = NTB_OK
            End If
        Catch ex As Exception
            If IsNothing(stream) = False Then
                stream.Close()
            End If
            Log(ex.ToString)
            result = NTB_ERROR
        End Try
        Return result
    End Function

    'return the number of occurrences of SearchFor string in Sring SearchIn
    Private Function FindNumberOfOccurrences(ByVal SearchFor As String, ByVal SearchIn As String) As Integer
        Dim pos As Integer = 0
        FindNumberOfOccurrences = 0
        ' An empty search string would make IndexOf match at the same position forever, so it
        ' counts as zero occurrences.
        If SearchFor.Length = 0 Then
            Exit Function
        End If

        Do
            pos = SearchIn.IndexOf(SearchFor, pos)

            If pos <> -1 Then  'string found
                FindNumberOfOccurrences = FindNumberOfOccurrences + 1
                ' Skipping past the whole match counts only non-overlapping hits: AA in AAAA is
                ' found at 0 and then at 2, IndexOf from 4 returns -1, and the count is 2.
                pos = pos + SearchFor.Length
            End If

        Loop While pos <> -1
    End Function

End Class
End Namespace
