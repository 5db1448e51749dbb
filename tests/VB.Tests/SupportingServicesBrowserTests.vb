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
        _driver.FindElement(By.Id("LinkButton3")).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("cmdAddService")).Displayed)
        _driver.FindElement(By.Id("cmdAddService")).Click()
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=DataSource]"))))
        DoubleClick(_wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=Folder]"))))
        Dim addresses As IWebElement = _wait.Until(Function(d) d.FindElement(By.CssSelector("div[itemType=GeocodeResource]")))
        DoubleClick(addresses)
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedServicesTree")).Text = "Addresses")
        Assert.True(_driver.FindElement(By.Id("SelectedTasksPanel")).Displayed)

        _driver.FindElement(By.XPath("//*[@id='SelectedServicesTree']//span[.='Addresses']")).Click()
        _driver.FindElement(By.Id("cmdDeleteService")).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedServicesTree")).Text = "")
        ' the browser still shows the folder City
        _driver.FindElement(By.Id("cmdAddService")).Click()
        DoubleClick(addresses)
        _wait.Until(Function(d) d.FindElement(By.Id("SelectedServicesTree")).Text = "Addresses")
        _driver.FindElement(By.Id("btnSelectedTasksOk")).Click()
        NextTo()

        Dim page As String = File.ReadAllText(Path.Combine(_site.AppsFolder, "Marina", "default.aspx"))
        Assert.Single(Regex.Matches(page, "<esri:GeocodeResourceItem "))
        Assert.Matches("<esri:GeocodeResourceItem [^>]*Name=""Addresses""[^>]*ResourceDefinition=City%2FAddresses%2FGeocodeServer", page)
    End Sub
End Class
