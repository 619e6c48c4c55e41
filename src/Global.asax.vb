''' <summary>
''' The application class behind Global.asax. Each new session gets the database connection and the
''' airport sort order from the appSettings of web.config, under the names the page reads.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        For Each key In {"DATABASE_AIS", "USERNAME_AIS", "PASSWORD_AIS", "DIRECT_AIRLINE", "ASC_DESC"}
            Session(key) = System.Web.Configuration.WebConfigurationManager.AppSettings(key)
        Next
    End Sub
End Class
