Imports System.IO
Imports OpenQA.Selenium

''' <summary>The wizard's Local Servers step: the account that an application with a local server's service runs as.</summary>
Partial Public Class BrowserTests

    <Fact>
    Public Sub LocalServersStepSetsTheAccountOfAnApplicationWithALocalService()
        NameNewApplication("Wharf")

        ' a local server on this machine, and one of its services
        WaitForStep("SelectLayersStep", "lstPrimaryMapResources")
        _driver.FindElement(By.Id("LinkButton1")).Click()
        _wait.Until(Function(d) d.FindElement(By.LinkText("Add server"))).Click()
        _driver.FindElement(By.XPath("//select[contains(@id,'dataSourceTypes')]/option[.='ArcGIS Server Local']")).Click()
        _driver.FindElement(By.CssSelector("input[id$='Local_definition']")).SendKeys("localhost")
        _driver.FindElement(By.CssSelector("[id$='Definer_ArcGIS Server Local'] input[value=OK]")).Click()
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=MapResource]"))))
        _wait.Until(Function(d) d.FindElements(By.CssSelector("#lstPrimaryMapResources option")).Count = 2)

        NextTo("SelectTasksStep", "SelectMapElementsStep", "SelectPagePropertiesStep", "LocalServersStep")
        _wait.Until(Function(d) d.FindElement(By.Id("lnkChange")).Displayed)
        ' the step's script also fills the account's box from a page method: a name typed before its answer is overwritten
        _wait.Until(Function(d) CLng(CType(d, IJavaScriptExecutor).ExecuteScript(
            "return performance.getEntriesByType('resource').filter(function(e) { return /GetWebApplicationUserIdentityUserName/.test(e.name); }).length")) > 0)
        _driver.FindElement(By.Id("lnkChange")).Click()
        _driver.FindElement(By.Id("txtUserName")).SendKeys(Keys.Control & "a" & Keys.Null & "LOCAL\mapuser")
        _driver.FindElement(By.Id("txtPassword")).SendKeys("Map-Pass1")
        _driver.FindElement(By.Id("lnkSave")).Click()
        _wait.Until(Function(d) Not d.FindElement(By.Id("txtUserName")).Enabled)
        NextTo()

        Dim config As String = File.ReadAllText(Path.Combine(_site.AppsFolder, "Wharf", "web.config"))
        Assert.Contains("<identity configProtectionProvider=""DataProtectionConfigurationProvider"">", config)
        Assert.DoesNotContain("Map-Pass1", config)

        ' the account is the next new application's
        NameNewApplication("Ferry")
        AddMapService()
        NextTo("SelectTasksStep", "SelectMapElementsStep", "SelectPagePropertiesStep", "LocalServersStep")
        _wait.Until(Function(d) Not d.FindElement(By.Id("lnkChange")).Displayed) ' no local service: no Change
        Assert.Equal("LOCAL\mapuser", _driver.FindElement(By.Id("txtUserName")).GetAttribute("value"))
    End Sub
End Class
