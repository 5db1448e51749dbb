Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The jobs of the wizard's layers step (Modules/Applications/Wizard/SelectLayersStep.aspx), each sent the way the
''' page sends it: callbacks of the services browser, the selected services tree, the properties panel, the layer
''' format editor and the callback buttons, against the GIS server stand-in's catalogue (stubs/GISServer/Catalog.xml,
''' the data source of App_Data/ServerConnectionInfo.xml). Each test starts a new wizard; loading the step again shows
''' what the wizard's model keeps.
''' </summary>
<Collection("Manager site")>
Public Class SelectLayersStepTests
    Private Const Page As String = "/Modules/Applications/Wizard/SelectLayersStep.aspx"
    ''' <summary>
    ''' The services browser's UniqueID, with $ as separator. Server definers are addressed by
    ''' appending $Definer_ and the server type.
    ''' </summary>
    Private Const Browser As String = "dataSourceDiscovery$ServicesBrowser"
    Private ReadOnly _site As ManagerSiteFixture
    ''' <summary>
    ''' Hidden form fields from the latest Load. They are replaced on every Load so that callbacks
    ''' post the current state.
    ''' </summary>
    Private _fields As Dictionary(Of String, String)

    Public Sub New(site As ManagerSiteFixture)
        _site = site
        ' Fetching the wizard page starts a new wizard, and Load then fills _fields before any
        ' test sends a callback.
        _site.Fetch("/Modules/Applications/WebApplicationWizard.aspx")
        Load()
    End Sub

    ''' <summary>Loads the step (from the wizard's model) and keeps its form for the callbacks that follow.</summary>
    Private Function Load() As String
        Dim html As String = _site.Fetch(Page)
        _fields = ManagerSiteFixture.HiddenFields(html)
        Return html
    End Function

    Private Function Send(target As String, argument As String) As String
        Return _site.Callback(Page, _fields, target, argument)
    End Function

    ''' <summary>Picks a service in the browser: opens the data source (and the folder) first, as the user does.</summary>
    Private Function AddService(itemValue As String) As String
        ' Item values are slash paths: "0" is the data source, "0/1" the City folder, and "0/1/0"
        ' a service inside it. "0/1/1" splits into 3 parts, so the folder is opened first, while
        ' "0/0" splits into 2 and needs only the data source opened.
        Send(Browser, "EventArg=browserItemDblClick&itemType=DataSource&itemValue=0&contentsDivId=c&itemDisplayName=d")
        If itemValue.Split("/"c).Length > 2 Then
            Send(Browser, "EventArg=browserItemDblClick&itemType=Folder&itemValue=0/1&contentsDivId=c&itemDisplayName=City")
        End If
        ' okClicked adds the service, and the reply carries the re-rendered selected services
        ' tree.
        Return Send(Browser, "EventArg=okClicked&itemType=MapResource&itemValue=" & itemValue)
    End Function

    ''' <summary>What the page's script gets from a page method (ScriptManager's PageMethods): a JSON post.</summary>
    Private Function PageMethod(body As String) As String
        ' The reply comes back as JSON wrapped in a "d" member, for example {"d":true}.
        Return _site.Send(Page & "/HasAtleastOneLayer", body, "application/json; charset=utf-8")
    End Function

    Private Shared Function NodeID(reply As String, text As String) As String
        ' Returns the li id, starting with n, of the tree node whose span text matches, or an
        ' empty string when nothing matches. The text is placed into the pattern unescaped.
        Return Regex.Match(reply, "<li id=""(n\w+)"" data-click=""\w+""[^>]*><img[^>]*><span>" & text & "<").Groups(1).Value
    End Function

    Private Shared Function ServicesInTree(html As String) As String()
        Dim names As New List(Of String)
        ' Services are the nodes drawn with the LayerGroup.gif icon. Names are returned in page
        ' order, so tests can check the order.
        For Each m As Match In Regex.Matches(html, "LayerGroup.gif"" alt="""" /><span>([^<]+)<")
            names.Add(m.Groups(1).Value)
        Next
        Return names.ToArray()
    End Function

    <Fact>
    Public Sub BrowsingTheServerListsItsMapServicesByFolderWithTheirDetails()
        Dim top As String = Send(Browser, "EventArg=browserItemDblClick&itemType=DataSource&itemValue=0&contentsDivId=c&itemDisplayName=d")
        Dim folder As String = Send(Browser, "EventArg=browserItemDblClick&itemType=Folder&itemValue=0/1&contentsDivId=c&itemDisplayName=City")
        ' generatePreview on 0/1/0, the Streets service, returns its details panel.
        Dim details As String = Send(Browser, "EventArg=generatePreview&itemType=MapResource&itemValue=0/1/0")

        ' At the top level, World is a selectable service at 0/0, and City is a folder at 0/1.
        Assert.Contains("itemValue=""0/0"" itemType=""MapResource"" itemSelectable=""true"" itemDisplayName=""World""", top)
        Assert.Contains("itemValue=""0/1"" itemType=""Folder""", top)
        Assert.Contains("itemDisplayName=""Streets""", folder)
        Assert.Contains("itemDisplayName=""Parcels""", folder)
        ' the layers step asks for map services only
        Assert.DoesNotContain("Addresses", folder)
        ' The preview shows the service's spatial reference, 3857, and its layer names.
        Assert.Contains("<td>3857</td>", details)
        Assert.Contains("Roads, Rail", details)
    End Sub

    <Fact>
    Public Sub AddingAServerStoresItUnlessUnreachableAndRemovingItForgetsIt()
        Dim file As String = Path.Combine(_site.DataFolder, "ServerConnectionInfo.xml")
        ' The connections file is saved and written back in the Finally, since both the add and
        ' the delete rewrite it.
        Dim saved As String = System.IO.File.ReadAllText(file)
        Try
            ' The 8097 address is the one expected to fail. The reply shows an error status, and
            ' nothing is stored.
            Dim unreachable As String = Send(Browser & "$Definer_ArcGIS Server Internet", "EventArg=define&definition=" & Uri.EscapeDataString("http://127.0.0.1:8097/services") & "&user=&password=&domain=")
            Assert.Contains("._displayConnectionStatus('Error:", unreachable)
            Assert.DoesNotContain("8097", System.IO.File.ReadAllText(file))

            Dim added As String = Send(Browser & "$Definer_ArcGIS Server Internet", "EventArg=define&definition=" & Uri.EscapeDataString("http://127.0.0.1:8096/more/services") & "&user=&password=&domain=")
            Assert.Contains("itemDisplayName=""World""", added)
            Assert.Contains("http://127.0.0.1:8096/more/services", System.IO.File.ReadAllText(file))

            ' The added server is taken to be the last DataSource, so its index is the count minus
            ' one. With two entries, for example, the index is 1.
            Dim index As Integer = Regex.Matches(System.IO.File.ReadAllText(file), "<DataSource ").Count - 1
            Send(Browser, "EventArg=deleteServer&itemValue=" & index & "&contentsDivId=c")
            Assert.DoesNotContain("more/services", System.IO.File.ReadAllText(file))
        Finally
            System.IO.File.WriteAllText(file, saved)
        End Try
    End Sub

    <Fact>
    Public Sub AddingAMapServiceListsItOnceAndKeepsItInTheModel()
        Dim reply As String = AddService("0/0")
        ' Adding the same service again neither lists it twice nor raises onMapResourceAdded
        ' again.
        Dim again As String = AddService("0/0")

        Assert.Equal(New String() {"World"}, ServicesInTree(reply))
        Assert.Contains("onMapResourceAdded(""World"")", reply)
        Assert.DoesNotContain("onMapResourceAdded", again)
        ' A fresh Load shows World among the options, so the service is kept in the wizard's
        ' model.
        Assert.Matches("<option value=""World"">World</option>", Load())
    End Sub

    <Fact>
    Public Sub RemovingTheSelectedMapServiceTakesItOutOfTheModel()
        AddService("0/0")
        ' The reply of the last add renders both nodes, so the World node's ID can be read from
        ' it.
        Dim reply As String = AddService("0/1/1")
        Send("SelectedMapServicesTree", "EventArg=nodeSelected&NodeID=" & NodeID(reply, "World"))

        Dim removed As String = Send("btnDelete", "")

        Assert.Contains("onMapResourceRemoved(""World"")", removed)
        Assert.Equal(New String() {"Parcels"}, ServicesInTree(Load()))
    End Sub

    <Fact>
    Public Sub MovingTheSelectedMapServiceReordersTheModel()
        AddService("0/0")
        AddService("0/1/0")
        Dim reply As String = AddService("0/1/1")
        ' Parcels is third of World, Streets, Parcels, and moving it up makes World, Parcels,
        ' Streets.
        Send("SelectedMapServicesTree", "EventArg=nodeSelected&NodeID=" & NodeID(reply, "Parcels"))

        Send("btnUpCallback", "")
        Assert.Equal(New String() {"World", "Parcels", "Streets"}, ServicesInTree(Load()))

        ' Node IDs are read from a fresh Load rather than an older reply. Moving World down then
        ' gives Parcels, World, Streets.
        Send("SelectedMapServicesTree", "EventArg=nodeSelected&NodeID=" & NodeID(Load(), "World"))
        Send("btnDownCallback", "")
        Assert.Equal(New String() {"Parcels", "World", "Streets"}, ServicesInTree(Load()))
    End Sub

    <Fact>
    Public Sub EditingAServicesPropertiesKeepsThemInTheModel()
        Dim node As String = NodeID(AddService("0/0"), "World")
        Send("SelectedMapServicesTree", "EventArg=nodeSelected&NodeID=" & node)
        ' Each change is sent with oldValue set to the value before it, so the second rename
        ' starts from Earth.
        Send("MapServicesPropertiesPanel", "EventArg=propertyChange&propertyID=Transparency&oldValue=0&newValue=40&properties=[]")
        Send("MapServicesPropertiesPanel", "EventArg=propertyChange&propertyID=ImageFormat&oldValue=PNG32&newValue=JPG&properties=[]")
        Dim renamed As String = Send("MapServicesPropertiesPanel", "EventArg=propertyChange&propertyID=Name&oldValue=World&newValue=Earth&properties=[]")
        Send("MapServicesPropertiesPanel", "EventArg=propertyChange&propertyID=Name&oldValue=Earth&newValue=Globe&properties=[]")

        Assert.Contains("<span>Earth</span>", renamed)
        ' Finding the node by the name Globe shows the last rename was kept, and selecting it
        ' returns the properties with transparency 40 and format JPG.
        Dim shown As String = Send("SelectedMapServicesTree", "EventArg=nodeSelected&NodeID=" & NodeID(Load(), "Globe"))
        Assert.Contains("""PropertyID"":""Transparency"",""LabelText"":""Transparency:"",""TextBoxValue"":""40""", shown)
        Assert.Contains("""Value"":""JPG""", shown)
    End Sub

    <Fact>
    Public Sub ALayersFormatIsShownWithItsFieldsAndKeptWhenEdited()
        Dim service As String = NodeID(AddService("0/1/0"), "Streets")
        ' Expanding the service returns its layer nodes, from which the Parks layer's ID is read.
        Dim expanded As String = Send("SelectedMapServicesTree", "EventArg=nodeExpanded&NodeID=" & service)
        Dim layer As String = NodeID(expanded, "Parks")

        Dim shown As String = Send("SelectedMapServicesTree", "EventArg=nodeSelected&NodeID=" & layer)
        Assert.Contains("<span>Roads</span>", expanded)
        ' An unedited layer format has null contents, and its fields list starts with NAME.
        Assert.Contains("DisplayLayerFormatEditor({""title"":""Parks"",""contents"":null,""fields"":[{""name"":""NAME""", shown)

        Send("LayerFormatEditor", "EventArg=applyChanges&layerFormatAsJSON={""title"":""Park {NAME}"",""contents"":""<i>{AREA}</i> m2"",""fields"":[{""name"":""AREA"",""alias"":""Area"",""visible"":true}]}")
        Dim edited As String = Send("SelectedMapServicesTree", "EventArg=nodeSelected&NodeID=" & layer)
        ' The [^"]* around {AREA} allows the <i> markup to come back in whatever escaped form the
        ' reply uses.
        Assert.Matches("""title"":""Park {NAME}"",""contents"":""[^""]*{AREA}[^""]* m2"",""fields"":\[{""name"":""AREA"",""alias"":""Area""", edited)
    End Sub

    <Fact>
    Public Sub ThePrimaryMapResourceIsKeptAndSelectedOnLoad()
        AddService("0/0")
        AddService("0/1/1")

        ' The primary resource is named by its service name. A fresh Load then renders that option
        ' as selected.
        Send("btnSetPrimaryMapResource", "primarymapresource=Parcels")

        Assert.Contains("<option selected=""selected"" value=""Parcels"">Parcels</option>", Load())
    End Sub

    <Fact>
    Public Sub ACustomInitialExtentIsKeptUntilCleared()
        AddService("0/0")

        Dim reply As String = Send("btnSetMapCustomExtent", "minXString=-10&minYString=-20&maxXString=30&maxYString=40")
        ' A blank minX is refused with no success call. The Load that follows still shows -10, so
        ' the refused call did not overwrite the stored extent.
        Dim emptyBox As String = Send("btnSetMapCustomExtent", "minXString=&minYString=-20&maxXString=30&maxYString=40")
        Dim custom As String = Load()
        ' Clearing the extent puts the default-extent choice back.
        Send("btnClearMapExtent", "")
        Dim cleared As String = Load()

        Assert.Contains("OnSetMapExtentSuccess();", reply)
        Assert.Matches("id=""rdoUseCustomExtent""[^>]*checked", custom)
        Assert.Matches("value=""-20""[^>]*id=""txtLeftY""", custom)
        Assert.DoesNotContain("OnSetMapExtentSuccess();", emptyBox)
        Assert.Matches("value=""-10""[^>]*id=""txtLeftX""", custom)
        Assert.Matches("id=""rdoUseDefaultExtent""[^>]*checked", cleared)
    End Sub

    <Fact>
    Public Sub HasAtleastOneLayerAnswersWhetherAServiceWasAdded()
        ' The page's HTML is fetched to check the script message that is shown when no service has
        ' been added.
        Dim html As String = _site.Fetch(Page)
        ' Each call sends its own randomNumber. The answer is false before any service is added
        ' and true afterwards.
        Dim before As String = PageMethod("{""randomNumber"":""1""}")
        AddService("0/0")
        Dim after As String = PageMethod("{""randomNumber"":""2""}")

        Assert.Contains("MapResourcesUIManager.MapServiceRequiredMessage = 'At least one map service is required.';", html)
        Assert.Equal("{""d"":false}", before)
        Assert.Equal("{""d"":true}", after)
    End Sub
End Class
