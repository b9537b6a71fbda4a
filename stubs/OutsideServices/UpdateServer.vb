' Stand-in for the update server's lastrelease.cgi (GET .../cgi-bin/lastrelease.cgi?version&OS&ID): answers an
' HTML page holding its release file (lastrelease.xml beside the exe: ReleaseVersion, Details with "^" for line
' breaks, URL), read at each request.
Public Class UpdateServer
    Public Shared Function Answer(ByRef status As Integer) As String
        Dim releaseFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lastrelease.xml")
        If Not File.Exists(releaseFile) Then
            status = 404
            Return "No release file"
        End If
        Return "<HTML><BODY>" & File.ReadAllText(releaseFile).Trim() & "</BODY></HTML>"
    End Function
End Class
