Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The jobs of the web application wizard (Modules/Applications/WebApplicationWizard.aspx and its steps), each sent
''' the way the pages send them: the steps' callbacks and page methods, then the wizard's Finish or Cancel callback
''' with the form of the wizard page as loaded at the start (loading it again starts a new wizard).
''' </summary>
<Collection("Manager site")>
Public Class WebApplicationWizardTests
    Private Const Wizard As String = "/Modules/Applications/WebApplicationWizard.aspx"
    Private Const Steps As String = "/Modules/Applications/Wizard/"
    Private ReadOnly _site As ManagerSiteFixture
    Private _wizardFields As Dictionary(Of String, String)
    Private _wizardPage As String

    Public Sub New(site As ManagerSiteFixture)
        _site = site
    End Sub

    ''' <summary>Loads the wizard (new, or editing the application of siteID) and keeps its form.</summary>
    Private Sub StartWizard(Optional siteID As String = Nothing)
        _wizardPage = _site.Fetch(Wizard & If(siteID Is Nothing, "", "?siteID=" & siteID))
        _wizardFields = ManagerSiteFixture.HiddenFields(_wizardPage)
    End Sub

    Private Function Send(page As String, fields As Dictionary(Of String, String), target As String, argument As String) As String
        Return _site.Callback(page, fields, target, argument)
    End Function

    ''' <summary>A callback of a step, with the form of the step loaded once before.</summary>
    Private Function StepCallback(stepName As String, target As String, argument As String, Optional fields As Dictionary(Of String, String) = Nothing) As String
        If fields Is Nothing Then fields = ManagerSiteFixture.HiddenFields(_site.Fetch(Steps & stepName & ".aspx"))
        Return Send(Steps & stepName & ".aspx", fields, target, argument)
    End Function

    ''' <summary>What a page's script gets from one of its page methods (ScriptManager's PageMethods): a JSON post.</summary>
    Private Function PageMethod(path As String, json As String) As String
        Return Regex.Unescape(_site.Send(path, json, "application/json; charset=utf-8"))
    End Function

    ''' <summary>The general step's Next: checks host, port and name and loads the template.</summary>
    Private Function Validate(name As String, Optional host As String = "localhost", Optional port As String = "8080") As String
        Return StepCallback("NewWebSiteStep", "btnIsValidWebApplication",
            String.Format("hostName={0}&portNum={1}&virtualDir={2}&templateLanguage=MapViewer (C#)&templateLoaded=false", host, port, name))
    End Function

    ''' <summary>Picks a map service in a step's services browser (the data source, then its folder City).</summary>
    Private Sub PickMapService(stepName As String, fields As Dictionary(Of String, String), itemValue As String)
        StepCallback(stepName, "dataSourceDiscovery$ServicesBrowser", "EventArg=browserItemDblClick&itemType=DataSource&itemValue=0&contentsDivId=c&itemDisplayName=d", fields)
        StepCallback(stepName, "dataSourceDiscovery$ServicesBrowser", "EventArg=browserItemDblClick&itemType=Folder&itemValue=0/1&contentsDivId=c&itemDisplayName=City", fields)
        StepCallback(stepName, "dataSourceDiscovery$ServicesBrowser", "EventArg=okClicked&itemType=MapResource&itemValue=" & itemValue, fields)
    End Sub

    ''' <summary>Picks map services in the layers step's browser.</summary>
    Private Sub AddMapServices(ParamArray itemValues As String())
        Dim fields As Dictionary(Of String, String) = ManagerSiteFixture.HiddenFields(_site.Fetch(Steps & "SelectLayersStep.aspx"))
        For Each itemValue As String In itemValues
            PickMapService("SelectLayersStep", fields, itemValue)
        Next
    End Sub

    ''' <summary>Selects a task in the tasks step's list of available tasks and adds it.</summary>
    Private Function AddTask(displayName As String) As String
        Dim html As String = _site.Fetch(Steps & "SelectTasksStep.aspx")
        Dim fields As Dictionary(Of String, String) = ManagerSiteFixture.HiddenFields(html)
        Dim node As String = Regex.Match(html, "<li id=""(n\w+)""[^>]*><img[^>]*/><span title=""" & displayName & """ ondblclick=""AvailableTasks_OnPicked").Groups(1).Value
        StepCallback("SelectTasksStep", "AvailableTasks", "EventArg=nodeSelected&NodeID=" & node, fields)
        Return StepCallback("SelectTasksStep", "btnAddTask", "", fields)
    End Function

    Private Function SetTitle(title As String) As String
        Return PageMethod(Steps & "SelectPagePropertiesStep.aspx/SetWebApplicationPageTitle", "{""titleText"":""" & title & """,""randomNumber"":""1""}")
    End Function

    Private Function IsValidState() As String
        Return PageMethod(Wizard & "/IsWebApplicationInValidState", "{""randomNumber"":""1""}")
    End Function

    ''' <summary>
    ''' Finish with the web site as the wizard page's script holds it; after the general step's answer
    ''' ("success::physical folder::template folder") the script has put the name, path, address and folders in.
    ''' </summary>
    Private Function Finish(Optional name As String = Nothing, Optional validation As String = Nothing) As String
        Dim website As String = Regex.Match(_wizardPage, "ApplicationBuilderWizard.WebSite = (\{.*\}); ").Groups(1).Value
        Dim templateDir As String = Regex.Match(_wizardPage, "TemplateDirectoryPath = '(.*)'; ").Groups(1).Value.Replace("\\", "\")
        If validation IsNot Nothing Then
            Dim parts As Match = Regex.Match(validation, "ValidationOnReturn\('success::(.*)::(.*)'\)")
            website = Regex.Replace(website, """(Name|Path)"":""""", """$1"":""" & name & """")
            website = Regex.Replace(website, """InternetHost"":""[^""]*""", """InternetHost"":""localhost""")
            website = website.Replace("""PhysicalPath"":""""", """PhysicalPath"":""" & parts.Groups(1).Value.Replace("\", "\\") & """")
            templateDir = parts.Groups(2).Value
        End If
        Return Send(Wizard, _wizardFields, "btnFinishWizardCallbackButton", "opensite=false&website=" & website & "&templateDir=" & templateDir)
    End Function

    Private Function CreateApplication(name As String) As String
        StartWizard()
        Dim validation As String = Validate(name)
        AddMapServices("0/0", "0/1/1")
        PageMethod(Steps & "SelectMapElementsStep.aspx/ToggleMapElementVisibility", "{""mapElementName"":""Toc"",""isVisible"":true,""randomNumber"":""1""}")
        AddTask("Search Attributes")
        SetTitle("Town Parcels")
        Return Finish(name, validation)
    End Function

    Private Function PageOf(name As String) As String
        Return File.ReadAllText(Path.Combine(_site.AppsFolder, name, "default.aspx"))
    End Function

    <Fact>
    Public Sub CreatingAnApplicationWritesItsServicesMapElementAndTask()
        Dim preview As String = Path.Combine(_site.Root, "003_ASP", "src", "Framework", "images", "applications", "localhost_8080_Harbour.png")
        Try
            Dim reply As String = CreateApplication("Harbour")

            Assert.Contains("ApplicationBuilderWizard.OnSuccessfulPublish();", reply)
            Dim page As String = PageOf("Harbour")
            Assert.Contains("<esri:MapResourceItem", page)
            Assert.Contains("Name=""World"" Definition=""DataSourceType=ArcGIS%20Server%20Internet", page)
            Assert.Contains("Name=""Parcels""", page)
            Assert.Contains("<esri:Toc ID=""Toc1"" runat=""server"" BuddyControl=""Map1""", page)
            Assert.Contains("<%--MAP_ELEMENT_COMMENT<esri:OverviewMap ID=""OverviewMap1"" runat=""server"" />--%>", page)
            Assert.Matches("<esri:TaskManager ID=""TaskManager1"" runat=""server"">\s*<esri:SearchAttributesTask Title=""Search Attributes"" ID=""SearchAttributesTask1"" runat=""server"" />", page)
            Assert.Contains("<title>Town Parcels</title>", page)
            Assert.Contains("<add key=""LastUpdated""", File.ReadAllText(Path.Combine(_site.AppsFolder, "Harbour", "web.config")))
            Assert.Contains("<InternetHost>localhost</InternetHost>", File.ReadAllText(Path.Combine(_site.DataFolder, "Sites.xml")))
            Assert.NotNull(_site.SiteID("Harbour"))
            Assert.True(_site.HasVirtualDirectory("Harbour"))
            Assert.True(File.Exists(preview))
        Finally
            File.Delete(preview)
        End Try
    End Sub

    <Fact>
    Public Sub EditingAnApplicationChangesItsTitleAndKeepsTheRest()
        CreateApplication("Quay")
        Dim id As String = _site.SiteID("Quay")

        StartWizard(id)
        Dim properties As String = _site.Fetch(Steps & "SelectPagePropertiesStep.aspx")
        Assert.Contains("value=""Town Parcels"" name=""txtTitle""", properties)
        Assert.Contains("SetWebSiteTheme(&#39;Blue_Bridge&#39;, this);", properties)
        Assert.Contains("SetThemeBackgroundImage(", properties)
        SetTitle("Quay Parcels")
        Dim reply As String = Finish()

        Assert.Contains("ApplicationBuilderWizard.OnSuccessfulPublish();", reply)
        Dim page As String = PageOf("Quay")
        Assert.Contains("<title>Quay Parcels</title>", page)
        Assert.Contains("<asp:Label ID=""PageTitle"" runat=""server"" Text=""Quay Parcels"" />", page)
        Assert.Contains("Name=""Parcels""", page)
        Assert.Contains("<esri:SearchAttributesTask", page)
        Assert.Equal(id, _site.SiteID("Quay"))
        File.Delete(Path.Combine(_site.Root, "003_ASP", "src", "Framework", "images", "applications", "localhost_8080_Quay.png"))
    End Sub

    ' The general step names what is wrong with the name, host or port; Finish is refused without a map service and
    ' with a task whose supporting service is missing.
    <Fact>
    Public Sub TheStepsChecksGiveTheirMessages()
        StartWizard()
        Assert.Contains("ValidationOnReturn('appNameError::Please enter a name for the web application.')", Validate(""))
        Assert.Contains("ValidationOnReturn('appNameError::A virtual directory with this name already exists.')", Validate("App12"))
        Assert.Contains("ValidationOnReturn('appNameError::The name contains characters that are not allowed.')", Validate("a*b"))
        Assert.Contains("ValidationOnReturn('webServerError::The host name is not valid.')", Validate("Pier", "elsewhere"))
        Assert.Contains("ValidationOnReturn('webServerError::The port number is not valid.')", Validate("Pier", port:="80x"))

        Assert.Contains("ValidationOnReturn('success::", Validate("Pier"))
        Assert.Equal("{""d"":""invalidmapresources""}", IsValidState())
        AddMapServices("0/0")
        AddTask("Find Address")
        Assert.Equal("{""d"":""invalidtaskconfiguration:::-Find Address: The task needs a service of a GeocodeResourceManager.<br />""}", IsValidState())
        Assert.False(Directory.Exists(Path.Combine(_site.AppsFolder, "Pier")))
    End Sub

    <Fact>
    Public Sub CancellingClearsTheWizardsState()
        StartWizard()
        Validate("Jetty")
        Assert.Contains("value=""Jetty"" name=""txtSiteName""", _site.Fetch(Steps & "NewWebSiteStep.aspx"))

        Dim reply As String = Send(Wizard, _wizardFields, "btnCancelWizardCallbackButton", "")

        Assert.Contains("ApplicationBuilderWizard.CancelWizard_OnReturn();", reply)
        Assert.DoesNotContain("Jetty", _site.Fetch(Steps & "NewWebSiteStep.aspx"))
    End Sub

    ''' <summary>What the upload frame's form sends: its fields and the chosen file as multipart/form-data.</summary>
    Private Function Upload(fileName As String) As String
        Const page As String = Steps & "ImageUpload.aspx"
        Dim fields As Dictionary(Of String, String) = ManagerSiteFixture.HiddenFields(_site.Fetch(page))
        fields("btnUpload") = "Upload"
        Dim boundary As String = "----" & Guid.NewGuid().ToString("N")
        Dim body As New StringBuilder()
        For Each field As KeyValuePair(Of String, String) In fields
            body.AppendFormat("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""" & vbCrLf & vbCrLf & "{2}" & vbCrLf, boundary, field.Key, field.Value)
        Next
        body.AppendFormat("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""uploadImage""; filename=""{1}""" & vbCrLf &
            "Content-Type: application/octet-stream" & vbCrLf & vbCrLf & "image bytes" & vbCrLf & "--{0}--" & vbCrLf, boundary, fileName)
        Return _site.Send(page, body.ToString(), "multipart/form-data; boundary=" & boundary)
    End Function

    ' The navigation configurator's upload frame stores an image in the images folder of the web application that the
    ' wizard edits, whatever folder fields the frame posts; other files are refused.
    <Fact>
    Public Sub AnUploadedImageIsStoredAndOtherFilesRefused()
        CreateApplication("Uploads")
        File.Delete(Path.Combine(_site.Root, "003_ASP", "src", "Framework", "images", "applications", "localhost_8080_Uploads.png"))
        StartWizard(_site.SiteID("Uploads"))
        Dim folder As String = Path.Combine(_site.AppsFolder, "Uploads", "images")

        Assert.Contains("UploadSuccess('arrow.png');", Upload("arrow.png"))
        Assert.Equal("image bytes", File.ReadAllText(Path.Combine(folder, "arrow.png")))
        Assert.Contains("UploadFailure('Please enter a valid image file (gif, jpg or png).');", Upload("notes.txt"))
        Assert.False(File.Exists(Path.Combine(folder, "notes.txt")))
    End Sub

    ' A separate service picked for the overview map goes into a resource manager of its own, and the map keeps its
    ' services.
    <Fact>
    Public Sub TheOverviewMapTakesASeparateServiceAndTheMapKeepsItsOwn()
        StartWizard()
        Dim validation As String = Validate("Lagoon")
        AddMapServices("0/0")
        PageMethod(Steps & "SelectMapElementsStep.aspx/ToggleMapElementVisibility", "{""mapElementName"":""OverviewMap"",""isVisible"":true,""randomNumber"":""1""}")
        Dim fields As Dictionary(Of String, String) = ManagerSiteFixture.HiddenFields(_site.Fetch(Steps & "SelectMapElementsStep.aspx"))
        PickMapService("SelectMapElementsStep", fields, "0/1/1")
        Finish("Lagoon", validation)
        File.Delete(Path.Combine(_site.Root, "003_ASP", "src", "Framework", "images", "applications", "localhost_8080_Lagoon.png"))

        Dim page As String = PageOf("Lagoon")
        Assert.Contains("<esri:OverviewMap ID=""OverviewMap1"" runat=""server"" MapResourceManager=""MapResourceManager2"" OverviewMapResource=""Parcels""", page)
        Assert.Matches("ID=""MapResourceManager1"" runat=""server"">\s*<ResourceItems>\s*<esri:MapResourceItem [^>]*Name=""World""", page)
        Assert.Matches("ID=""MapResourceManager2"" runat=""server"">\s*<ResourceItems>\s*<esri:MapResourceItem [^>]*Name=""Parcels""", page)
    End Sub
End Class
