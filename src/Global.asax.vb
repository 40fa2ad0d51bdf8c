''' <summary>
''' Keeps the list of active users and loads each new session's build and proxy settings.
''' </summary>
Public Class [Global]
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        Application("ActiveUsers") = New List(Of String)
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' The web server signs the user in and hands the name on, as IIS does.
        Session("UserID") = Request.ServerVariables("REMOTE_USER")
        Application.Lock()
        Application("ActiveUsers").Add(Session("UserID"))
        Application.UnLock()

        Dim Data As New SqlDataSource
        Data.ConnectionString = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString
        Data.SelectCommand = "SELECT * FROM [SystemSettings]"
        For Each drv As DataRowView In Data.Select(New DataSourceSelectArguments(Nothing))
            For Each Name As String In {"Version", "BuildNo", "NewVersionNo", "NewBuildNo", "ProxyServer", "ProxyUserName", "ProxyPassword"}
                Session(Name) = drv.Item(Name).ToString()
            Next
        Next
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        Application.Lock()
        Application("ActiveUsers").Remove(Session("UserID"))
        Application.UnLock()
    End Sub

End Class
