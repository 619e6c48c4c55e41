' Visual Basic's CreateObject on Mono loads every assembly beside the caller to find ADODB.Connection;
' with test classes in parallel, a test once failed there with "Cannot create ActiveX component".
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a page in-process with a session filled from src/web.config, as Global.asax fills it, and
''' puts test rows into the database of the same settings.
''' </summary>
Module Harness
    Function Settings() As Configuration.KeyValueConfigurationCollection
        Dim map As New Configuration.ExeConfigurationFileMap With {.ExeConfigFilename = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "web.config")}
        Return Configuration.ConfigurationManager.OpenMappedExeConfiguration(map, Configuration.ConfigurationUserLevel.None).AppSettings.Settings
    End Function

    ''' <summary>Runs the page for the query string and returns what it wrote.</summary>
    Function Run(ByVal page As IHttpHandler, ByVal query As String) As String
        Dim writer As New IO.StringWriter()
        Dim context As New HttpContext(New HttpRequest("entity.aspx", "http://localhost/entity.aspx", query), New HttpResponse(writer))
        Dim items As New SessionStateItemCollection()
        For Each setting As Configuration.KeyValueConfigurationElement In Settings()
            items(setting.Key) = setting.Value
        Next
        SessionStateUtility.AddHttpSessionStateToContext(context, New HttpSessionStateContainer("test", items, New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        page.ProcessRequest(context)
        Return writer.ToString()
    End Function

    ''' <summary>A page as a caller derives it: its Render runs one public call and keeps the result.</summary>
    Class CallerPage
        Inherits ASP.report_fir_aspx
        Public Job As Func(Of ASP.report_fir_aspx, Object)
        Public Result As Object

        Protected Overrides Sub Render(ByVal writer As UI.HtmlTextWriter)
            Result = Job(Me)
        End Sub
    End Class

    ''' <summary>Rows put in through parameters; Dispose removes each again.</summary>
    Class Rows
        Implements IDisposable
        Private ReadOnly conn As OdbcConnection
        Private ReadOnly added As New List(Of KeyValuePair(Of String, Object()))

        Sub New()
            Dim s = Settings()
            conn = New OdbcConnection(s("DATABASE_AIS").Value & ";UID=" & s("USERNAME_AIS").Value & ";PWD=" & s("PASSWORD_AIS").Value)
            conn.Open()
        End Sub

        Sub Add(ByVal table As String, ParamArray values() As Object)
            Execute("insert into " & table & " values (" & String.Join(",", values.Select(Function(v) "?")) & ")", values)
            added.Add(New KeyValuePair(Of String, Object())(table, values))
        End Sub

        Private Sub Execute(ByVal sql As String, ByVal values() As Object)
            Using command As New OdbcCommand(sql, conn)
                For Each value In values
                    command.Parameters.AddWithValue("", If(value, DBNull.Value))
                Next
                command.ExecuteNonQuery()
            End Using
        End Sub

        Sub Dispose() Implements IDisposable.Dispose
            For Each row In added
                Execute("delete from " & row.Key & " t where row(t.*) is not distinct from row(" & String.Join(",", row.Value.Select(Function(v) "?")) & ")", row.Value)
            Next
            conn.Close()
        End Sub
    End Class
End Module
