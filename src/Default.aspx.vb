' Serves as the entry page for an application upgrade. On the first load it requires the "PS
' Backups and Upgrades" security admin role and checks the license and annual support records. It
' then uses session build numbers to pick one of five panels to show, and adds a start line to an
' upgrade log. The page calls DisplayBuildInformation before CheckBackupUserSettingsConfigured, so
' an incomplete backup setup replaces any build panel with the settings panel. The primary begin
' button refuses to start when more than one user is active, and it requires the update XML to be
' fetched and parsed before moving on to step1.aspx.
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Data
Imports System.Configuration
Imports System.Xml
Imports Passwordstate

Public Class upgrades_Default
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' These control fields are bound by ID to the page markup, and WithEvents lets the Handles
    ''' clauses below attach the click handlers.
    ''' </summary>
    Protected WithEvents litHead As System.Web.UI.WebControls.Literal
    Protected WithEvents RadCodeBlock1 As Telerik.Web.UI.RadCodeBlock
    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents RadScriptManager1 As Telerik.Web.UI.RadScriptManager
    Protected WithEvents RadAjaxManager1 As Telerik.Web.UI.RadAjaxManager
    Protected WithEvents Image2 As System.Web.UI.WebControls.Image
    Protected WithEvents CurrentBuildLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AvailableBuildLabel As System.Web.UI.WebControls.Label
    Protected WithEvents BuildNosDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents CheckNewBuildButton As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MaintenanceButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LatestBuildDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image4 As System.Web.UI.WebControls.Image
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SettingsDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image
    Protected WithEvents CancelUpgradeButton As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MaintenanceButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CheckNewBuildButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents BeginUpgradeButton As System.Web.UI.WebControls.LinkButton
    Protected WithEvents BeginUpgradeDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image5 As System.Web.UI.WebControls.Image
    Protected WithEvents CheckNewBuildButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ManualDownloadDiv1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image6 As System.Web.UI.WebControls.Image
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MaintenanceButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents BeginUpgradeButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ManualDownloadDiv2 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents MainPanel As Telerik.Web.UI.RadAjaxPanel
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The checks and panel choices run only on the first request, so button postbacks skip
        ' straight to their click handlers with the visibility kept in view state.
        If Page.IsPostBack = False Then
            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)
            litHead.Text = System.Environment.NewLine & Common.ReturnCSSStyling()

            If SecurityAdmin.QueryIfSecurityAdminRole("PS Backups and Upgrades") = False Then
                ' Passing True ends the response here, so a user without the role never reaches
                ' the license or build logic.
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If

            ' When a maintenance-mode user ID is recorded at application level, all three links
            ' into maintenance mode are hidden.
            If Application("MaintenanceModeUserID") <> "" Then
                MaintenanceButton1.Visible = False
                MaintenanceButton2.Visible = False
                MaintenanceButton3.Visible = False
            End If

            CheckValidAnnualSupportLicense()
            DisplayBuildInformation()
            CheckBackupUserSettingsConfigured()
            PrepareLogFile()
        End If
    End Sub

    ''' <summary>
    ''' Passes when the Client Access Licenses row has a count of 5 or 10, or when an Annual Support
    ''' row has a SupportExpires that is still in the future. Otherwise it redirects to an error
    ''' page.
    ''' </summary>
    Public Sub CheckValidAnnualSupportLicense()
        ' Verify we have licenses available for use
        Dim Sql As String = ""
        Dim temptable As New DataTable
        temptable.Columns.Add("LicenseID")
        temptable.Columns.Add("LicenseType")
        temptable.Columns.Add("RegistrationName")
        temptable.Columns.Add("NoLicenses")
        temptable.Columns.Add("SupportExpires")
        temptable.Columns.Add("RegistrationKey")

        Dim temptable2 As New DataTable
        temptable2.Columns.Add("LicenseID")
        temptable2.Columns.Add("LicenseType")
        temptable2.Columns.Add("RegistrationName")
        temptable2.Columns.Add("NoLicenses")
        temptable2.Columns.Add("SupportExpires")
        temptable2.Columns.Add("RegistrationKey")

        ' Arguments with no sort expression, reused for both selects; SqlDataSource.Select returns
        ' a DataView over the query result.
        Dim x1 As New DataSourceSelectArguments(Nothing)
        Dim view As DataView = Nothing
        Dim Data As New SqlDataSource
        Data.ConnectionString = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString

        Sql = "SELECT * FROM [Licenses] "
        Sql += "WHERE LicenseType = 'Client Access Licenses'"

        Data.SelectCommand = Sql
        view = Data.Select(x1)

        For Each drv As DataRowView In view
            temptable.Rows.Add(drv.Item("LicenseID"), drv.Item("LicenseType"), drv.Item("RegistrationName").ToString(), drv.Item("NoLicenses").ToString(), drv.Item("SupportExpires"), drv.Item("RegistrationKey").ToString())   ' I know there's only 1 row, but this is just an easy way to get at it
        Next

        If temptable.Rows.Count = 0 Then
            HttpContext.Current.Session("FunctionCall") = "Page = " & Page.Request.Url.AbsolutePath & ", Method = " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString
            ' Passing False lets the request keep running, so the remaining Page_Load steps still
            ' execute after this redirect is set.
            Response.Redirect("/error/recordnotfound.aspx", False)
        Else
            For Each dr As DataRow In temptable.Rows
                ' The string is compared numerically with each integer. For example, "5" or "10"
                ' skips the support check, while "25" triggers it.
                If dr("NoLicenses").ToString() <> 5 And dr("NoLicenses").ToString() <> 10 Then
                    Sql = "SELECT * FROM [Licenses] "
                    Sql += "WHERE LicenseType = 'Annual Support'"

                    ' The same data source is reused by swapping its SelectCommand; the connection
                    ' string stays set from above.
                    Data.SelectCommand = Sql
                    view = Data.Select(x1)

                    For Each drv As DataRowView In view
                        temptable2.Rows.Add(drv.Item("LicenseID"), drv.Item("LicenseType"), drv.Item("RegistrationName").ToString(), drv.Item("NoLicenses").ToString(), drv.Item("SupportExpires"), drv.Item("RegistrationKey").ToString())   ' I know there's only 1 row, but this is just an easy way to get at it
                    Next

                    If temptable2.Rows.Count = 0 Then
                        ' With no second argument, Redirect ends the response, so a missing
                        ' support row stops the page here.
                        Response.Redirect("/error/annualsupportexpired.aspx")
                    Else
                        For Each dr2 As DataRow In temptable2.Rows
                            If temptable2.Rows.Count = 0 Then
                                HttpContext.Current.Session("FunctionCall") = "Page = " & Page.Request.Url.AbsolutePath & ", Method = " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString
                                Response.Redirect("/error/recordnotfound.aspx", False)

                            ElseIf dr2("SupportExpires").ToString() = "" Then
                                ' A blank expiry is treated the same as an expired one.
                                Response.Redirect("/error/annualsupportexpired.aspx")

                            ElseIf CDate(dr2("SupportExpires")) < Common.GetCurrentDateTime Then
                                ' The expiry is compared with the application's current time. For
                                ' example, an expiry of yesterday redirects, while one of next
                                ' month falls through with no action.
                                Response.Redirect("/error/annualsupportexpired.aspx")
                            End If
                        Next dr2
                    End If

                End If

            Next dr
        End If

        temptable.Dispose()
        temptable2.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the log in append mode, creating it if needed, so each first load of this page adds
    ''' one timestamped line.
    ''' </summary>
    Public Sub PrepareLogFile()

        ' Prepare the log file
        Using sw As StreamWriter = New StreamWriter(Server.MapPath("/upgrades/") & "UpgradeLog.txt", True)
            sw.WriteLine(Common.GetCurrentDateTime() & " - Passwordstate upgrade started.")
        End Using

    End Sub

    ''' <summary>
    ''' Reads Version, BuildNo, NewVersionNo and NewBuildNo from session. For example, BuildNo 9000
    ''' with NewBuildNo 9010 shows the begin-upgrade panel, and equal builds show the latest-build
    ''' panel.
    ''' </summary>
    Public Sub DisplayBuildInformation()

        If Session("NewBuildNo").ToString <> "" Then
            CurrentBuildLabel.Text = "V" & Session("Version").ToString & " Build " & Session("BuildNo")
            AvailableBuildLabel.Text = "V" & Session("NewVersionNo").ToString & " Build " & Session("NewBuildNo")

            ' CInt parses the session strings, so builds are compared as numbers rather than text.
            If CInt(Session("NewBuildNo")) > CInt(Session("BuildNo")) Then
                BeginUpgradeDiv.Visible = True
                SettingsDiv.Visible = False
                LatestBuildDiv.Visible = False
                ManualDownloadDiv1.Visible = False
                ManualDownloadDiv2.Visible = False
            Else
                BeginUpgradeDiv.Visible = False
                SettingsDiv.Visible = False
                LatestBuildDiv.Visible = True
                ManualDownloadDiv1.Visible = False
                ManualDownloadDiv2.Visible = False
            End If

        Else
            ' An empty NewBuildNo means no available build is known, so a manual-download panel is
            ' shown instead.
            CurrentBuildLabel.Text = "V" & Session("Version").ToString & " Build " & Session("BuildNo")
            AvailableBuildLabel.Text = "Unknown"
            BeginUpgradeDiv.Visible = False
            SettingsDiv.Visible = False
            LatestBuildDiv.Visible = False

            Dim fileLocation As String = Server.MapPath("~")
            ' The choice between the two manual panels depends on whether the upgrade zip already
            ' exists under the application root.
            If File.Exists(fileLocation & "\upgrades\passwordstate_upgrade.zip") Then
                ManualDownloadDiv1.Visible = False
                ManualDownloadDiv2.Visible = True
            Else
                ManualDownloadDiv1.Visible = True
                ManualDownloadDiv2.Visible = False
            End If
        End If

    End Sub

    Protected Sub BeginUpgradeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BeginUpgradeButton.Click

        ' A count of 0 or 1 passes; any higher count ends the response on the users-online error
        ' page before any network call.
        Dim UserCount As Integer = CountActiveUsers()
        If UserCount > 1 Then
            HttpContext.Current.Response.Redirect("/error/usersonline.aspx", True)
        End If

        Dim proxyServer As String = Session("ProxyServer").ToString
        Dim PROXY As Object = Nothing
        Try
            If proxyServer <> "" Then
                ' The second argument makes the proxy bypass local addresses.
                PROXY = New System.Net.WebProxy(proxyServer, True)
                ' Late binding on the Object variable converts the string "True" to the Boolean
                ' property value.
                PROXY.UseDefaultCredentials = "True"

                If Session("ProxyUserName").ToString <> "" Then
                    ' Explicit credentials from session replace the default credentials when a
                    ' proxy user name is set.
                    PROXY.Credentials = New System.Net.NetworkCredential(Session("ProxyUserName").ToString, Session("ProxyPassword").ToString)
                End If
            End If

            Dim HttpWebRequest As System.Net.WebRequest = System.Net.WebRequest.Create("http://updates.example/NewBuildInfo.xml")
            HttpWebRequest.Method = "GET"
            ' The timeout is in milliseconds, so the request waits at most 20 seconds.
            HttpWebRequest.Timeout = 20000

            If proxyServer <> "" Then
                HttpWebRequest.Proxy = PROXY
            End If

            Dim HttpWebResponse As System.Net.WebResponse = HttpWebRequest.GetResponse()
            Dim xmlReader As XmlTextReader = New XmlTextReader(HttpWebResponse.GetResponseStream())
            ' With no resolver, the reader does not fetch external DTDs or entities referenced by
            ' the downloaded XML.
            xmlReader.XmlResolver = Nothing
            Dim xmlDocument As XmlDocument = New XmlDocument()
            Try
                ' The document is loaded and then discarded, so success only shows that the update
                ' XML could be fetched and parsed.
                xmlDocument.Load(xmlReader)
            Finally
                ' Closing the response frees its connection, whether or not the XML parsed.
                HttpWebResponse.Close()
            End Try
            HttpWebRequest = Nothing
            xmlReader = Nothing
            xmlDocument = Nothing

            ' Passing False avoids the thread abort that ending the response would raise, which
            ' the Catch below would otherwise treat as a failure.
            Response.Redirect("step1.aspx", False)

        Catch ex As Exception
            ' Any failure, such as a timeout, DNS error, proxy rejection or XML parse error, goes
            ' to the error page. The message and stack trace are URL-encoded into the query
            ' string.
            HttpContext.Current.Response.Redirect("/error/httprequesttimeout2.aspx?ErrorCode=" + HttpContext.Current.Server.UrlEncode(ex.Message) & "&stacktrace=" & HttpContext.Current.Server.UrlEncode(ex.StackTrace))
        End Try
    End Sub

    ''' <summary>
    ''' Counts the entries of the application-wide ActiveUsers list by enumerating it.
    ''' </summary>
    Public Function CountActiveUsers() As Integer
        Dim currentCount As Integer = 0
        Dim activeUsers As List(Of String) = Application("ActiveUsers")
        For Each key As Object In activeUsers
            currentCount = currentCount + 1
        Next key
        Return currentCount
    End Function

    Protected Sub BeginUpgradeButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BeginUpgradeButton2.Click
        ' Unlike the primary button, this one moves to step1.aspx without the active-user check or
        ' the update probe.
        Response.Redirect("step1.aspx")
    End Sub

    ''' <summary>
    ''' Runs after DisplayBuildInformation, so when backup-before-upgrade is enabled but incomplete,
    ''' its settings panel overrides whichever panel was chosen there.
    ''' </summary>
    Public Sub CheckBackupUserSettingsConfigured()
        Dim temptable As New DataTable
        temptable = Backup.QueryBackupSettings()

        If temptable.Rows.Count = 0 Then
            ' Records the page and method name in session before redirecting without ending the
            ' response.
            HttpContext.Current.Session("FunctionCall") = "Page = " & Page.Request.Url.AbsolutePath & ", Method = " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString
            Response.Redirect("/error/recordnotfound.aspx", False)
        Else
            For Each dr As DataRow In temptable.Rows

                ' Lowercasing matches both "True", as produced by a Boolean's ToString, and
                ' "true".
                If dr("PerformBackupBeforeUpgrade").ToString.ToLower = "true" Then
                    ' Or evaluates all three checks, and a blank in any one of path, user name or
                    ' password shows the settings panel.
                    If dr("BackupFilePath").ToString = "" Or dr("BackupUserName").ToString = "" Or dr("BackupPassword").ToString = "" Then
                        BeginUpgradeDiv.Visible = False
                        SettingsDiv.Visible = True
                        LatestBuildDiv.Visible = False
                        ManualDownloadDiv1.Visible = False
                        ManualDownloadDiv2.Visible = False
                    End If
                End If

            Next dr
        End If

        temptable.Dispose()
    End Sub

    ''' <summary>
    ''' All three maintenance links go to the same page and differ only by where they sit in the
    ''' markup.
    ''' </summary>
    Protected Sub MaintenanceButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaintenanceButton1.Click
        Response.Redirect("maintenancemode.aspx")
    End Sub

    Protected Sub MaintenanceButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaintenanceButton2.Click
        Response.Redirect("maintenancemode.aspx")
    End Sub

    Protected Sub MaintenanceButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaintenanceButton3.Click
        Response.Redirect("maintenancemode.aspx")
    End Sub

End Class
