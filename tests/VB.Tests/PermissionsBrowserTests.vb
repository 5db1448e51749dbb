Imports System.IO
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Interactions
Imports OpenQA.Selenium.Support.UI

''' <summary>The permissions dialog of Manage Web Applications (Framework/UserControls/Permissions/Permissions.ascx).</summary>
Partial Public Class BrowserTests

    ''' <summary>
    ''' Shows the application in the Manage Web Applications listing and opens its permissions
    ''' dialog from either the lock icon or the context menu. It waits until the dialog shows the
    ''' application's name, so later steps act on a loaded dialog, and returns the application's ID.
    ''' </summary>
    Private Function OpenPermissions(name As String, fromContextMenu As Boolean) As String
        OpenMenuItem("ManageWebApplications", "SitesListingPanel")
        Dim id As String = ShowApplication(name)
        If fromContextMenu Then
            ' A right-click on the application's label opens the context menu that holds
            ' EditPermissionsLink.
            Call New Actions(_driver).ContextClick(_driver.FindElement(By.Id("SiteManager_Label_" & id))).Perform()
            _driver.FindElement(By.Id("EditPermissionsLink")).Click()
        Else
            _driver.FindElement(By.Id("ServiceRow_EditPermissions_" & id)).Click()
        End If
        _wait.Until(Function(d) d.FindElement(By.Id("PermissionsSiteName")).Text = name)
        Return id
    End Function

    Private Sub AddRule(action As String, type As String, name As String)
        ' Options are chosen by their visible text, and the controls are matched by contains or
        ' ends-with on their IDs, since the rendered IDs carry a prefix before the control name.
        _driver.FindElement(By.XPath("//select[contains(@id,'lstPermissionsAction')]/option[.='" & action & "']")).Click()
        _driver.FindElement(By.XPath("//select[contains(@id,'lstPermissionsType')]/option[.='" & type & "']")).Click()
        _driver.FindElement(By.CssSelector("input[id$=txtPermissionsName]")).SendKeys(name)
        _driver.FindElement(By.CssSelector("input[id$=btnPermissionsAdd]")).Click()
    End Sub

    <Fact>
    Public Sub PermissionsAreSavedFromTheLockIconAndShownAgainFromTheContextMenu()
        OpenPermissions("App10", False)
        AddRule("Allow", "Role", "Editors")
        AddRule("Deny", "User", "LOCAL\guest")
        _driver.FindElement(By.CssSelector("input[id$=btnPermissionsOk]")).Click()
        ' Waiting for the dialog to hide means the save has finished before the dialog is
        ' reopened.
        _wait.Until(Function(d) Not d.FindElement(By.Id("PermissionsSiteName")).Displayed)

        OpenPermissions("App10", True)
        ' Waiting for two rows shows the reopened dialog has loaded the saved rules.
        _wait.Until(Function(d) d.FindElements(By.CssSelector("#PermissionsRules tr")).Count = 2)

        ' The row texts are joined by vbLf, in the order the rules were added.
        Assert.Equal("Allow Role: Editors Remove" & vbLf & "Deny User: LOCAL\guest Remove", _driver.FindElement(By.Id("PermissionsRules")).Text)
        Dim config As String = File.ReadAllText(Path.Combine(_site.AppsFolder, "App10", "web.config"))
        Assert.Contains("<allow roles=""Editors"" />", config)
        Assert.Contains("<deny users=""LOCAL\guest"" />", config)

        ' one removed and saved over the rules the web.config holds
        _driver.FindElement(By.CssSelector("#PermissionsRules a")).Click()
        _driver.FindElement(By.CssSelector("input[id$=btnPermissionsOk]")).Click()
        _wait.Until(Function(d) Not d.FindElement(By.Id("PermissionsSiteName")).Displayed)
        config = File.ReadAllText(Path.Combine(_site.AppsFolder, "App10", "web.config"))
        Assert.DoesNotContain("Editors", config)
        Assert.Contains("<deny users=""LOCAL\guest"" />", config)
    End Sub

    <Fact>
    Public Sub AnEmptyNameIsRefusedWithAMessage()
        Dim config As String = File.ReadAllText(Path.Combine(_site.AppsFolder, "App01", "web.config"))
        OpenPermissions("App01", False)
        ' A name made only of spaces counts as empty.
        AddRule("Allow", "User", "  ")

        Assert.True(_driver.FindElement(By.Id("PermissionsMessage")).Displayed)
        ' The refused rule adds no row, and after Cancel the web.config is byte for byte what it
        ' was.
        Assert.Empty(_driver.FindElements(By.CssSelector("#PermissionsRules tr")))
        _driver.FindElement(By.CssSelector("input[id$=btnPermissionsCancel]")).Click()
        Assert.False(_driver.FindElement(By.Id("PermissionsSiteName")).Displayed)
        Assert.Equal(config, File.ReadAllText(Path.Combine(_site.AppsFolder, "App01", "web.config")))
    End Sub
End Class
