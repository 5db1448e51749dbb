Imports System.IO
Imports System.Text.RegularExpressions
Imports OpenQA.Selenium

''' <summary>The Tasks step's Supporting services dialog: Add opens the services browser, Delete removes the selected service.</summary>
Partial Public Class BrowserTests

    <Fact>
    Public Sub SupportingServicesAddAndDeleteAGeocodeServiceThatFinishWrites()
        NameNewApplication("Marina")
        AddMapService()
        NextTo("SelectTasksStep")
        ' Clicking this link brings up the dialog; the wait holds until its Add button is shown.
        _driver.FindElement(By.Id("LinkButton3")).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("cmdAddService")).Displayed)
        _driver.FindElement(By.Id("cmdAddService")).Click()
        ' Each double-click descends one level of the browser: data source, then folder, then the
        ' geocode service. Each wait lets the callback render the next level.
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=DataSource]"))))
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=Folder]"))))
        ' Kept so it can be double-clicked again after the delete. This works only while the
        ' browser keeps this folder open and the element stays in the page.
        Dim addresses As IWebElement = _wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=GeocodeResource]")))
        DoubleClick(addresses)
        ' An exact text of "Addresses" shows that the pick arrived and that only one service is
        ' listed.
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedServicesTree")).Text = "Addresses")
        Assert.True(_driver.FindElement(By.Id("SelectedTasksPanel")).Displayed)

        ' Selecting the service's span tells Delete which service to remove; an empty tree
        ' afterwards means it is gone.
        _driver.FindElement(By.XPath("//*[@id='SelectedServicesTree']//span[.='Addresses']")).Click()
        _driver.FindElement(By.Id("cmdDeleteService")).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedServicesTree")).Text = "")
        ' the browser still shows the folder City
        _driver.FindElement(By.Id("cmdAddService")).Click()
        DoubleClick(addresses)
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedServicesTree")).Text = "Addresses")
        ' picked again, it is not added a second time
        _driver.FindElement(By.Id("cmdAddService")).Click()
        DoubleClick(addresses)
        ' its settings show Show all candidates: False for a new service, True once chosen and the service selected again
        Dim showsAll = Function(shown As String) As Boolean
                           _driver.FindElement(By.XPath("//*[@id='SelectedServicesTree']//span[.='Addresses']")).Click()
                           Return _driver.FindElements(By.CssSelector("#ddlShowAll option:checked")).Any(Function(o) o.Text = shown)
                       End Function
        _wait.Until(Function(d) showsAll("False"))
        _driver.FindElement(By.Id("rbGeocodeCustomSettings")).Click()
        ' Picks the list's second option, which the following wait expects to read True.
        _driver.FindElement(By.CssSelector("#ddlShowAll option:nth-child(2)")).Click()
        _wait.Until(Function(d) showsAll("True"))
        _driver.FindElement(By.Id("btnSelectedTasksOk")).Click()
        NextTo()

        Dim page As String = File.ReadAllText(Path.Combine(_site.AppsFolder, "Marina", "default.aspx"))
        ' A single match in the written page shows that the repeated pick added no duplicate item.
        Assert.Single(Regex.Matches(page, "<esri:GeocodeResourceItem "))
        ' The resource definition carries the folder and service path, URL-encoded.
        Assert.Matches("<esri:GeocodeResourceItem [^>]*Name=""Addresses""[^>]*ResourceDefinition=City%2FAddresses%2FGeocodeServer", page)
        Assert.Matches("<esri:GeocodeResourceItem [^>]*ShowAllCandidates=""True""", page)
    End Sub
End Class
