' Stand-in for the COM object "Scripting.FileSystemObject" (OpenTextFile) and the TextStream it
' returns. Paths written with "\" (and a drive letter) are mapped to this machine's paths.
Imports System.IO

<Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    ''' <summary>IOMode 2 writes, 8 appends (reading is not used by the code); Create makes a missing file.</summary>
    Public Function OpenTextFile(ByVal FileName As String, Optional ByVal IOMode As Integer = 1, Optional ByVal Create As Boolean = False, Optional ByVal Format As Integer = 0) As TextStream
        Dim p As String = Text.RegularExpressions.Regex.Replace(FileName.Replace("\"c, "/"c), "^[A-Za-z]:/", "/")
        p = Text.RegularExpressions.Regex.Replace(p, "/{2,}", "/")
        If IOMode <> 2 AndAlso IOMode <> 8 Then Throw New NotSupportedException("IOMode " & IOMode)
        If Not Create AndAlso Not File.Exists(p) Then Throw New FileNotFoundException("File not found", p)
        Return New TextStream(New StreamWriter(p, IOMode = 8))
    End Function
End Class

Public Class TextStream
    Private ReadOnly mStream As StreamWriter
    Friend Sub New(ByVal stream As StreamWriter)
        mStream = stream
    End Sub
    Public Sub WriteLine(Optional ByVal Text As String = "")
        mStream.WriteLine(Text)
    End Sub
    Public Sub Close()
        mStream.Dispose()
    End Sub
End Class
