Imports System.IO
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Interactions
Imports OpenQA.Selenium.Support.UI

''' <summary>
''' The jobs as a user does them in a browser (Debian's headless Chromium and chromedriver) on the
''' started site of ManagerSiteFixture: the home page, Manage Web Applications, the wizard, Settings.
''' </summary>
<Collection("Manager site")>
Public Class BrowserTests
    Implements IDisposable

    ''' <summary>
    ''' Shared by every test of the Manager site collection; its SiteID, AppsFolder and DataFolder
    ''' let tests check on disk what the browser's actions wrote.
    ''' </summary>
    Private ReadOnly _site As ManagerSiteFixture
    ''' <summary>
    ''' A fresh profile folder per test instance, named from a GUID without hyphens, so no cookies
    ''' or cache carry over between tests; Dispose deletes it.
    ''' </summary>
    Private ReadOnly _profile As String = Path.Combine(Path.GetTempPath(), "chromium-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _driver As ChromeDriver
    Private ReadOnly _wait As WebDriverWait

    ''' <summary>
    ''' xunit builds this class once per test, so every test starts with its own signed-in browser.
    ''' </summary>
    Public Sub New(site As ManagerSiteFixture)
        _site = site
        Directory.CreateDirectory(_profile)
        Dim options As New ChromeOptions()
        options.BinaryLocation = "/usr/bin/chromium"
        ' The window size is fixed because headless mode has no screen to take it from; the last
        ' argument points the browser at this instance's profile folder.
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run",
                             "--disable-background-networking", "--disable-component-update", "--disable-sync", "--window-size=1280,1024",
                             "--user-data-dir=" & _profile)
        Dim service As ChromeDriverService = ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver")
        service.HideCommandPromptWindow = True
        ' Each driver command may take up to three minutes before it fails.
        _driver = New ChromeDriver(service, options, TimeSpan.FromMinutes(3))
        ' Until polls for up to two minutes and, as WebDriverWait does by default, ignores
        ' NotFoundException, so conditions can call FindElement before the element exists.
        _wait = New WebDriverWait(_driver, TimeSpan.FromSeconds(120))
        Try
            SignIn()
        Catch
            ' xunit disposes no test class whose constructor failed
            Dispose()
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The browser is quit before its profile is deleted, so it no longer uses the folder while
        ' the folder is removed.
        _driver.Quit()
        Directory.Delete(_profile, True)
    End Sub

    Private Sub SignIn()
        _driver.Navigate().GoToUrl(_site.BaseUrl & "/Login.aspx")
        ' The first line of users.txt holds the name and the password separated by a colon; any
        ' text after a second colon is dropped.
        Dim user As String() = File.ReadAllLines(Path.Combine(_site.DataFolder, "users.txt"))(0).Split(":"c)
        Dim name As IWebElement = _driver.FindElement(By.Id("Login1_UserName"))
        ' The name box may already hold text, so it is emptied first.
        name.Clear()
        name.SendKeys(user(0))
        _driver.FindElement(By.Id("Login1_Password")).SendKeys(user(1))
        _driver.FindElement(By.Id("Login1_LoginButton")).Click()
        ' The home page's ContentFrame showing up is the sign that sign-in went through.
        _wait.Until(Function(d) d.FindElements(By.Id("ContentFrame")).Count > 0)
    End Sub

    ''' <summary>Opens a menu item of the Web Applications module in the home page's frame and switches to it.</summary>
    Private Sub OpenMenuItem(itemId As String, elementOnPage As String)
        ' An earlier step may have left the driver inside a frame, and the menu lives in the top
        ' document.
        _driver.SwitchTo().DefaultContent()
        Dim item As IWebElement = _driver.FindElement(By.Id("MenuItem_Applications_" & itemId))
        ' A collapsed accordion hides the item, so its header is clicked to open the section
        ' first.
        If Not item.Displayed Then _driver.FindElement(By.Id("AccordionHeader_Applications")).Click()
        item.Click()
        ' The frame is entered again on every poll because the click reloads it, and a handle from
        ' an earlier poll may point at the old document.
        _wait.Until(Function(d)
                        d.SwitchTo().DefaultContent()
                        d.SwitchTo().Frame("ContentFrame")
                        Return HasLoadedWith(d, elementOnPage)
                    End Function)
    End Sub

    ''' <summary>Whether the page has the element and has finished loading (a callback sent before the page's end
    ''' lacks the form's fields).</summary>
    Private Shared Function HasLoadedWith(d As IWebDriver, elementId As String) As Boolean
        Return CStr(CType(d, IJavaScriptExecutor).ExecuteScript("return document.readyState")) = "complete" AndAlso
               d.FindElements(By.Id(elementId)).Count > 0
    End Function

    ''' <summary>Pages through the list of web applications until the application's row shows.</summary>
    Private Function ShowApplication(name As String) As String
        ' The ID comes from Sites.xml. The list shows ten applications a page and GoToPage counts
        ' from zero, so for App11 the first pass finds no label and clicks GoToPage(1), the second
        ' page, where the next pass finds it; after three clicks the loop ends and the ID is
        ' returned whether or not the row showed.
        Dim id As String = _site.SiteID(name)
        For pageNumber As Integer = 1 To 3
            ' Text containing " of ", as in "1 - 10 of 12", marks the listing as drawn before its
            ' labels are searched.
            If _wait.Until(Function(d) d.FindElement(By.Id("SitesListingPanel")).Text.Contains(" of ")) AndAlso
               _driver.FindElements(By.Id("SiteManager_Label_" & id)).Count > 0 Then Exit For
            _driver.FindElement(By.XPath("//a[contains(@onclick,'SiteManager.GoToPage(" & pageNumber & ")')]")).Click()
        Next
        Return id
    End Function

    <Fact>
    Public Sub HomeOpensManageWebApplicationsFromTheMenuAndTheHelp()
        OpenMenuItem("ManageWebApplications", "SitesListingPanel")
        _wait.Until(Function(d) d.FindElement(By.Id("SitesListingPanel")).Text.Contains("App01"))

        _driver.SwitchTo().DefaultContent()
        _driver.FindElement(By.Id("ShowHelpLink")).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("HelpTopicsPanel")).Displayed)
        _driver.FindElement(By.LinkText("Manage Web Applications")).Click()
        ' The help link opens a second window, and the second handle is taken as the help page.
        _wait.Until(Function(d) d.WindowHandles.Count = 2)
        _driver.SwitchTo().Window(_driver.WindowHandles(1))
        _wait.Until(Function(d) d.FindElement(By.TagName("body")).Text.Length > 0)

        Assert.EndsWith("/Help/manage_web_applications.htm", _driver.Url)
        Assert.Contains("Manage Web Applications", _driver.Title)
    End Sub

    <Fact>
    Public Sub ManageDeletesAndRenamesAnApplication()
        OpenMenuItem("ManageWebApplications", "SitesListingPanel")
        Dim deleted As String = ShowApplication("App11")
        _driver.FindElement(By.Id(deleted & "_DeleteBtn")).Click()
        ' Delete asks for confirmation in a browser dialog, which must be accepted before the
        ' deletion goes ahead.
        _driver.SwitchTo().Alert().Accept()
        _wait.Until(Function(d) d.FindElements(By.Id("SiteManager_Label_" & deleted)).Count = 0)

        Dim renamed As String = ShowApplication("App12")
        ' The toggle image is clicked first so that the row's Rename button can be used.
        _driver.FindElement(By.Id("SiteManager_ToggleImage_" & renamed)).Click()
        _driver.FindElement(By.Id("SiteManager_RenameButton_" & renamed)).Click()
        Dim box As IWebElement = _driver.FindElement(By.Id("SiteManager_TextBox_" & renamed))
        box.Clear()
        box.SendKeys("Lakes")
        _driver.FindElement(By.Id("SiteManager_UpdateButton_" & renamed)).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("SiteManager_Label_" & renamed)).Text = "Lakes")

        Assert.Null(_site.SiteID("App11"))
        Assert.False(Directory.Exists(Path.Combine(_site.AppsFolder, "App11")))
        ' Renaming keeps the application's ID; only its name, its folder and its link change.
        Assert.Equal(renamed, _site.SiteID("Lakes"))
        Assert.True(Directory.Exists(Path.Combine(_site.AppsFolder, "Lakes")))
        Assert.EndsWith("/Lakes/Default.aspx", _driver.FindElement(By.Id("SiteManager_Link_" & renamed)).Text)
    End Sub

    ''' <summary>Switches to the wizard step shown in the wizard's frame once it has the element and has loaded.</summary>
    Private Sub WaitForStep(stepPage As String, elementOnStep As String)
        _wait.Until(Function(d)
                        d.SwitchTo().DefaultContent()
                        d.SwitchTo().Frame("ContentFrame")
                        If d.FindElements(By.TagName("iframe")).Count = 0 Then Return False
                        ' Wizard steps load in the first iframe inside ContentFrame; a step counts
                        ' as shown only when that frame's path names the step page and its element
                        ' has loaded.
                        d.SwitchTo().Frame(0)
                        Return CStr(CType(d, IJavaScriptExecutor).ExecuteScript("return location.pathname")).Contains(stepPage) AndAlso
                               HasLoadedWith(d, elementOnStep)
                    End Function)
    End Sub

    ''' <summary>A double click on an element of a wizard step, which the small frames show only in part.</summary>
    Private Sub DoubleClick(element As IWebElement)
        ' Scrolling first brings the element into the visible part of the small frame so the
        ' double click can reach it.
        CType(_driver, IJavaScriptExecutor).ExecuteScript("arguments[0].scrollIntoView()", element)
        ' Call is needed in Visual Basic to invoke a method directly on a New expression.
        Call New Actions(_driver).DoubleClick(element).Perform()
    End Sub

    <Fact>
    Public Sub WizardCreatesAnApplicationThroughItsSteps()
        NameNewApplication("Parks")

        AddMapService()
        ' Each name is the step page that Next must reach in turn; the empty call that follows
        ' clicks Finish.
        NextTo("SelectTasksStep", "SelectMapElementsStep", "SelectPagePropertiesStep", "LocalServersStep", "SummaryStep")
        NextTo()

        Assert.NotNull(_site.SiteID("Parks"))
        Assert.True(File.Exists(Path.Combine(_site.AppsFolder, "Parks", "web.config")))
    End Sub

    <Fact>
    Public Sub WizardSetsACustomExtentOnThePreviewMap()
        NameNewApplication("Coast")
        AddMapService()

        ' the World map (-180,-90,180,90) drawn 600x350 px, then zoomed in about its centre
        _wait.IgnoreExceptionTypes(GetType(StaleElementReferenceException)) ' a callback replaces the whole map
        _driver.FindElement(By.Id("rdoUseCustomExtent")).Click()
        ' The World's 360 units of width fill 600 px, 0.6 units a pixel, so 350 px of height cover
        ' 210 units centred on zero, which puts the top at 105.
        _wait.Until(Function(d) d.FindElement(By.Id("txtRightY")).GetAttribute("value") = "105")
        ' The preview map arrives inline as a PNG data URI.
        Assert.StartsWith("data:image/png;base64,", _driver.FindElement(By.CssSelector("#Map2 img")).GetAttribute("src"))
        _driver.FindElement(By.Id("imgZoomSliderTop")).Click()
        ' A click at the slider's top halves the extent about its centre: 360 by 210 units become
        ' 180 by 105, hence -90,-52.5,90,52.5.
        _wait.Until(Function(d) d.FindElement(By.Id("Map2")).GetAttribute("data-extent") = "-90,-52.5,90,52.5")
        _driver.FindElement(By.Id("btnSetMapExtent")).Click()
        ' The preview panel closes once the extent has been taken.
        _wait.Until(Function(d) Not d.FindElement(By.Id("MapPreviewPanel")).Displayed)
        _driver.FindElement(By.Id("btnFinish")).Click()
        ' Finish writes the page before it enters the application in Sites.xml
        _wait.Until(Function(d) _site.SiteID("Coast") IsNot Nothing)

        Assert.Contains("Extent=""-90,-52.5,90,52.5""", File.ReadAllText(Path.Combine(_site.AppsFolder, "Coast", "default.aspx")))
    End Sub

    <Fact>
    Public Sub SettingsAreChanged()
        OpenMenuItem("Settings", "txtPortNum")
        Dim host As IWebElement = _driver.FindElement(By.Id("txtHostName"))
        host.Clear()
        host.SendKeys("localhost")
        Dim port As IWebElement = _driver.FindElement(By.Id("txtPortNum"))
        port.Clear()
        port.SendKeys("8086")
        Dim internetHost As IWebElement = _driver.FindElement(By.Id("txtInternetHostName"))
        internetHost.Clear()
        internetHost.SendKeys("gis.example.com")
        _driver.FindElement(By.Id("btnOK")).Click()
        ' The save is waited for in ApplicationBuilder.xml, the file the settings are written to.
        _wait.Until(Function(d) File.ReadAllText(Path.Combine(_site.DataFolder, "ApplicationBuilder.xml")).Contains("gis.example.com"))

        _driver.SwitchTo().DefaultContent()
        ' Reloading the whole page and reopening Settings shows the values read back from the
        ' server rather than those still in the form.
        _driver.Navigate().Refresh()
        OpenMenuItem("Settings", "txtPortNum")
        Assert.Equal("8086", _driver.FindElement(By.Id("txtPortNum")).GetAttribute("value"))
        Assert.Equal("gis.example.com", _driver.FindElement(By.Id("txtInternetHostName")).GetAttribute("value"))
    End Sub

    ''' <summary>Opens the wizard and names a new application on the web site of the web server stand-in (the settings'
    ''' default host and port may have been changed).</summary>
    Private Sub NameNewApplication(name As String)
        OpenMenuItem("WebApplicationWizard", "TabsPanel")
        WaitForStep("NewWebSiteStep", "txtSiteName")
        _driver.FindElement(By.Id("txtSiteName")).SendKeys(name)
        ' Control+A and Keys.Null replace whatever host and port the settings put in the boxes, so
        ' the application goes to localhost on port 8080.
        _driver.FindElement(By.Id("txtHostName")).SendKeys(Keys.Control & "a" & Keys.Null & "localhost")
        _driver.FindElement(By.Id("txtPortNum")).SendKeys(Keys.Control & "a" & Keys.Null & "8080")
        _driver.FindElement(By.Id("btnNext")).Click()
    End Sub

    ''' <summary>Adds the services browser's first map service on the Layers step.</summary>
    Private Sub AddMapService()
        WaitForStep("SelectLayersStep", "lstPrimaryMapResources")
        _driver.FindElement(By.Id("LinkButton1")).Click()
        ' The first data source is opened by a double click and then its first map resource is
        ' added, after which the primary list holds two options.
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=DataSource]"))))
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=MapResource]"))))
        _wait.Until(Function(d) d.FindElements(By.CssSelector("#lstPrimaryMapResources option")).Count = 2)
    End Sub

    ''' <summary>Adds the task Search Attributes on the Tasks step.</summary>
    Private Sub AddSearchAttributesTask()
        _driver.FindElement(By.Id("LinkButton1")).Click()
        _wait.Until(Function(d) d.FindElement(By.XPath("//*[@id='AvailableTasks']//span[.='Search Attributes']"))).Click()
        ' OK is enabled only after a task is selected, so it is waited for before the click.
        _wait.Until(Function(d) d.FindElement(By.Id("btnAvailableTasksOk")).Enabled)
        _driver.FindElement(By.Id("btnAvailableTasksOk")).Click()
        ' The exact text means the new task is the only entry among the selected tasks.
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedTasks")).Text = "Search Attributes")
    End Sub

    ''' <summary>Next through the steps; with no step left, Finish and back to the list of applications.</summary>
    Private Sub NextTo(ParamArray stepPages As String())
        For Each stepPage As String In stepPages
            ' Every step page has btnFinish, so finding it on a frame with the right path shows
            ' the step has loaded.
            _driver.FindElement(By.Id("btnNext")).Click()
            WaitForStep(stepPage, "btnFinish")
        Next
        ' Finish is clicked only by a call with no step names: NextTo("A", "B") presses Next twice
        ' and stops, while NextTo() finishes and waits for the applications list.
        If stepPages.Length > 0 Then Return
        _driver.FindElement(By.Id("btnFinish")).Click()
        _wait.Until(Function(d)
                        d.SwitchTo().DefaultContent()
                        d.SwitchTo().Frame("ContentFrame")
                        ' Counting first keeps FindElement from being called before the list
                        ' exists.
                        Return d.FindElements(By.Id("SitesListingPanel")).Count > 0 AndAlso d.FindElement(By.Id("SitesListingPanel")).Text.Contains(" of ")
                    End Function)
    End Sub

    <Fact>
    Public Sub WizardEditsAnApplicationByNext()
        OpenMenuItem("ManageWebApplications", "SitesListingPanel")
        _driver.FindElement(By.Id(ShowApplication("App10") & "_EditBtn")).Click()
        WaitForStep("NewWebSiteStep", "txtSiteName")
        ' Next on the first step keeps the application's name and moves on to the Layers step.
        _driver.FindElement(By.Id("btnNext")).Click()
        AddMapService()
        NextTo("SelectTasksStep", "SelectMapElementsStep", "SelectPagePropertiesStep")
        ' The title box is filled with Lake Views, and Tab moves focus out of it before the next
        ' Next.
        _driver.FindElement(By.Id("txtTitle")).SendKeys(Keys.Control & "a" & Keys.Null & "Lake Views" & Keys.Tab)
        NextTo("LocalServersStep", "SummaryStep")
        NextTo()

        Assert.Contains("<title>Lake Views</title>", File.ReadAllText(Path.Combine(_site.AppsFolder, "App10", "default.aspx")))
    End Sub

    <Fact>
    Public Sub WizardConfiguresATasksTitle()
        NameNewApplication("Ponds")
        AddMapService()
        NextTo("SelectTasksStep")
        AddSearchAttributesTask()
        _driver.FindElement(By.Id("btnConfigure")).Click()
        Dim title As IWebElement = _wait.Until(Function(d) d.FindElement(By.Id("taskConfigurator_title")))
        ' The box exists before the configurator is shown, so its visibility is waited for
        ' separately before typing.
        _wait.Until(Function(d) title.Displayed)
        title.SendKeys(Keys.Control & "a" & Keys.Null & "Find Ponds")
        _driver.FindElement(By.CssSelector("#taskConfigurator input[value=OK]")).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedTasks")).Text = "Find Ponds")
        NextTo()

        Assert.Contains("Title=""Find Ponds""", File.ReadAllText(Path.Combine(_site.AppsFolder, "Ponds", "default.aspx")))
    End Sub
End Class
