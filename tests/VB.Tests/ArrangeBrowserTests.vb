Imports System.IO
Imports OpenQA.Selenium

''' <summary>The arrows of the wizard's Layers and Tasks steps and the Tasks step's folders.</summary>
Partial Public Class BrowserTests

    ''' <summary>Clicks an arrow once the selection has enabled it.</summary>
    Private Sub ClickArrow(id As String)
        ' The arrows stay on the page while disabled and reach full opacity only once a selection
        ' enables them, so waiting for "1" keeps the click from landing on a dead arrow; the
        ' button is found again for the click rather than reused from the wait.
        _wait.Until(Function(d) d.FindElement(By.Id(id)).GetCssValue("opacity") = "1")
        _driver.FindElement(By.Id(id)).Click()
    End Sub

    ''' <summary>
    ''' AddMapService leaves the primary list at two options; adding Streets takes it to three, and
    ''' Up must then put Streets ahead of the first service, both in the tree and in the written
    ''' page.
    ''' </summary>
    <Fact>
    Public Sub WizardMovesAMapServiceUp()
        NameNewApplication("Harbor")
        AddMapService()
        _driver.FindElement(By.Id("LinkButton1")).Click()
        ' Streets sits inside the City folder of the services browser, so the folder is opened
        ' first.
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=Folder][itemdisplayname=City]"))))
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=MapResource][itemdisplayname=Streets]"))))
        _wait.Until(Function(d) d.FindElements(By.CssSelector("#lstPrimaryMapResources option")).Count = 3)
        ' Clicking Streets in the selected tree makes it the entry that Up moves.
        _driver.FindElement(By.XPath("//*[@id='SelectedMapServicesTree']//span[.='Streets']")).Click()
        ' its properties show once the server has it selected
        _wait.Until(Function(d) d.FindElement(By.TagName("body")).Text.Contains("City/Streets/MapServer"))
        _driver.FindElement(By.Id("btnUp")).Click()
        ' Carriage returns are dropped before comparing, so the tree's text must read exactly
        ' Streets and then World, one per line.
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedMapServicesTree")).Text.Replace(vbCr, "") = "Streets" & vbLf & "World")
        _driver.FindElement(By.Id("btnFinish")).Click()
        ' Finish writes default.aspx before Sites.xml gets the entry, so a known ID means the page
        ' can be read.
        _wait.Until(Function(d) _site.SiteID("Harbor") IsNot Nothing)

        Dim page As String = File.ReadAllText(Path.Combine(_site.AppsFolder, "Harbor", "default.aspx"))
        ' Streets must occur and come before World: with Streets at 500 and World at 900 the range
        ' is 0 to 899; a missing Streets gives -1 and a missing World makes the upper bound -2,
        ' and both fail.
        Assert.InRange(page.IndexOf("Name=""Streets"""), 0, page.IndexOf("Name=""World""") - 1)
    End Sub

    <Fact>
    Public Sub WizardMovesATaskIntoANewFolder()
        NameNewApplication("Marsh")
        AddMapService()
        NextTo("SelectTasksStep")
        AddSearchAttributesTask()
        ' the server renames its selected node: the task is clicked once every callback has answered (counted here)
        CType(_driver, IJavaScriptExecutor).ExecuteScript("var send = XMLHttpRequest.prototype.send; window.openCallbacks = 0; " &
            "XMLHttpRequest.prototype.send = function() { openCallbacks++; this.addEventListener('loadend', function() { openCallbacks--; }); return send.apply(this, arguments); };")
        ' The counting script is installed before this click, so the new folder's own callbacks
        ' are counted too.
        _driver.FindElement(By.Id("btnAddFolder")).Click()
        ' the new folder's name typed in place
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.XPath("//*[@id='SelectedTasks']//span[.='New Folder']"))))
        ' Control+A selects the default name, Keys.Null releases Control so the new name is typed
        ' plainly, and Enter commits it.
        _driver.FindElement(By.CssSelector("#SelectedTasks input")).SendKeys(Keys.Control & "a" & Keys.Null & "Finders" & Keys.Enter)
        _wait.Until(Function(d) d.FindElements(By.XPath("//*[@id='SelectedTasks']//span[.='Finders']")).Count = 1 AndAlso
                                CLng(CType(d, IJavaScriptExecutor).ExecuteScript("return openCallbacks")) = 0)
        _driver.FindElement(By.XPath("//*[@id='SelectedTasks']//span[.='Search Attributes']")).Click()
        ClickArrow("btnRight")
        ' The task counts as moved only when its span sits inside the list item whose own span is
        ' Finders.
        _wait.Until(Function(d) d.FindElements(By.XPath("//*[@id='SelectedTasks']//li[span='Finders']//span[.='Search Attributes']")).Count = 1)
        NextTo()

        Assert.Contains("Title=""Search Attributes"" NavigationPath=""Finders""", File.ReadAllText(Path.Combine(_site.AppsFolder, "Marsh", "default.aspx")))
    End Sub

    <Fact>
    Public Sub WizardRemovesATaskFromItsFolder()
        NameNewApplication("Marten")
        AddMapService()
        NextTo("SelectTasksStep")
        AddSearchAttributesTask()
        _driver.FindElement(By.Id("btnAddFolder")).Click()
        ' This test has no callback counter, so it waits only for the folder to show before it
        ' selects the task.
        _wait.Until(Function(d) d.FindElements(By.XPath("//*[@id='SelectedTasks']//span[.='New Folder']")).Count = 1)
        _driver.FindElement(By.XPath("//*[@id='SelectedTasks']//span[.='Search Attributes']")).Click()
        ClickArrow("btnRight")
        _wait.Until(Function(d) d.FindElements(By.XPath("//*[@id='SelectedTasks']//li[span='New Folder']//span[.='Search Attributes']")).Count = 1)
        ' the task in the folder is still the selected one, so the arrow out of it is on
        _wait.Until(Function(d) d.FindElement(By.Id("btnLeft")).GetCssValue("opacity") = "1")
        _driver.FindElement(By.Id("LinkButton2")).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("btnRemoveTaskOK")).Displayed)
        _driver.FindElement(By.Id("btnRemoveTaskOK")).Click()
        ' After the removal the tree's whole text is the folder's name, so the task is gone and
        ' the empty folder stays.
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedTasks")).Text = "New Folder")
        NextTo()

        Assert.DoesNotContain("SearchAttributesTask", File.ReadAllText(Path.Combine(_site.AppsFolder, "Marten", "default.aspx")))
    End Sub
End Class
