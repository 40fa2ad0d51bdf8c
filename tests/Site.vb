''' <summary>
''' Drives the site that run.sh started, over HTTP as a signed-in browser does, with each case's data
''' written into the SQL Server stand-in's SQLite file.
''' </summary>
Public Module Site

    Public ReadOnly Root As String = Environment.GetEnvironmentVariable("SITE_ROOT")
    Public ReadOnly Page As String = Environment.GetEnvironmentVariable("SITE_URL") & "/upgrades/Default.aspx"
    Public ReadOnly UpdateServer As String = Environment.GetEnvironmentVariable("UPDATE_SERVER")
    Public ReadOnly Zip As String = Path.Combine(Root, "upgrades", "passwordstate_upgrade.zip")

    Public Sub Sql(ByVal statement As String, ParamArray values() As Object)
        Using db As New SqliteConnection("Data Source=" & Path.Combine(Root, "App_Data", "App.db")), cmd As SqliteCommand = db.CreateCommand()
            db.Open()
            cmd.CommandText = statement
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' admin holds the role, 5 client access licences, backup before upgrade off, no package zip, the
    ''' update server stand-in as proxy, and a restarted application: no active users.
    ''' </summary>
    Public Sub Reset(Optional ByVal NewVersionNo As String = "9.1", Optional ByVal NewBuildNo As String = "9100")
        Sql("DELETE FROM [Licenses]; DELETE FROM [SecurityAdminRoles]")
        Sql("INSERT INTO [SecurityAdminRoles] VALUES ('admin', 'PS Backups and Upgrades')")
        Sql("INSERT INTO [Licenses] VALUES (1, 'Client Access Licenses', 'Test', 5, NULL, '')")
        Sql("UPDATE [BackupSettings] SET PerformBackupBeforeUpgrade = 0, BackupFilePath = '/backups', BackupUserName = 'backup', BackupPassword = 'secret'")
        Sql("UPDATE [SystemSettings] SET Version = '9.1', BuildNo = '9100', NewVersionNo = @p0, NewBuildNo = @p1, ProxyServer = @p2, ProxyUserName = '', ProxyPassword = ''", NewVersionNo, NewBuildNo, UpdateServer)
        File.Delete(Zip)
        File.SetLastWriteTime(Path.Combine(Root, "web.config"), DateTime.Now)
        ' The server unloads the application a moment later; then a request that opens no session
        ' waits until the new one answers.
        Threading.Thread.Sleep(2000)
        Dim probe As HttpClient = Browser()
        probe.Timeout = TimeSpan.FromSeconds(5)
        Do Until probe.GetAsync(Page.Replace("Default.aspx", "none.txt")).ContinueWith(Function(t) t.IsCompletedSuccessfully AndAlso t.Result.StatusCode = Net.HttpStatusCode.NotFound).Result
        Loop
    End Sub

    ''' <summary>
    ''' A browser signed in as the user (password = name), with its own session, that doesn't follow redirects.
    ''' </summary>
    Public Function Browser(Optional ByVal User As String = "admin") As HttpClient
        Dim client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
        client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Basic", Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(User & ":" & User)))
        Return client
    End Function

    Public Function Load(ByVal client As HttpClient) As String
        Dim response As HttpResponseMessage = client.GetAsync(Page).Result
        Assert.Equal(Net.HttpStatusCode.OK, response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>
    ''' Loads the page, then posts it back as a click on the button, with the page's view state and event
    ''' validation. Returns where the answer redirects to.
    ''' </summary>
    Public Function Click(ByVal client As HttpClient, ByVal Button As String) As String
        Dim html As String = Load(client)
        Dim form As New Dictionary(Of String, String) From {{"__EVENTTARGET", Button}, {"__EVENTARGUMENT", ""}}
        For Each name As String In {"__VIEWSTATE", "__EVENTVALIDATION"}
            form(name) = Net.WebUtility.HtmlDecode(Regex.Match(html, "id=""" & name & """ value=""([^""]*)""").Groups(1).Value)
        Next
        Return client.PostAsync(Page, New FormUrlEncodedContent(form)).Result.Headers.Location?.OriginalString
    End Function

    Public Function Redirect(Optional ByVal User As String = "admin") As String
        Return Browser(User).GetAsync(Page).Result.Headers.Location?.OriginalString
    End Function

    ''' <summary>
    ''' The ids of the panels the page shows.
    ''' </summary>
    Public Function Panels(ByVal html As String) As String()
        Return Regex.Matches(html, "<div id=""(\w+Div\d?)""").Select(Function(m) m.Groups(1).Value).Where(Function(id) id <> "BuildNosDiv").ToArray()
    End Function

    ''' <summary>
    ''' A slot of the page's string table, as the page must show it whole.
    ''' </summary>
    Public Function Slot(ByVal offset As Integer, ByVal length As Integer) As String
        Return File.ReadAllText(Path.Combine(Root, "ASP", "Default.aspx.strings.txt")).Substring(offset, length)
    End Function

End Module
