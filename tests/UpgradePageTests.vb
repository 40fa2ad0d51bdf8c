<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every case begins with Reset, which rewrites shared database rows and the package file and
''' restarts the application, so the assembly attribute above keeps cases from running in parallel.
''' </summary>
Public Class UpgradePageTests

    <Fact>
    Public Sub UpToDateShowsTheBuildsAndTheLatestBuildPanel()
        Reset()
        Dim html As String = Load(Browser())
        ' Reset leaves both the current and the new build at 9.1 build 9100, so both labels match
        ' and LatestBuildDiv is the panel shown.
        Assert.Contains("Current Build:&nbsp;<span id=""CurrentBuildLabel"" style=""font-weight:bold;"">V9.1 Build 9100</span>", html)
        Assert.Contains("Latest Build Available:&nbsp;<span id=""AvailableBuildLabel"" style=""font-weight:bold;"">V9.1 Build 9100</span>", html)
        Assert.Equal({"LatestBuildDiv"}, Panels(html))
        ' The string-table slot must sit whole between the opening quote of NavFrom and </head>,
        ' so the page's script block comes out unchanged.
        Assert.Contains("var NavFrom = '" & Slot(0, 328) & "</head>", html)
        Assert.Contains(Slot(328, 713) & "<a id=""CheckNewBuildButton""", html)
    End Sub

    <Fact>
    Public Sub NewerBuildNumberAsAnIntegerShowsTheBeginUpgradePanel()
        ' Build 10000 against 9100 is newer as a number, while as text "10000" sorts before
        ' "9100", so this case shows the page compares integers.
        Reset("10.0", "10000")
        Dim html As String = Load(Browser())
        Assert.Contains(">V10.0 Build 10000</span>", html)
        Assert.Equal({"BeginUpgradeDiv"}, Panels(html))
        Assert.Contains("<div id=""BeginUpgradeDiv"">" & Slot(1333, 442) & "<img id=""Image3""", html)
        Assert.Contains(Slot(1775, 574) & "<a id=""CancelUpgradeButton""", html)
    End Sub

    <Fact>
    Public Sub UnknownBuildShowsAManualDownloadPanelByWhetherThePackageIsThere()
        ' Empty new version and build numbers make the page show Unknown and offer a manual
        ' download instead.
        Reset("", "")
        Dim html As String = Load(Browser())
        Assert.Contains(">Unknown</span>", html)
        Assert.Equal({"ManualDownloadDiv1"}, Panels(html))
        Assert.Contains(Slot(2349, 1088) & "<a id=""CheckNewBuildButton2""", html)

        ' An empty file already switches the panel to ManualDownloadDiv2, so here the file's
        ' existence, not its content, decides.
        File.WriteAllText(Zip, "")
        html = Load(Browser())
        Assert.Equal({"ManualDownloadDiv2"}, Panels(html))
        Assert.Contains("<div id=""ManualDownloadDiv2"">" & Slot(3437, 482) & "<img id=""Image6""", html)
        Assert.Contains(Slot(3919, 574) & "<a id=""LinkButton3""", html)
    End Sub

    <Fact>
    Public Sub BackupBeforeUpgradeNeedsItsPathUserNameAndPassword()
        Reset("9.2", "9200")
        Sql("UPDATE [BackupSettings] SET PerformBackupBeforeUpgrade = 1")
        Assert.Equal({"BeginUpgradeDiv"}, Panels(Load(Browser())))

        ' With backup before upgrade on, the path, user name and password from Reset let
        ' BeginUpgradeDiv show; blanking the password alone brings SettingsDiv instead.
        Sql("UPDATE [BackupSettings] SET BackupPassword = ''")
        Dim html As String = Load(Browser())
        Assert.Equal({"SettingsDiv"}, Panels(html))
        Assert.Contains(Slot(1041, 292) & "<a id=""LinkButton1"" class=""stLink2"" onclick=""cancelUpgrade(); return false;""", html)
    End Sub

    <Fact>
    Public Sub OnlySignedInSecurityAdminsGetThePage()
        Reset()
        Assert.Equal("/error/nonsecurityadmin.aspx", Redirect("user"))
        ' A signed-in user without the role is redirected, while a client sending no credentials
        ' is refused with 401.
        Assert.Equal(Net.HttpStatusCode.Unauthorized, New HttpClient().GetAsync(Page).Result.StatusCode)
    End Sub

    <Theory>
    <InlineData(0, Nothing, "/error/recordnotfound.aspx")>
    <InlineData(25, Nothing, "/error/annualsupportexpired.aspx")>
    <InlineData(25, "", "/error/annualsupportexpired.aspx")>
    <InlineData(25, "-1", "/error/annualsupportexpired.aspx")>
    <InlineData(25, "1", Nothing)>
    <InlineData(5, Nothing, Nothing)>
    Public Sub LicencesNeedAnnualSupportUnlessTheCountIs5Or10(ByVal ClientLicences As Integer, ByVal SupportDays As String, ByVal Expected As String)
        Reset()
        Sql("DELETE FROM [Licenses]")
        If ClientLicences > 0 Then Sql("INSERT INTO [Licenses] VALUES (1, 'Client Access Licenses', 'Test', @p0, NULL, '')", ClientLicences)
        ' An empty SupportDays writes NULL as the expiry date; otherwise the date is now plus that
        ' many days, so "-1" is yesterday and "1" tomorrow.
        If SupportDays IsNot Nothing Then Sql("INSERT INTO [Licenses] VALUES (2, 'Annual Support', 'Test', 0, @p0, '')", If(SupportDays = "", Nothing, CObj(DateTime.Now.AddDays(CInt(SupportDays)))))
        ' Expected Nothing means no Location header, so no redirect: 25 licences with support
        ' expiring tomorrow, or 5 licences with no support row.
        Assert.Equal(Expected, Redirect())
    End Sub

    <Fact>
    Public Sub EachLoadAppendsAStartedLineToTheUpgradeLog()
        Reset()
        Dim log As String = Path.Combine(Root, "upgrades", "UpgradeLog.txt")
        ' The log may not exist before the first load, so the count starts at 0 there and one load
        ' must add exactly one line.
        Dim before As Integer = If(File.Exists(log), File.ReadAllLines(log).Length, 0)
        Load(Browser())
        Dim lines() As String = File.ReadAllLines(log)
        Assert.Equal(before + 1, lines.Length)
        ' The line must start with two tokens without spaces, whatever their format, then the
        ' fixed message.
        Assert.Matches("^\S+ \S+ - Passwordstate upgrade started\.$", lines.Last())
    End Sub

    <Fact>
    Public Sub BeginUpgradeNeedsOneActiveUserAndTheUpdateServer()
        Reset("9.2", "9200")
        ' Reset restarts the application, so this browser's session is the only active user and
        ' the click goes to step1.
        Assert.Equal("/upgrades/step1.aspx", Click(Browser(), "BeginUpgradeButton"))

        Reset("9.2", "9200")
        ' Opening a session as user adds a second entry to ActiveUsers even though that request is
        ' redirected, so the admin's click finds two users online.
        Redirect("user")
        Assert.Equal("/error/usersonline.aspx", Click(Browser(), "BeginUpgradeButton"))

        Reset("9.2", "9200")
        ' A proxy at port 1 on loopback makes the request to the update server fail, and the page
        ' answers with a timeout error carrying a code.
        Sql("UPDATE [SystemSettings] SET ProxyServer = 'http://127.0.0.1:1'")
        Assert.StartsWith("/error/httprequesttimeout2.aspx?ErrorCode=", Click(Browser(), "BeginUpgradeButton"))
    End Sub

    <Fact>
    Public Sub BeginUpgradeWithThePackageInPlaceGoesStraightToStep1()
        Reset("", "")
        File.WriteAllText(Zip, "")
        Redirect("user")
        ' Another user is online here, yet with the package already in place BeginUpgradeButton2
        ' still reaches step1.
        Assert.Equal("/upgrades/step1.aspx", Click(Browser(), "BeginUpgradeButton2"))
    End Sub

    <Fact>
    Public Sub EnableMaintenanceModeGoesToMaintenanceMode()
        Reset()
        Assert.Equal("/upgrades/maintenancemode.aspx", Click(Browser(), "MaintenanceButton3"))
    End Sub

End Class
