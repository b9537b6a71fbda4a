' Stand-in for SHDocVw.InternetExplorerClass: Navigate opens the URL with this machine's browser
' (sensible-browser, which honours $BROWSER).
Namespace SHDocVw

    Public Class InternetExplorerClass
        Public Property Visible As Boolean

        Public Sub Navigate(ByVal URL As String, Optional ByRef Flags As Object = Nothing, Optional ByRef TargetFrameName As Object = Nothing, Optional ByRef PostData As Object = Nothing, Optional ByRef Headers As Object = Nothing)
            Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("sensible-browser", """" & URL & """") With {.UseShellExecute = False})
        End Sub
    End Class

End Namespace
