''' <summary>
''' Runs the upgrade page in headless Chromium so the buttons' client-side scripts really execute.
''' With build 9.2 offered, Cancel returns to NavFrom or to the site root, CheckNewBuildButton3
''' opens the check page, and Begin Upgrade relabels itself before step1 loads.
''' </summary>
Public Class BrowserTests

    <Fact>
    Public Sub ButtonsRunTheirScriptsInChromium()
        Reset("9.2", "9200")
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking", "--disable-component-update", "--disable-sync", "--no-first-run")
        Using driver As New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
            ' Credentials in the URL answer the Basic challenge as admin, with the password equal
            ' to the name, as Browser does.
            Dim signedIn As String = Page.Replace("http://", "http://admin:admin@")
            driver.Navigate().GoToUrl(signedIn & "?NavFrom=/passwords.aspx")
            driver.FindElement(By.Id("CancelUpgradeButton")).Click()
            Assert.Equal("/passwords.aspx", New Uri(driver.Url).AbsolutePath)

            driver.Navigate().GoToUrl(signedIn)
            driver.FindElement(By.Id("CancelUpgradeButton")).Click()
            Assert.Equal("/", New Uri(driver.Url).AbsolutePath)

            driver.Navigate().GoToUrl(signedIn)
            driver.FindElement(By.Id("CheckNewBuildButton3")).Click()
            Assert.Equal("/upgrades/checknewbuild.aspx", New Uri(driver.Url).AbsolutePath)

            driver.Navigate().GoToUrl(signedIn)
            ' The label is read in the same script right after the click, before the page unloads,
            ' so it shows the handler's change.
            Dim label As Object = driver.ExecuteScript("var b = document.getElementById('BeginUpgradeButton'); b.click(); return b.innerHTML;")
            Assert.NotEqual("Begin Upgrade", label)
            Dim waiting As New Support.UI.WebDriverWait(driver, TimeSpan.FromSeconds(30))
            waiting.Until(Function(d) d.Url.EndsWith("/upgrades/step1.aspx"))
        End Using
    End Sub

End Class
