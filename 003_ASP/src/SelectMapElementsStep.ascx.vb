Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF.ApplicationBuilder.Compiler
Imports ESRI.ArcGIS.ADF.ApplicationBuilder
Imports ESRI.ArcGIS.ADF.Web.DataSources
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls
Imports System.Web.UI

Partial Class Modules_Applications_Wizard_SelectMapElementsStep
    Inherits ApplicationBuilderWizardStepBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Rebuilds the seven configurators on every request and attaches their handlers, so each
    ''' change event a configurator raises lands in one of the handlers below and is written into
    ''' the page model.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        ' Runs the base step's own child-control setup before this step adds its configurators and
        ' data source handlers.
        MyBase.CreateChildControls()

        'register event handlers
        WireUpDataSourceEvents()

        'create and wireup toc configurator
        toccfg = New TocConfigurator()
        Me.pageElementsConfigurator.Controls.Add(toccfg)
        ' Each configurator gets a fixed ID, so its ClientID, which the overview map scripts use
        ' later, stays the same from one request to the next.
        toccfg.ID = "TocConfigurator"
        AddHandler toccfg.TocTypeChanged, AddressOf TocTypeChanged
        AddHandler toccfg.ShowLayerCheckboxesChanged, AddressOf ShowLayerCheckboxesChanged

        'create and wireup scalebar configurator.
        'scalebar configurator control is used by both scalebar configuration
        'dialog box, and the scalebar intial configuration panel that shows
        'on the webpage
        sbcfg = New ScaleBarConfigurator()
        Me.pageElementsConfigurator.Controls.Add(sbcfg)

        sbcfg.ID = "ScaleBarConfigurator"
        ' All six scale bar events go to handlers that call EnsureScaleBar first, so the page
        ' gains a ScaleBar on the first edit even if it had none.
        AddHandler Me.sbcfg.ScaleBarStyleChanged, AddressOf ScaleBarStyleChanged
        AddHandler Me.sbcfg.SignificantDigitsChanged, AddressOf SignificantDigitsChanged
        AddHandler Me.sbcfg.LabelTextChanged, AddressOf ScaleBarLabelTextChanged
        AddHandler Me.sbcfg.ScaleBarUnitConversionGroupChanged, AddressOf ScaleBarUnitConversionGroupChanged
        AddHandler Me.sbcfg.BarColorChanged, AddressOf BarColorChanged
        AddHandler Me.sbcfg.ForeColorChanged, AddressOf ForeColorChanged

        'create and wireup overview configurator
        ovcfg = New OverviewMapConfigurator()
        Me.pageElementsConfigurator.Controls.Add(ovcfg)
        ovcfg.ID = "OverviewMapConfigurator"
        ' OverviewMapResourcesLoad answers the configurator's request for its resource list
        ' through ByRef outputs; the other three handlers push its edits back into the OverviewMap
        ' model.
        AddHandler ovcfg.OverviewMapResourceChanged, AddressOf OverviewMapResourceChanged
        AddHandler ovcfg.OverviewMapResourcesLoad, AddressOf OverviewMapResourcesLoad
        AddHandler ovcfg.MapResourceImageTypeChanged, AddressOf OverviewMapResourceImageTypeChanged
        AddHandler ovcfg.OverviewMapModeChanged, AddressOf OverviewMapModeChanged

        'create and wireup navigation configurator
        navcfg = New NavigationConfigurator()
        Me.pageElementsConfigurator.Controls.Add(navcfg)
        navcfg.ID = "NavigationConfigurator"
        AddHandler Me.navcfg.DisplayCharacterChanged, AddressOf DisplayCharacterChanged
        AddHandler Me.navcfg.DisplayImageChanged, AddressOf DisplayImageChanged
        AddHandler Me.navcfg.NavigationDisplayTypeChanged, AddressOf NavigationDisplayTypeChanged

        'create and wireup toolbar configurator
        tbcfg = New ToolbarConfigurator()
        ' The toolbar and zoom level configurators are only created and added: no events are wired
        ' for them and they are not bound to a model object below.
        Me.pageElementsConfigurator.Controls.Add(tbcfg)
        tbcfg.ID = "ToolbarConfigurator"

        'create and wireup zoomlevel configurator
        zcfg = New ZoomLevelConfigurator()
        Me.pageElementsConfigurator.Controls.Add(zcfg)
        zcfg.ID = "ZoomLevelConfigurator"

        'create and wireup mapcopyrighttext configurator
        mcfg = New MapCopyrightTextConfigurator()
        Me.pageElementsConfigurator.Controls.Add(mcfg)
        mcfg.ID = "MapCopyrightTextConfigurator"
        AddHandler Me.mcfg.LabelTextChanged, AddressOf LabelTextChanged
        AddHandler Me.mcfg.DescriptionTextChanged, AddressOf DescriptionTextChanged


        '-----------------------------------------------------------------------
        'THIS ASSUMES THAT ALL THE WEB CONTROLS ARE PRE-LOADED INTO THE
        'APPICATION MODEL.  IF YOU DON'T DO THIS, THOSE CONFIGURATOR CONTROLS
        'WON'T BE INITIALIZED PROPERLY.
        'WHAT WE COULD DO IS TO FLAG EACH CONFIGURATOR CONTROL AS REQUIRED IS_REQUIRED
        'AND IN THE CASE WHERE IT'S NOT ALREADY FOUND IN THE APPLICATION MODEL
        'WE WILL HAVE TO LOAD AN INSTANCE OF THE CONTROL, SO THAT NO NULL EXCEPTIONS
        'ARE THROWN.
        '-----------------------------------------------------------------------
        toccfg.Toc = CurrentWebPage.Toc
        sbcfg.Scalebar = CurrentWebPage.ScaleBar
        ovcfg.OverviewMap = CurrentWebPage.OverviewMap
        navcfg.Navigation = CurrentWebPage.Navigation
        mcfg.MapCopyrightText = CurrentWebPage.MapCopyrightText


        ''---------------------------------------------------------------------------------------
        ' I do this for the user so he can go on without configuring the navigation control.
        ''---------------------------------------------------------------------------------------
        navcfg.NavigationImagesDirectoryPath = WizardState.Current.ApplicationModel.WebsitePhysicalPath
        ' These are the same website path and images subfolder that NavigationDisplayTypeChanged
        ' hands back, so the configurator and that handler agree on where display images are kept.
        navcfg.ImagesFolderName = WizardState.Current.ApplicationModel.ImagesSubFolder
    End Sub
#Region " Data Source Event Handlers "
    ''' <summary>
    ''' Adding a data source only queues a client call to NotifyWizardOfDataSourceChange in the
    ''' sender's callback results; the page model is not touched.
    ''' </summary>
    Private Sub dataSourceDiscovery_DataSourceAdd(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal dsi As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo)
        sender.CallbackResults.Add(CallbackResult.CreateJavaScript("NotifyWizardOfDataSourceChange();"))
    End Sub
    ''' <summary>
    ''' Removing a data source queues the same client notification as adding one.
    ''' </summary>
    Private Sub dataSourceDiscovery_DataSourceRemove(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal dsi As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo)
        sender.CallbackResults.Add(CallbackResult.CreateJavaScript("NotifyWizardOfDataSourceChange();"))
    End Sub
    ''' <summary>
    ''' Runs when a service is picked for the overview map. On a successful add, the overview map is
    ''' pointed at the separate manager and the client configurator is told which resource was
    ''' picked. The services browser dialog is closed in every case, including a duplicate or a
    ''' failed initialization.
    ''' </summary>
    Private Sub dataSourceDiscovery_ServicePicked(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal rInfo As ESRI.ArcGIS.ADF.Web.DataSources.ResourceInfo, ByVal resourceName As String, ByVal dsInfo As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo)
        If AddResourceForOverviewMap(sender, rInfo, resourceName, dsInfo) Then
            ChangeMapResourceForOverviewMap(False, resourceName)
            ' $find locates the configurator's client component by its ClientID, and the picked
            ' resource name is passed to it as a quoted string.
            sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("$find('{0}')._onSeperateMapResourcePicked('{1}');", Me.ovcfg.ClientID, resourceName)))
        End If

        sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("$find('{0}')._closeServicesBrowserDialog();", Me.ovcfg.ClientID)))
    End Sub

    ''' <summary>
    ''' Tests a picked resource and, if it initializes, places a clone of it as the only item of the
    ''' overview map's separate resource manager. Returns False when dsInfo is Nothing, when the
    ''' name already exists in the checked manager, when initialization fails, or when an exception
    ''' is thrown; the last two cases also queue a JavaScript alert.
    ''' </summary>
    Private Function AddResourceForOverviewMap(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal rsInfo As ESRI.ArcGIS.ADF.Web.DataSources.ResourceInfo, ByVal resourceName As String, ByVal dsInfo As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo) As Boolean
        Dim bOK As Boolean = False
        If dsInfo Is Nothing Then
            Return bOK
        End If

        Dim msg As String = String.Empty
        ' A definer for the data source type is created first; ToResourceItem then uses it
        ' together with the data source and resource info to build the map resource item.
        Dim dsDefiner As IDataSourceDefiner = ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.CreateDataSourceDefiner(dsInfo.DataSourceType, CType(0, DataSourceDiscoveryTarget).ToString(), msg)

        'Create the image resource.
        Dim imageResource As MapResourceItem = TryCast(ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.ToResourceItem(dsDefiner, dsInfo, rsInfo, resourceName), MapResourceItem)

        Dim isDuplicate As Boolean = False

        ' FindMapResourceManagerForOverviewMap sets this flag through its usingResourceFromMap
        ' parameter. It is True when the overview map resolves to the first manager, by ID match
        ' or by fallback, and False when it resolves to a later manager.
        Dim discoveredMapResourceManagerFound As Boolean = True
        Dim discoveredMapResourceManager As MapResourceManager = FindMapResourceManagerForOverviewMap(discoveredMapResourceManagerFound)

        ' The duplicate scan runs only when the overview map resolves to the first manager, and it
        ' compares names case-sensitively. For example, picking "Streets" when that manager
        ' already holds "Streets" returns False, while "streets" passes.
        If discoveredMapResourceManagerFound = True Then
            For Each discoveredMapResourceItem As MapResourceItem In discoveredMapResourceManager.ResourceItems
                If String.Compare(discoveredMapResourceItem.Name, resourceName) = 0 Then
                    isDuplicate = True
                    Exit For
                End If
            Next
        End If

        If (isDuplicate = True) Then
            Return bOK
        End If

        Try
            'Initialize the temporary resource manager before adding the resource item to make sure the resource
            'initializes successfully.
            Me.MapResourceManager1.ResourceItems.Clear()
            Me.MapResourceManager1.ResourceItems.Add(imageResource)
            Me.MapResourceManager1.CreateResource(imageResource)
            ' A failure can show up either through FailedToInitialize, which is checked next, or
            ' as an exception caught below; both lead to the same ResourceInitFailed alert text.
            imageResource.InitializeResource()

            'If the image resource didn't initialize sucessfully, display an error.
            If imageResource.FailedToInitialize Then
                'Simple error handling for now.  
                Dim initError As String = String.Format(Global.Resources.ManagerResources.ResourceInitFailed, imageResource.InitializationFailure.Message)
                ' The message is made JavaScript-safe before it is placed inside the single-quoted
                ' alert call.
                initError = Utility.MakeStringJavascriptSafe(initError)
                sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", initError)))


            Else
                ' The overview manager receives a clone, so the tested original stays in
                ' MapResourceManager1.
                Dim ovResource As Object = imageResource.Clone()
                Dim ovMapResource As MapResourceItem = TryCast(ovResource, MapResourceItem)
                ' The map's own first manager keeps the map's resources: the overview map is switched
                ' to its separate manager first, and the resource goes there.
                If discoveredMapResourceManagerFound Then
                    ChangeMapResourceForOverviewMap(False, resourceName)
                    ' After the switch, OverviewMap.MapResourceManager names the last manager or a
                    ' newly added one. This lookup therefore returns that separate manager and
                    ' sets the flag to False.
                    discoveredMapResourceManager = FindMapResourceManagerForOverviewMap(discoveredMapResourceManagerFound)
                End If
                ' In both branches this is now a manager other than the first. It is cleared
                ' before the add, so it ends up holding exactly this one resource, and any earlier
                ' overview resource is dropped.
                discoveredMapResourceManager.ResourceItems.Clear()
                discoveredMapResourceManager.ResourceItems.Add(ovMapResource)

                bOK = True
            End If
        Catch ex As Exception
            ' Exceptions are written to the console and to the Windows event log under the given
            ' source name, then turned into the same client alert as an initialization failure.
            Console.WriteLine(ex.Message + vbCrLf + ex.StackTrace)
            ' Log it to the Event Log
            EventLog.WriteEntry("ArcGIS Server Manager", ex.Message + vbCrLf + ex.StackTrace)

            Dim initError As String = String.Format(Global.Resources.ManagerResources.ResourceInitFailed, ex.Message)
            initError = Utility.MakeStringJavascriptSafe(initError)
            sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", initError)))
        End Try

        Return bOK
    End Function

#End Region
#Region " Navigation Page Element Event Handlers "
    ''' <summary>
    ''' Called when the user switches the navigation display between an image and a character. The
    ''' ByRef parameters return to the configurator the images location, the current image file name
    ''' and the current display character. In image mode the character comes back as Nothing; in
    ''' character mode the file name comes back empty.
    ''' </summary>
    Private Sub NavigationDisplayTypeChanged(ByVal sender As Object, ByVal useDisplayImage As Boolean, ByRef displayImageDirectoyPhysicalPath As String, ByRef displayImagesFolder As String, ByRef fileName As String, ByRef selectedDisplayCharacter As ESRI.ArcGIS.ADF.Web.UI.WebControls.DisplayCharacter)
        EnsureNavigationControl()
        selectedDisplayCharacter = Nothing
        fileName = String.Empty
        displayImageDirectoyPhysicalPath = WizardState.Current.ApplicationModel.WebsitePhysicalPath
        displayImagesFolder = WizardState.Current.ApplicationModel.ImagesSubFolder


        If useDisplayImage = True Then
            Dim displayImageUrl As String = CurrentWebPage.Navigation.DisplayImageUrl

            If (String.IsNullOrEmpty(displayImageUrl) = False) Then
                ' The file name is the last non-empty segment of the URL. For example,
                ' "~/images/arrow.png" splits into "~", "images" and "arrow.png", which gives
                ' "arrow.png".
                Dim imageSplitedArr() As String = displayImageUrl.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
                If (imageSplitedArr.Length > 0) Then
                    fileName = imageSplitedArr(imageSplitedArr.Length - 1)
                End If
            Else
                ' With no image set yet, the default file name from AppSettings is used, and the
                ' URL is built under the images subfolder. With ImagesSubFolder "images", the URL
                ' becomes "~/images/" followed by that default name.
                fileName = AppSettings.DefaultNorthArrowFileName

                CurrentWebPage.Navigation.DisplayImageUrl = String.Format("~/{0}/{1}", WizardState.Current.ApplicationModel.ImagesSubFolder, fileName)
            End If


        Else
            ' In character mode a DisplayCharacter is created if missing, so the configurator
            ' always receives a non-null character. The image URL is cleared and registered so
            ' that only the character setting remains.
            If (CurrentWebPage.Navigation.DisplayCharacter Is Nothing) Then
                CurrentWebPage.Navigation.DisplayCharacter = New DisplayCharacter()
            End If
            CurrentWebPage.Navigation.DisplayImageUrl = String.Empty
            CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Navigation), 0, "DisplayImageUrl")
            selectedDisplayCharacter = CurrentWebPage.Navigation.DisplayCharacter

        End If

    End Sub

    ''' <summary>
    ''' Stores the image URL chosen in the configurator. EnsureNavigationControl runs first because
    ''' the page may not have a Navigation yet.
    ''' </summary>
    Private Sub DisplayImageChanged(ByVal sender As Object, ByVal displayImageUrl As String)
        EnsureNavigationControl()
        CurrentWebPage.Navigation.DisplayImageUrl = displayImageUrl
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Navigation), 0, "DisplayImageUrl")
    End Sub

    ''' <summary>
    ''' Replaces the whole display character object with the one the configurator supplies, creating
    ''' the Navigation first if needed.
    ''' </summary>
    Private Sub DisplayCharacterChanged(ByVal sender As Object, ByVal newDisplayCharacter As ESRI.ArcGIS.ADF.Web.UI.WebControls.DisplayCharacter)
        EnsureNavigationControl()
        CurrentWebPage.Navigation.DisplayCharacter = newDisplayCharacter
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Navigation), 0, "DisplayCharacter")

    End Sub

    ''' <summary>
    ''' Creates a missing Navigation bound to the page map's ID, or to "Map1" when that ID is empty,
    ''' with size 44, and registers both properties. An existing Navigation is left untouched.
    ''' </summary>
    Private Sub EnsureNavigationControl()
        If CurrentWebPage.Navigation Is Nothing Then
            CurrentWebPage.Navigation = New Navigation()
            CurrentWebPage.Navigation.Map = If(String.IsNullOrEmpty(CurrentWebPage.Map.ID), "Map1", CurrentWebPage.Map.ID)
            Me.CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Navigation), 0, "Map")
            CurrentWebPage.Navigation.Size = 44
            CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Navigation), 0, "Size")
        End If
    End Sub
#End Region
#Region " OverviewMap Page Element Event Handlers "
    ''' <summary>
    ''' Answers the configurator through ByRef outputs: every resource name of the first manager
    ''' (the map's own), the selected overview resource, whether the overview uses the first
    ''' manager, and that resource's image format. When no overview map exists, the selection stays
    ''' empty, the flag stays True and the format keeps its default.
    ''' </summary>
    Private Sub OverviewMapResourcesLoad(ByVal sender As Object, ByRef mapResourceNames As List(Of String), ByRef selectedOvMapResource As String, ByRef usingResourceFromMap As Boolean, ByRef resourceImageFormat As ESRI.ArcGIS.ADF.Web.ImageFormat)

        selectedOvMapResource = String.Empty
        ' Default format, returned when no resource is selected or when no name matches.
        resourceImageFormat = CType(8, ESRI.ArcGIS.ADF.Web.ImageFormat)
        If Me.CurrentWebPage.OverviewMap Is Nothing OrElse Me.CurrentWebPage.OverviewMap.OverviewMapResource Is Nothing Then
            'no selected resource so far
        Else
            selectedOvMapResource = Me.CurrentWebPage.OverviewMap.OverviewMapResource
        End If

        mapResourceNames = New List(Of String)
        ' The choice list always comes from the first manager, whichever manager the overview map
        ' currently uses.
        For Each resourceItem As MapResourceItem In CurrentWebPage.MapResourceManagers(0).ResourceItems
            mapResourceNames.Add(resourceItem.Name)
        Next
        usingResourceFromMap = True
        If Not Me.CurrentWebPage.OverviewMap Is Nothing Then
            ' get the MapResourceManager for the OverviewMap
            Dim discoveredMapResourceManager As MapResourceManager = FindMapResourceManagerForOverviewMap(usingResourceFromMap)
            ' The resolved manager's ID is written back. An overview map whose MapResourceManager
            ' names no existing manager is therefore re-pointed to the first one here.
            Me.CurrentWebPage.OverviewMap.MapResourceManager = discoveredMapResourceManager.ID
            Me.CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(OverviewMap), 0, "MapResourceManager")

            ' With no stored selection, the first item of the resolved manager becomes the
            ' selection, and an empty manager leaves it empty. Otherwise the stored name is looked
            ' up, case-sensitively, only to read its image format.
            If String.IsNullOrEmpty(selectedOvMapResource) Then
                If discoveredMapResourceManager.ResourceItems.Count > 0 Then
                    selectedOvMapResource = discoveredMapResourceManager.ResourceItems(0).Name
                    resourceImageFormat = discoveredMapResourceManager.ResourceItems(0).DisplaySettings.ImageDescriptor.ImageFormat
                End If

            Else
                For Each resourceItem As MapResourceItem In discoveredMapResourceManager.ResourceItems
                    If String.Compare(resourceItem.Name, selectedOvMapResource) = 0 Then
                        resourceImageFormat = resourceItem.DisplaySettings.ImageDescriptor.ImageFormat
                        Exit For
                    End If
                Next
            End If
        End If


    End Sub
    ''' <summary>
    ''' Delegates to ChangeMapResourceForOverviewMap, which also creates an OverviewMap if none
    ''' exists.
    ''' </summary>
    Private Sub OverviewMapResourceChanged(ByVal sender As Object, ByVal useResourceFromMap As Boolean, ByVal mapResourceName As String)
        ChangeMapResourceForOverviewMap(useResourceFromMap, mapResourceName)
    End Sub

    ''' <summary>
    ''' Sets the new image format on every item in the overview map's resolved manager whose name
    ''' equals the selected one. If no name matches, nothing changes.
    ''' </summary>
    Private Sub OverviewMapResourceImageTypeChanged(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal newImageFormat As ESRI.ArcGIS.ADF.Web.ImageFormat, ByVal selectedOvMapResourceName As String)
        Dim usingResourceFromMap As Boolean = True
        Dim discoveredMapResourceManager As MapResourceManager = FindMapResourceManagerForOverviewMap(usingResourceFromMap)

        If discoveredMapResourceManager Is Nothing Then
            Exit Sub
        End If

        For Each resourceItem As MapResourceItem In discoveredMapResourceManager.ResourceItems
            If String.Compare(resourceItem.Name, selectedOvMapResourceName) = 0 Then
                resourceItem.DisplaySettings.ImageDescriptor.ImageFormat = newImageFormat
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one does not create a missing OverviewMap, so a mode change
    ''' is ignored until one exists.
    ''' </summary>
    Private Sub OverviewMapModeChanged(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal useStaticMode As Boolean)
        If Me.CurrentWebPage.OverviewMap Is Nothing Then
            Exit Sub
        End If
        CurrentWebPage.OverviewMap.StaticMode = useStaticMode
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(OverviewMap), 0, "StaticMode")
    End Sub

    ''' <summary>
    ''' Finds the manager whose ID equals OverviewMap.MapResourceManager, ignoring case, and reports
    ''' through the ByRef flag whether that manager is the first one. For example, with managers
    ''' "MapResourceManager1" and "MapResourceManager2" and an overview pointing to
    ''' "mapresourcemanager2", it returns the second manager and sets the flag False. An unmatched
    ''' name falls back to the first manager with the flag True. CurrentWebPage.OverviewMap must not
    ''' be Nothing.
    ''' </summary>
    Private Function FindMapResourceManagerForOverviewMap(ByRef usingResourceFromMap As Boolean) As MapResourceManager
        Dim discoveredMapResourceManager As MapResourceManager = Nothing
        usingResourceFromMap = True
        Dim ovMapResourceManagerName As String = Me.CurrentWebPage.OverviewMap.MapResourceManager
        Dim index As Integer = 0
        For Each mapResourceManager As MapResourceManager In CurrentWebPage.MapResourceManagers
            If String.Compare(mapResourceManager.ID, ovMapResourceManagerName, True) = 0 Then
                discoveredMapResourceManager = mapResourceManager
                usingResourceFromMap = (index = 0)
                Exit For
            End If
            index = index + 1
        Next
        If (Not discoveredMapResourceManager Is Nothing) Then

        Else
            discoveredMapResourceManager = CurrentWebPage.MapResourceManagers(0)
        End If
        Return discoveredMapResourceManager
    End Function


#End Region
#Region " Scale Bar Page Element Event Handlers "
    ''' <summary>
    ''' Every scale bar handler follows one pattern: EnsureScaleBar creates the control if needed,
    ''' then the single property is set and registered by name.
    ''' </summary>
    Private Sub ForeColorChanged(ByVal sender As Object, ByVal chosenColor As System.Drawing.Color)
        EnsureScaleBar()
        Me.CurrentWebPage.ScaleBar.ForeColor = chosenColor
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "ForeColor")
    End Sub

    Private Sub BarColorChanged(ByVal sender As Object, ByVal chosenColor As System.Drawing.Color)
        EnsureScaleBar()
        Me.CurrentWebPage.ScaleBar.BarColor = chosenColor
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "BarColor")
    End Sub

    ''' <summary>
    ''' Changing the unit group also replaces the label text. The enum's zero value gets the Miles
    ''' and Feet resources joined by a semicolon; any other value gets Kilometers and Meters. A
    ''' label typed earlier through ScaleBarLabelTextChanged is overwritten.
    ''' </summary>
    Private Sub ScaleBarUnitConversionGroupChanged(ByVal sender As Object, ByVal group As ScaleBarUnitConversionGroup)
        EnsureScaleBar()
        ' WizardState.Current.ApplicationModel.WebPage is the same object CurrentWebPage returns,
        ' so these handlers and EnsureScaleBar work on one ScaleBar.
        WizardState.Current.ApplicationModel.WebPage.ScaleBar.ScaleBarUnitConversionGroup = group
        Me.CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "ScaleBarUnitConversionGroup")
        Dim labelText As String = If(group = CType(0, ScaleBarUnitConversionGroup), String.Format("{0};{1}", Global.Resources.ManagerResources.Miles, Global.Resources.ManagerResources.Feet), String.Format("{0};{1}", Global.Resources.ManagerResources.Kilometers, Global.Resources.ManagerResources.Meters))
        WizardState.Current.ApplicationModel.WebPage.ScaleBar.LabelText = labelText
        Me.CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "LabelText")
    End Sub

    Private Sub ScaleBarStyleChanged(ByVal sender As Object, ByVal style As ScaleBarStyle)
        EnsureScaleBar()
        WizardState.Current.ApplicationModel.WebPage.ScaleBar.ScaleBarStyle = style
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "ScaleBarStyle")
    End Sub

    Private Sub ScaleBarLabelTextChanged(ByVal sender As Object, ByVal labelText As String)
        EnsureScaleBar()
        WizardState.Current.ApplicationModel.WebPage.ScaleBar.LabelText = labelText
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "LabelText")
    End Sub

    Private Sub SignificantDigitsChanged(ByVal sender As Object, ByVal significantDigits As Integer)
        EnsureScaleBar()
        WizardState.Current.ApplicationModel.WebPage.ScaleBar.SignificantDigits = significantDigits
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "SignificantDigits")
    End Sub

    ''' <summary>
    ''' Creates a missing ScaleBar bound to the page map's ID, falling back to "Map1", with a bar
    ''' height of 8, and registers both properties.
    ''' </summary>
    Private Sub EnsureScaleBar()
        If CurrentWebPage.ScaleBar Is Nothing Then
            CurrentWebPage.ScaleBar = New ScaleBar()
            CurrentWebPage.ScaleBar.Map = If(String.IsNullOrEmpty(CurrentWebPage.Map.ID), "Map1", CurrentWebPage.Map.ID)
            Me.CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "Map")
            CurrentWebPage.ScaleBar.BarHeight = 8
            CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ScaleBar), 0, "BarHeight")
        End If
    End Sub
#End Region
#Region " TOC Page Element Event Handlers "
    ''' <summary>
    ''' One checkbox setting drives both the layer and the resource checkboxes of the table of
    ''' contents, and both properties are registered.
    ''' </summary>
    Private Sub ShowLayerCheckboxesChanged(ByVal sender As Object, ByVal showLayerCheckboxes As Boolean)
        EnsureToc()
        CurrentWebPage.Toc.ShowLayerCheckBoxes = showLayerCheckboxes
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Toc), 0, "ShowLayerCheckBoxes")
        CurrentWebPage.Toc.ShowResourceCheckBoxes = showLayerCheckboxes
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Toc), 0, "ShowResourceCheckBoxes")

    End Sub
    Private Sub TocTypeChanged(ByVal sender As Object, ByVal newTocType As TocType)
        EnsureToc()
        CurrentWebPage.Toc.TocType = newTocType
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Toc), 0, "TocType")
    End Sub

    ''' <summary>
    ''' Creates a missing Toc with ID "Toc1", buddied to the page map (or to "Map1" when the map's
    ''' ID is empty) and expanded one level deep, registering each property.
    ''' </summary>
    Private Sub EnsureToc()
        If CurrentWebPage.Toc Is Nothing Then
            CurrentWebPage.Toc = New Toc()
            CurrentWebPage.Toc.ID = "Toc1"
            CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Toc), 0, "ID")
            CurrentWebPage.Toc.BuddyControl = If(String.IsNullOrEmpty(CurrentWebPage.Map.ID), "Map1", CurrentWebPage.Map.ID)
            CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Toc), 0, "BuddyControl")
            CurrentWebPage.Toc.ExpandDepth = 1
            CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(Toc), 0, "ExpandDepth")
        End If
    End Sub

#End Region
#Region " MapCopyrightText Element Event Handlers "
    Private Sub LabelTextChanged(ByVal sender As Object, ByVal text As String)
        If CurrentWebPage.MapCopyrightText Is Nothing Then
            CurrentWebPage.MapCopyrightText = New MapCopyrightText()
        End If
        CurrentWebPage.MapCopyrightText.Text = text
        CurrentWebPage.MapCopyrightText.CalloutWindowTitleText = text

        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(MapCopyrightText), 0, "Text")
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(MapCopyrightText), 0, "CalloutWindowTitleText")
    End Sub
    Private Sub DescriptionTextChanged(ByVal sender As Object, ByVal text As String)
        If CurrentWebPage.MapCopyrightText Is Nothing Then
            CurrentWebPage.MapCopyrightText = New MapCopyrightText()
        End If
        CurrentWebPage.MapCopyrightText.CopyrightText = text
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(MapCopyrightText), 0, "CopyrightText")
    End Sub
#End Region

#Region " Page Event Handlers "
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs)
        ' Skipped for callbacks and async postbacks, so the button scripts and the base URL script
        ' are set only on full page loads.
        If Not Me.IsCallback AndAlso Not Me.ScriptManager1.IsInAsyncPostBack Then
            Me.btnFinish.Attributes("onclick") = MyBase.FinishButtonJavascript
            Me.btnCancel.Attributes("onclick") = MyBase.CancelButtonJavascript

            'set the baseURL so that tooltips can reach images
            Dim baseURLScript As String = String.Format("MapPageElementsPanelController.BaseURL = '{0}';", Request.ApplicationPath)
            ' Request.ApplicationPath, for example "/AppName" for a site in that virtual
            ' directory, is embedded so the client controller can build image URLs for tooltips.
            ' The "baseURL" key allows only one registration of this script per page.
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "baseURL", baseURLScript, True)
        End If
    End Sub
#End Region

#Region " ClientSide Helper Methods "

    ''' <summary>
    ''' Exposes a method that is called from the client into ajax
    ''' </summary>
    ''' <param name="mapElementName">The name of the map element whose visibility is changing</param>
    ''' <param name="isVisible">Whether or not the map element is becoming visible</param>
    ''' <param name="randomNumber">Parameter not used, added to overcome cached requests to server</param>
    ''' <returns>Whether or not it worked</returns>
    <System.Web.Services.WebMethod()> _
    Public Shared Function ToggleMapElementVisibility(ByVal mapElementName As String, ByVal isVisible As Boolean, ByVal randomNumber As String) As Boolean
        ' This is a shared web method with no page instance, so all state is reached through
        ' WizardState.Current, and CurrentWebPage resolves to the same page as
        ' applicationModel.WebPage. Every case follows one rule: a missing element is created with
        ' a default ID and the requested visibility; an existing element is removed entirely when
        ' hidden and made visible when shown. An unknown name changes nothing, and True is
        ' returned in every case.
        Dim applicationModel As ADFWebApplication = WizardState.Current.ApplicationModel
        Select Case mapElementName
            Case "Toc"
                ' Creating a Toc also fills the same buddy control and expand depth defaults that
                ' EnsureToc uses.
                If (applicationModel.WebPage.Toc Is Nothing) Then
                    applicationModel.WebPage.Toc = New Toc()
                    applicationModel.WebPage.Toc.ID = "Toc1"
                    applicationModel.WebPage.Toc.Visible = isVisible
                    applicationModel.WebPage.Toc.BuddyControl = If(String.IsNullOrEmpty(applicationModel.WebPage.Map.ID), "Map1", CurrentWebPage.Map.ID)
                    CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.Toc), 0, "BuddyControl")
                    applicationModel.WebPage.Toc.ExpandDepth = 1
                    CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.Toc), 0, "ExpandDepth")
                ElseIf (isVisible = False) Then
                    applicationModel.WebPage.Toc = Nothing
                Else
                    applicationModel.WebPage.Toc.Visible = isVisible
                End If
            Case "OverviewMap"
                ' On creation, the overview map and the toolbar get only an ID and a visibility,
                ' with no SetProperties entries.
                If (applicationModel.WebPage.OverviewMap Is Nothing) Then
                    applicationModel.WebPage.OverviewMap = New OverviewMap()
                    applicationModel.WebPage.OverviewMap.ID = "OverviewMap1"
                    applicationModel.WebPage.OverviewMap.Visible = isVisible
                ElseIf (isVisible = False) Then
                    applicationModel.WebPage.OverviewMap = Nothing
                Else
                    applicationModel.WebPage.OverviewMap.Visible = isVisible
                End If
            Case "Toolbar"
                If (applicationModel.WebPage.Toolbar Is Nothing) Then
                    applicationModel.WebPage.Toolbar = New Toolbar()
                    applicationModel.WebPage.Toolbar.ID = "Toolbar1"
                    applicationModel.WebPage.Toolbar.Visible = isVisible
                ElseIf (isVisible = False) Then
                    applicationModel.WebPage.Toolbar = Nothing
                Else
                    applicationModel.WebPage.Toolbar.Visible = isVisible
                End If
            Case "Navigation"
                If (applicationModel.WebPage.Navigation Is Nothing) Then
                    applicationModel.WebPage.Navigation = New Navigation()
                    applicationModel.WebPage.Navigation.ID = "Navigation1"
                    applicationModel.WebPage.Navigation.Visible = isVisible
                    ' Navigation creation mirrors EnsureNavigationControl: the bound map, with the
                    ' "Map1" fallback, and size 44.
                    applicationModel.WebPage.Navigation.Map = If(String.IsNullOrEmpty(applicationModel.WebPage.Map.ID), "Map1", CurrentWebPage.Map.ID)

                    CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.Navigation), 0, "Map")

                    applicationModel.WebPage.Navigation.Size = 44
                    CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.Navigation), 0, "Size")
                ElseIf (isVisible = False) Then
                    applicationModel.WebPage.Navigation = Nothing
                Else
                    applicationModel.WebPage.Navigation.Visible = isVisible
                End If
            Case "ScaleBar"
                If (applicationModel.WebPage.ScaleBar Is Nothing) Then
                    applicationModel.WebPage.ScaleBar = New ScaleBar()
                    applicationModel.WebPage.ScaleBar.ID = "ScaleBar1"
                    applicationModel.WebPage.ScaleBar.Visible = isVisible
                    ' Scale bar creation mirrors EnsureScaleBar: the bound map and a bar height of
                    ' 8.
                    applicationModel.WebPage.ScaleBar.Map = If(String.IsNullOrEmpty(applicationModel.WebPage.Map.ID), "Map1", CurrentWebPage.Map.ID)

                    CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.ScaleBar), 0, "Map")
                    applicationModel.WebPage.ScaleBar.BarHeight = 8
                    CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.ScaleBar), 0, "BarHeight")
                ElseIf (isVisible = False) Then
                    applicationModel.WebPage.ScaleBar = Nothing
                Else
                    applicationModel.WebPage.ScaleBar.Visible = isVisible
                End If
            Case "ZoomLevel"
                If (applicationModel.WebPage.ZoomLevel Is Nothing) Then
                    applicationModel.WebPage.ZoomLevel = New ZoomLevel()
                    applicationModel.WebPage.ZoomLevel.ID = "ZoomLevel1"
                    applicationModel.WebPage.ZoomLevel.Visible = isVisible
                    applicationModel.WebPage.ZoomLevel.Map = If(String.IsNullOrEmpty(applicationModel.WebPage.Map.ID), "Map1", CurrentWebPage.Map.ID)

                    CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.ZoomLevel), 0, "Map")
                ElseIf (isVisible = False) Then
                    applicationModel.WebPage.ZoomLevel = Nothing
                Else
                    applicationModel.WebPage.ZoomLevel.Visible = isVisible
                End If
            Case "MapCopyrightText"
                If (applicationModel.WebPage.MapCopyrightText Is Nothing) Then
                    applicationModel.WebPage.MapCopyrightText = New MapCopyrightText()
                    applicationModel.WebPage.MapCopyrightText.ID = "MapCopyrightText1"
                    applicationModel.WebPage.MapCopyrightText.Visible = isVisible
                    applicationModel.WebPage.MapCopyrightText.Map = If(String.IsNullOrEmpty(applicationModel.WebPage.Map.ID), "Map1", CurrentWebPage.Map.ID)

                    CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "Map")
                ElseIf (isVisible = False) Then
                    applicationModel.WebPage.MapCopyrightText = Nothing
                Else
                    applicationModel.WebPage.MapCopyrightText.Visible = isVisible
                End If
        End Select
        Return True
    End Function

#End Region

    Public Overrides ReadOnly Property WizardStepID() As String
        Get
            ' Fixed identifier of this step, returned to the wizard base class.
            Return "SelectMapElementsStep"
        End Get
    End Property

    ''' <summary>
    ''' Loading from the model only publishes the element list to the client; the configurators read
    ''' the model themselves in CreateChildControls.
    ''' </summary>
    Public Overrides Sub LoadFromModel(ByVal model As ADFWebApplication)
        'generate the JSON for the list of page elements participating in the page
        GeneratePageElementsJSON(model.WebPage)
    End Sub

    ''' <summary>
    ''' Attach the event handlers to the datasourceadd/remove events etc.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WireUpDataSourceEvents()
        ' Data source add and remove events and service picks from the discovery control are
        ' routed to the handlers in the data source region.
        AddHandler Me.dataSourceDiscovery.DataSourceAdd, AddressOf Me.dataSourceDiscovery_DataSourceAdd
        AddHandler Me.dataSourceDiscovery.DataSourceRemove, AddressOf Me.dataSourceDiscovery_DataSourceRemove
        AddHandler Me.dataSourceDiscovery.ServicePicked, AddressOf dataSourceDiscovery_ServicePicked
        ' The discovery control is limited to a single resource type, the enum's zero value.
        Me.dataSourceDiscovery.ResourceTypes = New ResourceType() {CType(0, ResourceType)}
    End Sub

    ''' <summary>
    ''' Generates the JSON for each of the page element that should participate in this page
    ''' </summary>
    ''' <param name="wPage">The web page that holds the page elements</param>
    ''' <remarks></remarks>
    Private Sub GeneratePageElementsJSON(ByVal wPage As ADFWebPage)
        ' Builds one entry per page element, seven in all. Each entry has a key matching a
        ' ToggleMapElementVisibility case, a label, a tooltip, a selected flag that is true only
        ' when the element exists and is visible, and a version flag. The list is serialized to
        ' JSON and assigned to MapPageElementsPanelController.MapPageElements in a startup script.
        Dim ser As System.Web.Script.Serialization.JavaScriptSerializer = New System.Web.Script.Serialization.JavaScriptSerializer()

        ' True for every ADFVersion string except "9.2"; every element receives the same value.
        Dim applicationADFVersionIsMatched As Boolean = (WizardState.Current.ApplicationModel.ADFVersion <> "9.2")


        Dim pageElementsList As List(Of MapPageElement) = New List(Of MapPageElement)
        pageElementsList.Add(New MapPageElement("Toc", Global.Resources.ManagerResources.TableOfContents, Global.Resources.ManagerResources.TableOfContentsTooltip, (wPage.Toc IsNot Nothing AndAlso wPage.Toc.Visible), applicationADFVersionIsMatched))
        pageElementsList.Add(New MapPageElement("OverviewMap", Global.Resources.ManagerResources.OverviewMap, Global.Resources.ManagerResources.OverviewMapTooltip, (wPage.OverviewMap IsNot Nothing AndAlso wPage.OverviewMap.Visible), applicationADFVersionIsMatched))
        pageElementsList.Add(New MapPageElement("Toolbar", Global.Resources.ManagerResources.Toolbar, Global.Resources.ManagerResources.ToolbarTooltip, (wPage.Toolbar IsNot Nothing AndAlso wPage.Toolbar.Visible), applicationADFVersionIsMatched))
        pageElementsList.Add(New MapPageElement("Navigation", Global.Resources.ManagerResources.Navigation, Global.Resources.ManagerResources.NavigationTooltip, (wPage.Navigation IsNot Nothing AndAlso wPage.Navigation.Visible), applicationADFVersionIsMatched))
        pageElementsList.Add(New MapPageElement("ScaleBar", Global.Resources.ManagerResources.ScaleBar, Global.Resources.ManagerResources.ScaleBarTooltip, (wPage.ScaleBar IsNot Nothing AndAlso wPage.ScaleBar.Visible), applicationADFVersionIsMatched))
        ' The zoom level uses its description resource where the other elements use a tooltip
        ' resource.
        pageElementsList.Add(New MapPageElement("ZoomLevel", Global.Resources.ManagerResources.ZoomLevel, Global.Resources.ManagerResources.ZoomLevelDescription, (wPage.ZoomLevel IsNot Nothing AndAlso wPage.ZoomLevel.Visible), applicationADFVersionIsMatched))
        pageElementsList.Add(New MapPageElement("MapCopyrightText", Global.Resources.ManagerResources.MapCopyrightText, Global.Resources.ManagerResources.MapCopyrightTextTooltip, (wPage.MapCopyrightText IsNot Nothing AndAlso wPage.MapCopyrightText.Visible), applicationADFVersionIsMatched))

        Dim pageElementsJSON As String = String.Format("MapPageElementsPanelController.MapPageElements = {0};", ser.Serialize(pageElementsList))
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "MapPageElements", pageElementsJSON, True)
    End Sub

   
    ''' <summary>
    ''' Updates the overview map mapresource for a given Map Resource Manager
    ''' </summary>
    ''' <param name="useResourceFromMap">Indicates whether to use the map's own resource for the overview map</param>
    ''' <param name="mapResourceName">The name of the map resource in question</param>
    ''' <remarks>Flow of this method:
    ''' 1) Finds a new MapResourceManager to host the seperate map resource for the overview map,
    '''    or finds the original MapResourcemanager if switching back to the resource from the map
    ''' 2) Updates the mapresourcename of the OverviewMap in ApplicationModel
    ''' </remarks>
    Private Sub ChangeMapResourceForOverviewMap(ByVal useResourceFromMap As Boolean, ByVal mapResourceName As String)
        ' A missing OverviewMap is created bare first, so callers need not check for one.
        If Not CurrentWebPage.OverviewMap Is Nothing Then
            'do nothing
        Else
            CurrentWebPage.OverviewMap = New OverviewMap()
        End If

        If (useResourceFromMap = False) Then
            Dim counter As Integer = CurrentWebPage.MapResourceManagers.Count
            'check to see if there's already an existing mapresourcemanager
            If (counter > 1) Then
                'use last mapresourcemanager
                CurrentWebPage.OverviewMap.MapResourceManager = CurrentWebPage.MapResourceManagers(counter - 1).ID
            Else
                Dim newMapResourceManager As MapResourceManager = New MapResourceManager()
                ' The new ID comes from the manager count. For example, one existing manager gives
                ' "MapResourceManager2", and none gives "MapResourceManager1".
                newMapResourceManager.ID = String.Format("MapResourceManager{0}", counter + 1)
                CurrentWebPage.MapResourceManagers.Add(newMapResourceManager)

                CurrentWebPage.OverviewMap.MapResourceManager = newMapResourceManager.ID


            End If

        Else
            ' Switching back only re-points the overview map. The separate manager and its items
            ' stay in MapResourceManagers, so a later switch to a separate resource reuses that
            ' last manager.
            CurrentWebPage.OverviewMap.MapResourceManager = CurrentWebPage.MapResourceManagers(0).ID
        End If
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(OverviewMap), 0, "MapResourceManager")

        CurrentWebPage.OverviewMap.OverviewMapResource = mapResourceName
        CurrentWebPage.SetProperties.AddADFWebControlProperty(GetType(OverviewMap), 0, "OverviewMapResource")
    End Sub

    ''' <summary>
    ''' Shared and read fresh from WizardState.Current on each access, so both the instance handlers
    ''' and the shared web method see the wizard's current page model.
    ''' </summary>
    Private Shared ReadOnly Property CurrentWebPage() As ADFWebPage
        Get
            Return WizardState.Current.ApplicationModel.WebPage
        End Get
    End Property



    ''' <summary>
    ''' The configurator fields stay Nothing until CreateChildControls creates them and are rebuilt
    ''' on each request.
    ''' </summary>
    Private toccfg As TocConfigurator = Nothing
    Private sbcfg As ScaleBarConfigurator = Nothing
    Private ovcfg As OverviewMapConfigurator = Nothing
    Private navcfg As NavigationConfigurator = Nothing
    Private tbcfg As ToolbarConfigurator = Nothing
    Private zcfg As ZoomLevelConfigurator = Nothing
    Private mcfg As MapCopyrightTextConfigurator = Nothing


    Public Sub New()
    End Sub


End Class
