''' <summary>
''' The site's HttpApplication (Global.asax): loads the settings file when the application starts.
''' ASP.global_asax is the name the pages' designer code gives it.
''' </summary>
Public Class [Global]
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ApplicationConfiguration.OnApplicationStart()
    End Sub
End Class

Namespace ASP
    Public Class global_asax
        Inherits [Global]
    End Class
End Namespace
