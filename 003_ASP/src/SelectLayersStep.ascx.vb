' Runs a wizard step where the user picks map services, orders them, edits their properties and
' layer formats, and chooses a primary resource and an initial extent. Two collections are kept in
' step. MapResourceManager1 is the page's working collection, with live items that the preview map
' Map2 draws. The MapResourceManager property returns the first resource manager of the wizard's
' application model, which receives clones or mirrored settings. SelectedMapServicesTree mirrors
' both: each top-level node keeps the resource name in Value and the resource and data source info
' in Data. Most handlers answer client callbacks by filling a control's CallbackResults with
' JavaScript calls to client functions such as those on MapResourcesUIManager.
Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Profile
Imports System.Web.SessionState

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.ApplicationBuilder
Imports ESRI.ArcGIS.ADF.Web
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF.Web.Geometry
Imports ESRI.ArcGIS.ADF.Web.DataSources

''' --------------------------------------------------------------------------------
''' <summary>
''' Wizard step used for selecting and configuring the map services of the application
''' </summary>
''' --------------------------------------------------------------------------------
Partial Public Class Modules_Applications_Wizard_SelectLayersStep
    Inherits ApplicationBuilderWizardStepBase
    Implements IRequiresSessionState

    ''' <summary>
    ''' Casts the request's profile to DefaultProfile. CType throws InvalidCastException if the
    ''' profile is of another type.
    ''' </summary>
    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            Return CType(Context.Profile, DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Casts the running HttpApplication to the site's global_asax class. CType throws
    ''' InvalidCastException if it is of another type.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Runs whenever the child controls are built. Event handlers and the properties panel live
    ''' only for one request, so both must be attached again here before any callback event can
    ''' reach them.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()
        ' Hooks the discovery control's add, remove and pick events, and limits it to map
        ' resources, before any of its events fire in this request.
        WireUpDataSourceEvents()

        'Create the child controls used for the map service properties
        MapServicePropertiesEditor.Controls.Clear()
        ' The editor is cleared first so that building the controls again does not stack a second
        ' panel inside it.
        mapServicesProperties = New PropertyPanel
        ' A fixed ID keeps the panel's ClientID stable across requests. OnPreRender sends that
        ' ClientID to the client as MapServicePropertiesEditorClientID.
        mapServicesProperties.ID = "MapServicesPropertiesPanel"

        AddHandler mapServicesProperties.PropertyChange, AddressOf mapServicesProperties_PropertyChange

        MapServicePropertiesEditor.Controls.Add(mapServicesProperties)

    End Sub

    ''' <summary>
    ''' Handles an edit in the properties panel. The panel's properties are turned into UIParameters
    ''' and applied to the selected node's resource and data source info. The handler then branches
    ''' on the changed property. Name, Transparency, ImageFormat, Visibility and DynamicTiling each
    ''' update display settings directly. Any other property ID is treated as a data-source
    ''' configuration parameter: a fresh resource item is built from the updated info and its
    ''' Definition is copied into both collections. Map2 then redraws the resource, and its callback
    ''' results travel back through the panel.
    ''' </summary>
    Private Sub mapServicesProperties_PropertyChange(ByVal sender As Object, ByVal args As PropertyChangeEventArgs)
        Dim pnl As PropertyPanel = TryCast(sender, PropertyPanel)

        Dim paramsColl As Dictionary(Of String, UIParameter) = ConvertPropertiesToUIParameters(args.Properties)
        Dim selectedNode As TreeViewPlusNode = SelectedMapServicesTree.SelectedNode
        ' The code treats depth 1 as a map service node; only those nodes carry
        ' ResourceAndDataSourceInfo. Layer nodes below them, or having no selection at all, end
        ' the handler with no output.
        If (selectedNode Is Nothing OrElse selectedNode.Depth <> 1) Then
            Return
        End If

        ' The working item is found through the node's Value. A rename changes only the node's
        ' Text, so this lookup keeps working after a rename.
        Dim mainItem As MapResourceItem = FindMapResourceItemByName(selectedNode.Value)
        If (mainItem Is Nothing) Then
            Return
        End If

        ' Depth-1 nodes get this Data from AddMapResourceItemToSelectedMapServicesTree, which
        ' pairs the ResourceInfo with its DataSourceInfo.
        Dim resourceData As ResourceAndDataSourceInfo = TryCast(selectedNode.Data, ResourceAndDataSourceInfo)
        Dim rsInfo As ResourceInfo = resourceData.ResourceInfo
        Dim dsInfo As DataSourceInfo = resourceData.DataSourceInfo

        ' The configuration parameters are applied to the info objects for the View target. They
        ' are then assigned back to the node's Data, so later callbacks and the definition rebuild
        ' below read the configured values.
        ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.ApplyResourceConfiguration(dsInfo, rsInfo, paramsColl, DataSourceDiscoveryTarget.View.ToString())
        resourceData.DataSourceInfo = dsInfo
        resourceData.ResourceInfo = rsInfo

        Dim mapResourceName As String = selectedNode.Value
        ' Starts as True so that any property ID not listed in the cases below rebuilds the
        ' resource definition at the end of the method.
        Dim hasToRefreshMapServiceInHost As Boolean = True
        Select Case args.PropertyID

            ' Rename path. For a non-empty new name it updates the tree text, renames the model
            ' item, and updates client state. For an empty name it restores the old name in the
            ' panel instead.
            Case "Name"
                Dim oldName As String = args.OldValue
                Dim newName As String = args.NewValue
                If (Not String.IsNullOrEmpty(newName)) Then
                    mapResourceName = args.NewValue
                    ' RefreshMapResourceItemName changes only the node's Text and returns the
                    ' tree's callback results, which are merged into the panel's results.
                    pnl.CallbackResults.CopyFrom((RefreshMapResourceItemName(selectedNode, args.NewValue)))
                    ' Looked up by node Value, the name the working item kept; oldName is the previous
                    ' new name after a second rename.
                    ApplyMapResourceItemNameChange(selectedNode.Value, newName)
                    ' ToJavaScriptString yields a quoted, escaped literal, so the assignment stays
                    ' valid JavaScript whatever characters the name holds.
                    pnl.CallbackResults.Add(CallbackResult.CreateJavaScript("g_selectedLayerName = " & ToJavaScriptString(newName) & ";"))

                    ' The trailing line break and eleven tabs only add whitespace to the emitted
                    ' script. RenameMapResource receives both names as escaped string literals.
                    Dim script As String = String.Format("RenameMapResource({0}, {1});" & vbCrLf & New String(ControlChars.Tab, 11), ToJavaScriptString(oldName), ToJavaScriptString(newName))
                    pnl.CallbackResults.Add(CallbackResult.CreateJavaScript(script))
                Else
                    'An empty name is not allowed, restore the old name in the properties panel
                    pnl.Properties = args.Properties
                    ' Finds the Name entry among the posted properties, resets its text box to the
                    ' old value, and then re-sends the whole list as JSON so the client panel
                    ' shows the old name again.
                    For Each prop As [Property] In pnl.Properties
                        If (String.Compare(prop.PropertyID, "Name") = 0) Then
                            prop.TextBoxValue = oldName
                            Exit For
                        End If
                    Next
                    Dim propJSON As String = pnl.GetPropertiesAsJSON()
                    Dim script As String = String.Format("MapResourcesUIManager.DisplayPropertiesForMapService({0});", propJSON)
                    pnl.CallbackResults.Add(CallbackResult.CreateJavaScript(script))
                End If
                ' Whether or not the rename was accepted, the Name case skips the definition
                ' rebuild. For an accepted rename, mapResourceName now holds the new name for the
                ' Map2 refresh below.
                hasToRefreshMapServiceInHost = False
            Case "Transparency"
                ApplyMapResourceTransparencyChange(mapResourceName, args.NewValue)
                hasToRefreshMapServiceInHost = False
            Case "ImageFormat"
                ' Enum.Parse throws ArgumentException for a value that is not a WebImageFormat
                ' name. The dropdown built in RefreshMapServiceProperties offers only the names
                ' from Enum.GetNames.
                Dim newFormat As WebImageFormat = CType([Enum].Parse(GetType(WebImageFormat), args.NewValue), WebImageFormat)
                ApplyMapResourceImageFormatChange(mapResourceName, newFormat)
                hasToRefreshMapServiceInHost = False
            Case "Visibility"
                ' Boolean.TryParse sets its output to False when parsing fails, so text that
                ' cannot be parsed hides the resource rather than keeping the initial True.
                Dim isVisible As Boolean = True
                Boolean.TryParse(args.NewValue, isVisible)
                ApplyMapResourceVisibilityChange(mapResourceName, isVisible)
                hasToRefreshMapServiceInHost = False
            Case "DynamicTiling"
                ' Text that cannot be parsed also leaves dynamicTile False, so seamless panning is
                ' turned off.
                Dim dynamicTile As Boolean = False
                Boolean.TryParse(args.NewValue, dynamicTile)

                hasToRefreshMapServiceInHost = False
                ApplyDynamicTilingChange(mapResourceName, dynamicTile)
        End Select

        If (hasToRefreshMapServiceInHost) Then
            Dim rscType As String = String.Empty
            ' Builds a definer for the data source type and turns the configured info into a new
            ' MapResourceItem. Only that item's Definition is copied into the existing items; the
            ' new item itself is not added anywhere.
            Dim definer As IDataSourceDefiner = ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.CreateDataSourceDefiner(dsInfo.DataSourceType, DataSourceDiscoveryTarget.View.ToString(), rscType)
            Dim rsItem As MapResourceItem = TryCast(ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.ToResourceItem(definer, dsInfo, rsInfo, mapResourceName), MapResourceItem)
            ApplyMapResourceDefinitionChange(mapResourceName, rsItem.Definition)
        End If

        ' Redraws the named resource in the preview map and forwards Map2's callback output
        ' through the panel, so the client sees the change.
        Map2.RefreshResource(mapResourceName)
        pnl.CallbackResults.CopyFrom(Map2.CallbackResults)
    End Sub

    ''' <summary>
    ''' Follows the pattern of the other Apply methods. The working item is found by name and
    ''' updated together with its live resource. Then the model item at the same position is
    ''' updated. Both lookups search the working collection with the same comparison, so they either
    ''' both find the item or both miss it.
    ''' </summary>
    Private Sub ApplyDynamicTilingChange(ByVal mapResourceName As String, ByVal enable As Boolean)
        Dim mapResItem As MapResourceItem = FindMapResourceItemByName(mapResourceName)
        Dim mapResourceItemIndex As Integer = FindIndexOfMapResourceByName(mapResourceName)
        Dim mapResource As IMapResource

        If (Not mapResItem Is Nothing) Then
            mapResItem.DisplaySettings.EnableDynamicTiling = enable
            mapResource = TryCast(mapResItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                mapResource.DisplaySettings.EnableDynamicTiling = enable
            End If
        End If
        ' Reusing the working collection's index in the model is valid only while the two
        ' collections hold the same order. Adding, removing and SwapMapResources keep that order.
        ' The bounds check covers a missing name (index -1) and a model that is shorter.
        If (mapResourceItemIndex > -1 AndAlso mapResourceItemIndex < MapResourceManager.ResourceItems.Count) Then
            Dim resItem As MapResourceItem = MapResourceManager.ResourceItems(mapResourceItemIndex)
            resItem.DisplaySettings.EnableDynamicTiling = enable
            mapResource = TryCast(resItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                mapResource.DisplaySettings.EnableDynamicTiling = enable
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the resource's ImageFormat to the WebImageFormat shown in the dropdown. PNG maps to
    ''' PNG32, and any value not listed also falls back to PNG32. For example, ImageFormat.JPG gives
    ''' WebImageFormat.JPG.
    ''' </summary>
    Private Function convertFromImageFormat(ByVal img As ImageFormat) As WebImageFormat
        Dim webImgFormat As WebImageFormat = WebImageFormat.PNG32

        Select Case img
            Case ImageFormat.PNG
                webImgFormat = WebImageFormat.PNG32
            Case ImageFormat.GIF
                webImgFormat = WebImageFormat.GIF
            Case ImageFormat.JPG
                webImgFormat = WebImageFormat.JPG
            Case ImageFormat.MAP
                webImgFormat = WebImageFormat.MAP
            Case ImageFormat.PNG24
                webImgFormat = WebImageFormat.PNG24
            Case ImageFormat.PNG8
                webImgFormat = WebImageFormat.PNG8
        End Select

        Return webImgFormat
    End Function

    ''' <summary>
    ''' Reverse of convertFromImageFormat. PNG32 maps back to PNG, and any value not listed defaults
    ''' to PNG, so PNG to PNG32 and back ends at PNG again.
    ''' </summary>
    Private Function convertToImageFormat(ByVal img As WebImageFormat) As ImageFormat
        Dim imgFormat As ImageFormat = ImageFormat.PNG

        Select Case img
            Case WebImageFormat.GIF
                imgFormat = ImageFormat.GIF
            Case WebImageFormat.JPG
                imgFormat = ImageFormat.JPG
            Case WebImageFormat.MAP
                imgFormat = ImageFormat.MAP
            Case WebImageFormat.PNG24
                imgFormat = ImageFormat.PNG24
            Case WebImageFormat.PNG8
                imgFormat = ImageFormat.PNG8
            Case WebImageFormat.PNG32
                imgFormat = ImageFormat.PNG
        End Select

        Return imgFormat
    End Function

    ''' <summary>
    ''' Client setup is needed only on a full page render. Callbacks and async postbacks return
    ''' early, after the base pre-render, so the startup script and attributes are not sent again.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        MyBase.OnPreRender(e)
        If (Me.IsCallback = True OrElse ScriptManager1.IsInAsyncPostBack = True) Then
            Return
        End If

        ' Nine placeholders are filled in order. Values {0}–{2} and {5}–{8} are localized strings;
        ' {3} and {4} are client IDs used to find the property panel and the layer format editor.
        Dim script As String = "            " & vbCrLf & _
            "                                MapResourcesUIManager.MapServiceRequiredMessage = '{0}';" & vbCrLf & _
            "                                MapResourcesUIManager.DefaultTextString = '{1}';" & vbCrLf & _
            "                                MapResourcesUIManager.ConfirmDeleteHost = '{2}';                                                                " & vbCrLf & _
            "                                MapResourcesUIManager.MapServicePropertiesEditorClientID = '{3}';" & vbCrLf & _
            "                                MapResourcesUIManager.LayerDefinitionEditorClientID = '{4}';" & vbCrLf & _
            "                                MapResourcesUIManager.SetInitialExtentHeader = '{5}';" & vbCrLf & _
            "                                MapResourcesUIManager.MapPreviewHeader = '{6}';                                " & vbCrLf & _
            "                                MapResourcesUIManager.CancelButtonText = '{7}';" & vbCrLf & _
            "                                MapResourcesUIManager.CloseButtonText = '{8}';" & vbCrLf & _
            "                                "

        ' The argument order must match the placeholders above. mapServicesProperties exists only
        ' after CreateChildControls has run.
        script = String.Format(script, _
                               Resources.ManagerResources.MapServiceRequired, _
                               Resources.ManagerResources.DefaultItem, _
                               Resources.ManagerResources.ConfirmRemoveHost, _
                               mapServicesProperties.ClientID, _
                               LayerFormatEditor.ClientID, _
                               Resources.ManagerResources.SetInitialExtent, _
                               Resources.ManagerResources.MapPreview, _
                               Resources.ManagerResources.Cancel, _
                               Resources.ManagerResources.Close)

        ' The "ClientIDs" key, together with this control's type, makes the script register once
        ' per page. The final True asks ScriptManager to wrap it in script tags.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ClientIDs", script, True)

        ' Copies the onclick script of the callback buttons onto the visible up and down buttons
        ' and appends "return false" so the browser does not submit the form.
        btnUp.OnClientClick = btnUpCallback.Attributes("onclick") & ";return false;"
        btnDown.OnClientClick = btnDownCallback.Attributes("onclick") & ";return false;"
        ' Finish first saves the layer format editor on the client. SaveLayerFormatBeforeFinish
        ' then answers with FinishWizardAfterLayerFormatSave, which ends the wizard.
        btnFinish.Attributes.Item("onclick") = "SaveLayerFormatEditorContentsBeforeFinish();return false;"
        btnCancel.Attributes.Item("onclick") = CancelButtonJavascript
        lstPrimaryMapResources.Attributes.Item("onchange") = "SetPrimaryMapResource(this);"
        rdoUseCustomExtent.Attributes.Item("onclick") = "OnCustomExtentClick();"
        rdoUseDefaultExtent.Attributes.Item("onclick") = "OnDefaultExtentClick();"
        btnInitialExtentMapLaunch.Attributes.Item("onclick") = "ShowMapPreviewPanel('initial');return false;"
        imgZoomSliderTop.Attributes.Item("onclick") = "ZoomIn();"
        imgZoomSliderBottom.Attributes.Item("onclick") = "ZoomOut();"
    End Sub

    ''' <summary>
    ''' Adds a picked service. It rejects a missing data source and duplicates, then builds a
    ''' MapResourceItem and appends it to the working collection, where initialization errors can
    ''' surface. A rotation error is accepted only while no primary resource is set. Spatial
    ''' reference errors go to handleSpatialReferenceConflictOnAdd. On success the item is cloned
    ''' into the model and a tree node is added. Otherwise the appended item is taken out again.
    ''' Returns True only when the service was added.
    ''' </summary>
    Protected Function AddServiceToSelectedList(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal rsInfo As ResourceInfo, ByVal resourceName As String, ByVal dsInfo As DataSourceInfo) As Boolean
        ' Without data source info there is nothing to build a definer from, so the call returns
        ' False with no client output.
        If dsInfo Is Nothing Then
            Return False
        End If
        Dim rscType As String = String.Empty

        'Check to see if we already added the active server and database and Resource
        If (AlreadyAddedMapResource(dsInfo, rsInfo)) Then
            Return False
        End If
        Dim resItemAdded As Boolean = False
        Dim rsItem As MapResourceItem = Nothing
        Try
            Dim definer As IDataSourceDefiner = ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.CreateDataSourceDefiner(dsInfo.DataSourceType, DataSourceDiscoveryTarget.View.ToString(), rscType)
            rsItem = TryCast(ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.ToResourceItem(definer, dsInfo, rsInfo, resourceName), MapResourceItem)
            ' The exceptions handled below come from ToResourceItem or from this Add. resItemAdded
            ' becomes True only when neither throws.
            MapResourceManager1.ResourceItems.Add(rsItem)
            resItemAdded = True

        Catch rotEx As RotationNotSupportedException
            ' With no primary resource chosen, the item is kept despite the rotation error.
            ' Otherwise the client is alerted, and the cleanup at the end removes the item.
            If (String.IsNullOrEmpty(WebSiteModel.WebPage.PrimaryMapResource)) Then
                resItemAdded = True
            Else
                ' A callback result of type "invoke" with the arguments "alert" and the message
                ' makes the client show an alert.
                sender.CallbackResults.Add(New CallbackResult(DirectCast(Nothing, String), DirectCast(Nothing, String), "invoke", New Object() {"alert", Resources.ManagerResources.RotationNotSupportedForPrimaryResource}))
            End If
        Catch ex As Exception
            If (TypeOf ex Is SpatialReferenceNotSupportedException OrElse TypeOf ex Is UnsupportedSpatialReferenceException) Then
                ' rsItem is still Nothing if ToResourceItem itself threw. The handler then returns
                ' False, and the failure message is shown.
                Dim sr As Boolean = handleSpatialReferenceConflictOnAdd(rsItem)
                If sr Then
                    resItemAdded = True
                Else
                    Dim failureMessage As String = String.Format(Resources.ManagerResources.ResourceInitFailed, ex.Message)
                    failureMessage = Utility.MakeStringJavascriptSafe(failureMessage)
                    sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showServiceAddFailedMessage('{0}');", failureMessage)))
                End If
            Else
                ' Console and event log writes sit inside an empty Try so that a failing log write
                ' cannot replace the failure message sent to the client below.
                Try
                    Console.WriteLine(ex.Message & vbCrLf & ex.StackTrace)
                    EventLog.WriteEntry("ArcGIS Server Manager", ex.Message & vbCrLf & ex.StackTrace)
                Catch
                End Try
                Dim failureMessage As String = String.Format(Resources.ManagerResources.ResourceInitFailed, ex.Message)
                failureMessage = Utility.MakeStringJavascriptSafe(failureMessage)
                sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showServiceAddFailedMessage('{0}');", failureMessage)))
            End If
        End Try

        Dim serviceAdded As Boolean = False
        If (resItemAdded) Then
            ' An item can be added without throwing and still fail to initialize. The failure
            ' message then comes from InitializationFailure, and resItemAdded is reset so the item
            ' is removed below.
            If (rsItem.FailedToInitialize) Then
                Dim failureMessage As String = String.Format(Resources.ManagerResources.ResourceInitFailed, rsItem.InitializationFailure.Message)
                failureMessage = Utility.MakeStringJavascriptSafe(failureMessage)
                sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showServiceAddFailedMessage('{0}');", failureMessage)))
                resItemAdded = False
            Else
                ' While the model has no primary resource, the preview map's primary resource is
                ' cleared to match.
                If (String.IsNullOrEmpty(WebSiteModel.WebPage.PrimaryMapResource)) Then
                    Map2.PrimaryMapResource = Nothing
                End If

                ' The model receives a Clone of the item rather than the working instance itself.
                Dim clonedResItem As MapResourceItem = TryCast(rsItem.Clone(), MapResourceItem)
                MapResourceManager.ResourceItems.Add(clonedResItem)

                ''If we reach this point, we have successfully initialized the resource item object
                AddMapResourceItemToSelectedMapServicesTree(rsItem.Name, rsInfo, dsInfo)

                ' Refreshes the tree and the transparency settings on both collections.
                ' onMapResourceAdded and the "layers selected" message then update the client.
                sender.CallbackResults.CopyFrom(RefreshSelectedMapResources())
                sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("onMapResourceAdded({0});showHideNoLayersSelectedMessage(true);", ToJavaScriptString(rsItem.Name))))

                serviceAdded = True
            End If
        End If

        ' Undoes the append to the working collection by dropping its last item, which is where
        ' the new item was added, when it was added.
        If (Not resItemAdded) Then
            If (MapResourceManager1.ResourceItems.Count > 0 AndAlso MapResourceManager1.ResourceItems(MapResourceManager1.ResourceItems.Count - 1) Is rsItem) Then
                MapResourceManager1.ResourceItems.RemoveAt(MapResourceManager1.ResourceItems.Count - 1)
            End If
        End If

        Return serviceAdded
    End Function


    ''' <summary>
    ''' Rebuilds the working collection so that the new item can join resources whose spatial
    ''' reference differs. It applies only when an item exists and no primary resource is set;
    ''' otherwise it returns False without touching the collection. On success the model's items,
    ''' cloned, come first in model order and the new item is last. If any step throws, the
    ''' collection is rebuilt from model clones alone and False is returned.
    ''' </summary>
    Private Function handleSpatialReferenceConflictOnAdd(ByVal mri As MapResourceItem) As Boolean
        If (mri Is Nothing) Then
            Return False
        End If

        If (Not String.IsNullOrEmpty(WebSiteModel.WebPage.PrimaryMapResource)) Then
            Return False
        End If

        Try
            'This is the case where the user is trying to add a map resource
            'with spatial reference information that conflict with the other 
            'spatial reference information from the other resources in the
            'resource collection model, and cannot be handled programatically
            'to warp each layer's spatial reference information to match
            'the master layer's spatial reference information.
            'This will cause an exception to be thrown, and we make the user
            'pick a primary map resource that will be the prime citizen
            'with respect to its spatial reference information.
            'If a user does not desire to override the primary map resource
            'name, the new map resource will not be added to the selected
            'list of map resources at all

            'Clear all existing map resources from the working resources collection
            Dim count As Integer = MapResourceManager1.ResourceItems.Count
            ' Removing from the end toward the start keeps each remaining index valid while the
            ' list shrinks.
            For idx As Integer = count - 1 To 0 Step -1
                MapResourceManager1.ResourceItems.RemoveAt(idx)
            Next

            'We add the mapResourceToAdd to the collection to make the 
            'DataSourceDiscovery user control pass the false check
            'when evaluating whether the resource can be added, and
            MapResourceManager1.ResourceItems.Add(mri)

            'Then add each of the resource items from the resource model into the 
            'resource collection of the web application.

            For Each mapResource As MapResourceItem In MapResourceManager.ResourceItems
                ' Each model item is cloned, so the model's instances never enter the working
                ' collection.
                Dim clonedResItem As MapResourceItem = TryCast(mapResource.Clone(), MapResourceItem)
                'We add the cloned map resource item to the second from the last position to
                'ensure that the order of the resources within the resource model is 
                'untampered with
                MapResourceManager1.ResourceItems.Insert(MapResourceManager1.ResourceItems.Count - 1, clonedResItem)
            Next
            ' Worked example: the model holds [A, B] and the new item is C. After clearing, the
            ' list is [C]. A is inserted at Count − 1 = 0, giving [A, C]. B is inserted at 1,
            ' giving [A, B, C]. This is model order followed by the new item, which
            ' AddServiceToSelectedList then clones into the model.
            Return True
        Catch
            'Restore the state of our collection back to that of the model
            Dim count As Integer = MapResourceManager1.ResourceItems.Count
            ' Restores the working collection to clones of the model in model order, dropping the
            ' new item and any partial insertions.
            For idx As Integer = count - 1 To 0 Step -1
                MapResourceManager1.ResourceItems.RemoveAt(idx)
            Next

            For Each mapResource As MapResourceItem In MapResourceManager.ResourceItems
                Dim clonedResItem As MapResourceItem = TryCast(mapResource.Clone(), MapResourceItem)
                MapResourceManager1.ResourceItems.Add(clonedResItem)
            Next
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Removes the selected top-level service. The node goes first. The working item, found by node
    ''' Value, is disposed and removed. The model item, found by node Text with the failed-to-init
    ''' suffix stripped, is removed too. The primary resource is cleared on Map2 and in the model if
    ''' it was the removed item. Tasks that depend on the resource lose their Tag. Client scripts
    ''' then update the selection state.
    ''' </summary>
    Protected Sub RemoveSelectedServiceNode(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As CallbackButton = TryCast(sender, CallbackButton)
        Dim selectedNode As TreeViewPlusNode = SelectedMapServicesTree.SelectedNode
        Dim resourceName As String = ""
        Dim mapResourceValue As String = ""
        ' With nothing selected the handler returns early and sends no callback output.
        If (selectedNode Is Nothing) Then
            Return
        End If

        resourceName = selectedNode.Text
        ' Strips a trailing space plus the FailedToInit resource text, so a node labelled that way
        ' still matches its model item by the bare name.
        resourceName = resourceName.Replace(" " & Resources.ManagerResources.FailedToInit, "")
        mapResourceValue = selectedNode.Value


        ' The node is removed before the counts below are read, so Nodes.Count = 0 means that no
        ' services remain.
        SelectedMapServicesTree.Nodes.Remove(selectedNode)

        Dim rsItem As MapResourceItem = FindMapResourceItemByNameInModel(resourceName)
        Dim modelRSItem As MapResourceItem = FindMapResourceItemByName(mapResourceValue)

        If (SelectedMapServicesTree.Nodes.Count = 0) Then
            'No map resources left, so the initial extent no longer applies
            WebSiteModel.WebPage.MapInitialExtent = Nothing
        End If

        'Remove the map resource item from the resource collection
        If (Not modelRSItem Is Nothing) Then
            ' The resource is disposed while it is still in the collection. Its Name is read
            ' afterwards only for the primary-resource comparisons.
            modelRSItem.DisposeResource()
            MapResourceManager1.ResourceItems.Remove(modelRSItem)
            ' The comparison uses the working item's name, on both Map2 and the model, so a
            ' removed primary resource is not left behind.
            If (Map2.PrimaryMapResource = modelRSItem.Name) Then
                Map2.PrimaryMapResource = Nothing
            End If
            If (WebSiteModel.WebPage.PrimaryMapResource = modelRSItem.Name) Then
                WebSiteModel.WebPage.PrimaryMapResource = Nothing
            End If
        End If

        'Remove the item from the resource model too
        If (Not rsItem Is Nothing) Then
            MapResourceManager.ResourceItems.Remove(rsItem)
        End If


        ' Uses the stripped name, the same one used for the model lookup, when matching task
        ' dependencies.
        RemoveAllTasksDependentOnMapResource(resourceName)

        ''Refresh the tree view and make the UI reflect the change
        btn.CallbackResults.CopyFrom(RefreshSelectedMapResources())

        ' Removal is reported to the client only when the model item was found. Tree and map
        ' refresh results are sent either way.
        If (Not rsItem Is Nothing) Then
            btn.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("onMapResourceRemoved({0});", ToJavaScriptString(rsItem.Name))))
            btn.CallbackResults.Add(CallbackResult.CreateJavaScript("g_selectedLayerName = """";g_isLayerSelected = false;"))
        End If

        ' With no services left, the client shows the "no layers selected" message and clears its
        ' selection flags.
        If (SelectedMapServicesTree.Nodes.Count = 0) Then
            btn.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showHideNoLayersSelectedMessage(false);")))
            btn.CallbackResults.Add(CallbackResult.CreateJavaScript("g_selectedLayerName = """";g_isLayerSelected = false;"))
        End If
    End Sub

    ''' <summary>
    ''' Builds the properties panel for a service node in a fixed order: Name, Visibility, read-only
    ''' data source properties, Transparency, ImageFormat, DynamicTiling, then the data source's
    ''' configuration parameters. The model item is found by node Text. The panel's list is
    ''' replaced, and its JSON is sent to MapResourcesUIManager. The property IDs used here are the
    ''' ones that mapServicesProperties_PropertyChange branches on.
    ''' </summary>
    Private Function RefreshMapServiceProperties(ByVal selectedNode As TreeViewPlusNode) As CallbackResultCollection
        Dim callbackResCollection As New CallbackResultCollection
        ' Nodes without Data, such as layer placeholders or unavailable resources, yield an empty
        ' result collection.
        If (selectedNode Is Nothing OrElse selectedNode.Data Is Nothing) Then
            Return callbackResCollection
        End If

        Dim mainItem As MapResourceItem = FindMapResourceItemByNameInModel(selectedNode.Text)
        If (mainItem Is Nothing) Then
            Return callbackResCollection
        End If

        Dim resourceData As ResourceAndDataSourceInfo = TryCast(selectedNode.Data, ResourceAndDataSourceInfo)
        Dim rsInfo As ResourceInfo = resourceData.ResourceInfo
        Dim dsInfo As DataSourceInfo = resourceData.DataSourceInfo
        Dim props As New List(Of [Property])

        ' The cast reaches the Name of the GISResourceItem base type. The empty last argument
        ' leaves the Name field without help text.
        props.Add(New [Property]("Name", Resources.ManagerResources.NamePrompt, CType(mainItem, GISResourceItem).Name, String.Empty))

        props.Add(New BooleanProperty("Visibility", Resources.ManagerResources.VisibilityPrompt, _
                                    String.Empty, mainItem.DisplaySettings.Visible))

        'Get some static info about the resources and add it to the list of properties
        Dim readOnlyParams As Dictionary(Of String, String) = ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.GetResourceProperties(dsInfo, _
                                                        rsInfo, DataSourceDiscoveryTarget.View.ToString())

        If (Not readOnlyParams Is Nothing) Then
            For Each propName As String In readOnlyParams.Keys
                ' Each read-only property uses its key both as ID and as label, and shows the
                ' value from GetResourceProperties.
                props.Add(New ReadOnlyProperty(propName, propName, String.Empty, readOnlyParams(propName)))
            Next
        End If
        props.Add(New [Property]("Transparency", Resources.ManagerResources.TransparencyPrompt, _
                            Convert.ToString(mainItem.DisplaySettings.Transparency), Resources.ManagerResources.TransparencyHelpText))

        ' Takes the item's ImageFormat, converts it, and then takes the enum name. An item stored
        ' as ImageFormat.PNG shows "PNG32" selected among all WebImageFormat names.
        Dim selectedFormatVal As String = [Enum].GetName(GetType(WebImageFormat), convertFromImageFormat(mainItem.DisplaySettings.ImageDescriptor.ImageFormat))
        Dim imageFormatDropDown As New DropDownProperty("ImageFormat", Resources.ManagerResources.LayerImageFormat, _
                                                        [Enum].GetNames(GetType(WebImageFormat)), selectedFormatVal, _
                                                        String.Empty, "150", -1)

        props.Add(imageFormatDropDown)

        ' EnableDynamicTiling is nullable; an unset value is shown as off.
        Dim enableDynPanning As Boolean = (mainItem.DisplaySettings.EnableDynamicTiling.HasValue AndAlso mainItem.DisplaySettings.EnableDynamicTiling.Value = True)
        props.Add(New BooleanProperty("DynamicTiling", Resources.ManagerResources.SeamlessPanning, String.Empty, enableDynPanning))


        'Add those properties that are configured by way of the contract when publishing these layers to the server
        'Get some static info about the resources and add it to the list of properties
        Dim uiParams As New Dictionary(Of String, UIParameter)

        ' Configuration parameters are copied into a fresh dictionary, so a Nothing result from
        ' GetResourceConfigParameters just adds no properties.
        Dim uiParameters As Dictionary(Of String, UIParameter) = ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.GetResourceConfigParameters(dsInfo, _
                                                        rsInfo, DataSourceDiscoveryTarget.View.ToString())
        If (Not uiParameters Is Nothing) Then
            For Each propKey As String In uiParameters.Keys
                Dim param As UIParameter = uiParameters(propKey)
                uiParams.Add(propKey, param)
            Next
        End If

        props.AddRange(ConvertUIParametersToProperties(uiParams))
        ' The panel's list must be set before GetPropertiesAsJSON, which serializes whatever the
        ' panel currently holds.
        mapServicesProperties.Properties = props
        Dim propJSON As String = mapServicesProperties.GetPropertiesAsJSON()

        Dim script As String = String.Format("MapResourcesUIManager.DisplayPropertiesForMapService({0});", propJSON)
        callbackResCollection.Add(CallbackResult.CreateJavaScript(script))

        Return callbackResCollection
    End Function

    ''' <summary>
    ''' Turns each configuration parameter into one panel property. A parameter without choices
    ''' becomes a text Property. One whose choices all parse as plain strings becomes a
    ''' DropDownProperty. One with any UIParameterChoice becomes a MultipleChoiceProperty with one
    ''' PropertyGroup per choice, and its IDs are built as "id;choiceIndex" and
    ''' "id;choiceIndex;parameterIndex". For example, parameter X whose choice 1 has two sub
    ''' parameters yields group "X;1" holding "X;1;0" and "X;1;1".
    ''' </summary>
    Private Function ConvertUIParametersToProperties(ByVal paramsColl As Dictionary(Of String, UIParameter)) As List(Of [Property])
        Dim properties As New List(Of [Property])
        If (paramsColl Is Nothing) Then
            Return properties
        End If

        For Each paramID As String In paramsColl.Keys
            Dim param As UIParameter = paramsColl(paramID)
            Dim id As String = paramID
            Dim prop As [Property] = Nothing

            ' A Nothing or empty Choices array means a free-text value that starts at
            ' DefaultValue.
            If (param.Choices Is Nothing OrElse param.Choices.Length <= 0) Then
                prop = New [Property](id, param.Label, param.DefaultValue, param.Help)
            Else

                ' A MultipleChoiceProperty is created first. The branch below replaces it with a
                ' dropdown when no choice turns out to be a UIParameterChoice.
                prop = New MultipleChoiceProperty(id, param.Label, param.Help, param.ChoiceSelectedIndex)
                Dim choiceIndx As Integer = 0
                Dim uiParamChoices As New List(Of ESRI.ArcGIS.ADF.Web.Choice)
                Dim allChoicesAreStringObjects As Boolean = True

                For Each choiceString As String In param.Choices
                    ' Choice.Parse turns each stored string into a Choice object. Its runtime type
                    ' decides whether the choice counts as a plain string.
                    Dim choiceObj As ESRI.ArcGIS.ADF.Web.Choice = ESRI.ArcGIS.ADF.Web.Choice.Parse(choiceString)
                    If (TypeOf (choiceObj) Is UIParameterChoice) Then
                        allChoicesAreStringObjects = False
                    End If
                    uiParamChoices.Add(choiceObj)

                Next

                'We add the property objects in only one of 2 cases:
                '1. All choices represented as their uiParam values
                '2. All choices represented as string objects
                'We cannot represent a mixture of the 2 right now

                If (allChoicesAreStringObjects) Then
                    'Fix for AR: 00172810. If the choices are not of the type UIParam,
                    'Simply add them as Dropdown choices
                    prop = New DropDownProperty(id, param.Label, param.Choices, param.DefaultValue, param.Help, param.Width, -1)
                Else
                    ' Builds one group per choice. choiceIndx grows only for choices that reach
                    ' the end of the loop body; a UIParameterChoice without a ChoiceParameter is
                    ' skipped through Continue For and does not advance it.
                    For Each choiceObj As ESRI.ArcGIS.ADF.Web.Choice In uiParamChoices
                        'Check whether the ui param is a choice parameter or its a sub parameter that holds
                        ' the information regarding the choices.
                        'If it is a choice parameter, set the properties
                        'of the underlying controls appropriately.
                        'If it is not a choice parameter, then add default values of the corresponding
                        'UI property control
                        Dim propGroup As PropertyGroup = New PropertyGroup(id & ";" & choiceIndx.ToString(), "")
                        Dim subProp As [Property] = Nothing


                        If (TypeOf (choiceObj) Is UIParameterChoice) Then
                            Dim uiParamChoice As UIParameterChoice = TryCast(choiceObj, UIParameterChoice)
                            Dim subUIParam As UIParameter = uiParamChoice.ChoiceParameter

                            If (subUIParam Is Nothing) Then
                                Continue For
                            End If
                            propGroup.Label = subUIParam.Label

                            ' A nested parameter takes one of three shapes: with choices it
                            ' becomes a dropdown; with sub parameters it becomes a child group of
                            ' properties; otherwise it becomes a single text property.
                            If (Not subUIParam.Choices Is Nothing AndAlso subUIParam.Choices.Length > 0) Then
                                subProp = New DropDownProperty(id & ";" & choiceIndx.ToString(), subUIParam.Label, subUIParam.Choices, subUIParam.DefaultValue, subUIParam.Help, subUIParam.Width, -1)
                                propGroup.AddProperty(subProp)
                            ElseIf (Not subUIParam.SubParameters Is Nothing AndAlso subUIParam.SubParameters.Length > 0) Then
                                ' The child group reuses the "id;choiceIndex" ID of its parent
                                ' group. Its properties add a third segment for their position.
                                Dim chldpropGrp As PropertyGroup = New PropertyGroup(id & ";" & choiceIndx.ToString(), subUIParam.Label)
                                propGroup.AddPropertyGroup(chldpropGrp)
                                Dim parameterIndex As Integer = 0

                                For Each uiParamChoiceSubParam As ESRI.ArcGIS.ADF.Web.UIParameter In subUIParam.SubParameters

                                    If (Not uiParamChoiceSubParam.Choices Is Nothing AndAlso _
                                        uiParamChoiceSubParam.Choices.Length > 0) Then
                                        subProp = New DropDownProperty(id & ";" & choiceIndx.ToString() & ";" & parameterIndex.ToString(), uiParamChoiceSubParam.Label, uiParamChoiceSubParam.Choices, uiParamChoiceSubParam.DefaultValue, uiParamChoiceSubParam.Help, uiParamChoiceSubParam.Width, uiParamChoiceSubParam.ChoiceSelectedIndex)
                                    Else
                                        subProp = New [Property](id & ";" & choiceIndx.ToString() & ";" & parameterIndex.ToString(), uiParamChoiceSubParam.Label, uiParamChoiceSubParam.DefaultValue, uiParamChoiceSubParam.Help)

                                    End If
                                    chldpropGrp.AddProperty(subProp)
                                    parameterIndex += 1
                                Next
                            Else
                                subProp = New [Property](id & ";" & choiceIndx.ToString(), subUIParam.Label, subUIParam.DefaultValue, subUIParam.Help)
                                ' This branch fills the group's Properties list directly with a
                                ' new list instead of calling AddProperty.
                                propGroup.Properties = New List(Of [Property])
                                propGroup.Properties.Add(subProp)
                            End If
                        ElseIf TypeOf (choiceObj) Is StringChoice Then
                            Dim strChoice As StringChoice = TryCast(choiceObj, StringChoice)
                            ' A string choice mixed in with parameter choices becomes a group
                            ' holding one empty-valued property labelled by the choice's Text.
                            subProp = New [Property](id & ";" & choiceIndx.ToString(), strChoice.Text, "", "")
                            propGroup.AddProperty(subProp)
                        End If



                        ' prop is always a MultipleChoiceProperty in this branch, so the cast does
                        ' not yield Nothing here.
                        Call TryCast(prop, MultipleChoiceProperty).PropertyGroups.Add(propGroup)
                        choiceIndx += 1

                    Next

                End If
            End If
            properties.Add(prop)
        Next
        Return properties

    End Function


    ''' <summary>
    ''' Reverses ConvertUIParametersToProperties for the values the panel posts back, keyed by
    ''' PropertyID. A dropdown contributes its SelectedOption and other properties their text box
    ''' value. A multiple-choice property keeps its selected index, and each group becomes a
    ''' UIParameterChoice serialized with ToString into the parameter's Choices.
    ''' </summary>
    Private Function ConvertPropertiesToUIParameters(ByVal props As List(Of [Property])) As Dictionary(Of String, UIParameter)
        Dim paramsColl As New Dictionary(Of String, UIParameter)
        If (props Is Nothing) Then
            Return paramsColl
        End If

        For Each prop As [Property] In props
            Dim id As String = prop.PropertyID
            Dim textBoxVal As String = prop.TextBoxValue
            ' DropDownProperty's SelectedOption overrides the text box value as the parameter's
            ' value.
            If (TypeOf (prop) Is DropDownProperty) Then
                textBoxVal = TryCast(prop, DropDownProperty).SelectedOption
            End If
            Dim param As New UIParameter(True, prop.LabelText, prop.HelpText, textBoxVal)

            If (TypeOf (prop) Is MultipleChoiceProperty) Then
                ''Deal with multiplechoice property and add it to the param
                Dim mcprop As MultipleChoiceProperty = TryCast(prop, MultipleChoiceProperty)
                param.ChoiceSelectedIndex = mcprop.SelectedIndex
                Dim choiceCollection As New List(Of String)
                For Each propGrp As PropertyGroup In mcprop.PropertyGroups
                    Dim choiceObjUIParam As New UIParameterChoice

                    If (propGrp.Properties IsNot Nothing) Then
                        For Each subPrp As [Property] In propGrp.Properties
                            Dim subUIParam As New UIParameter(True, subPrp.LabelText, subPrp.HelpText, subPrp.TextBoxValue)
                            If (TypeOf (subPrp) Is DropDownProperty) Then
                                subUIParam.Choices = TryCast(subPrp, DropDownProperty).DropDownOptions
                                subUIParam.DefaultValue = TryCast(subPrp, DropDownProperty).SelectedOption
                                subUIParam.ChoiceSelectedIndex = TryCast(subPrp, DropDownProperty).SelectedIndex
                            End If
                            ' ChoiceParameter is assigned inside the loop, so when a group holds
                            ' several direct properties the last one is the one kept.
                            choiceObjUIParam.ChoiceParameter = subUIParam
                        Next
                    End If


                    ' A group with child groups gets a new ChoiceParameter labelled with the
                    ' group's label. SubParameters is reassigned for each child group that has
                    ' properties, so the last such child group determines the final set.
                    If (propGrp.SubProperties IsNot Nothing) Then
                        choiceObjUIParam.ChoiceParameter = New UIParameter(True, propGrp.Label, "", "")
                        For Each subPropGrp As PropertyGroup In propGrp.SubProperties
                            If (subPropGrp.Properties IsNot Nothing) Then
                                Dim subUIParamColl As New List(Of UIParameter)
                                For Each subPrp As [Property] In subPropGrp.Properties
                                    Dim subUIParam As New UIParameter(True, subPrp.LabelText, subPrp.HelpText, subPrp.TextBoxValue)
                                    If (TypeOf (subPrp) Is DropDownProperty) Then
                                        subUIParam.Choices = TryCast(subPrp, DropDownProperty).DropDownOptions
                                        subUIParam.DefaultValue = TryCast(subPrp, DropDownProperty).SelectedOption
                                        subUIParam.ChoiceSelectedIndex = TryCast(subPrp, DropDownProperty).SelectedIndex
                                    End If
                                    subUIParamColl.Add(subUIParam)
                                Next
                                choiceObjUIParam.ChoiceParameter.SubParameters = subUIParamColl.ToArray()
                            End If
                        Next
                    End If

                    choiceCollection.Add(choiceObjUIParam.ToString())
                Next
                ' Choices is set only when at least one group exists; otherwise the parameter
                ' keeps none.
                If (choiceCollection.Count > 0) Then
                    param.Choices = choiceCollection.ToArray()
                End If
            End If

            ' If several properties share an ID, the first one is kept and the later ones are
            ' ignored.
            If (Not paramsColl.ContainsKey(id)) Then
                paramsColl.Add(id, param)
            End If
        Next

        Return paramsColl
    End Function




    ''' <summary>
    ''' Handles tree selection. No selection clears the client selection flags. A depth-1 node shows
    ''' the service's properties panel. A deeper node shows the layer format editor, or a "no
    ''' properties" panel if the node has no LayerDefinition.
    ''' </summary>
    Protected Sub MapServiceSelected(ByVal sender As Object, ByVal args As TreeViewPlusNodeEventArgs)
        Dim selectedNode As TreeViewPlusNode = SelectedMapServicesTree.SelectedNode
        If (selectedNode Is Nothing) Then
            SelectedMapServicesTree.CallbackResults.Add(CallbackResult.CreateJavaScript("g_selectedLayerName = """";g_isLayerSelected = false;g_isSubLayerSelected = false;"))
            Return
        End If

        If (selectedNode.Depth = 1) Then
            SelectedMapServicesTree.CallbackResults.CopyFrom(RefreshMapServiceProperties(selectedNode))
            ' The node's Text, which reflects renames, is sent as g_selectedLayerName.
            SelectedMapServicesTree.CallbackResults.Add(CallbackResult.CreateJavaScript("g_selectedLayerName = " & ToJavaScriptString(selectedNode.Text) & ";g_isLayerSelected = true;g_isSubLayerSelected = false;"))
        Else
            SelectedMapServicesTree.CallbackResults.CopyFrom(DisplayPropertiesForLayer(selectedNode))
            SelectedMapServicesTree.CallbackResults.Add(CallbackResult.CreateJavaScript("g_selectedLayerName = """";g_isLayerSelected = false;g_isSubLayerSelected = true;"))
        End If
    End Sub

    ''' <summary>
    ''' Layer nodes carry the LayerDefinition that createLayerNode attached. Its LayerFormat is
    ''' serialized to JSON for the client editor.
    ''' </summary>
    Private Function DisplayPropertiesForLayer(ByVal layerNode As TreeViewPlusNode) As CallbackResultCollection
        Dim callbackResCollection As New CallbackResultCollection
        If (layerNode Is Nothing) Then
            Return callbackResCollection
        End If

        Dim layerDef As LayerDefinition = TryCast(layerNode.Data, LayerDefinition)
        If Not layerDef Is Nothing Then
            Dim json As String = layerDef.LayerFormat.ToJson()
            Dim script As String = String.Format("MapResourcesUIManager.DisplayLayerFormatEditor({0});", json)
            callbackResCollection.Add(CallbackResult.CreateJavaScript(script))
        Else
            callbackResCollection.Add(CallbackResult.CreateJavaScript("MapResourcesUIManager.DisplayNoPropertiesForLayerPanel()"))

        End If
        Return callbackResCollection
    End Function

    ''' <summary>
    ''' Stores an applied layer format on the selected layer node and pushes the updated definitions
    ''' into both collections.
    ''' </summary>
    Protected Sub LayerDefinitionApplyChanges(ByVal sender As Object, ByVal layerFormat As LayerFormat)
        SetLayerDefinitionOnSelectedMapServicesTreeNode(layerFormat)
    End Sub

    ''' <summary>
    ''' Saves the editor's pending layer format before the wizard finishes.
    ''' FinishWizardAfterLayerFormatSave is sent even when no JSON arrives, so finishing never waits
    ''' on an empty editor.
    ''' </summary>
    Protected Sub SaveLayerFormatBeforeFinish(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As CallbackButton = TryCast(sender, CallbackButton)

        Dim layerFormatAsJSON As String = btn.CallbackArguments("layerFormatAsJSON")
        If (Not String.IsNullOrEmpty(layerFormatAsJSON)) Then
            ' The client sends ampersands as the marker "__amp__", and they are turned back into
            ' "&" before the JSON is parsed.
            layerFormatAsJSON = layerFormatAsJSON.Replace("__amp__", "&")
            Dim lyrFormat As New ESRI.ArcGIS.ADF.Web.UI.WebControls.LayerFormat
            Dim serializer As New System.Web.Script.Serialization.JavaScriptSerializer
            ' For a JSON object, DeserializeObject returns a Dictionary(Of String, Object); any
            ' other JSON shape leaves retDict as Nothing.
            Dim retDict As Dictionary(Of String, Object) = TryCast(serializer.DeserializeObject(layerFormatAsJSON), Dictionary(Of String, Object))
            lyrFormat.FromJson(retDict)
            SetLayerDefinitionOnSelectedMapServicesTreeNode(lyrFormat)
        End If

        btn.CallbackResults.Add(CallbackResult.CreateJavaScript("FinishWizardAfterLayerFormatSave();"))
    End Sub

    ''' <summary>
    ''' Puts the format on the selected node's LayerDefinition, creating one if needed. It then
    ''' finds the node's top-level service node and asks the working item to update its layer
    ''' definitions. Node data along the path is copied into that definition tree, and the tree is
    ''' assigned to both the working and the model item.
    ''' </summary>
    Private Sub SetLayerDefinitionOnSelectedMapServicesTreeNode(ByVal layerFormat As LayerFormat)
        Dim selectedNode As TreeViewPlusNode = SelectedMapServicesTree.SelectedNode
        If (selectedNode Is Nothing) Then
            Return
        End If
        Dim layerDef As LayerDefinition = TryCast(selectedNode.Data, LayerDefinition)
        If layerDef Is Nothing Then
            layerDef = New LayerDefinition
        End If
        layerDef.LayerFormat = layerFormat
        selectedNode.Data = layerDef


        ' A top-level node itself has no TreeViewPlusNode parent, so selecting a service rather
        ' than a layer returns here, after its Data has already been set.
        Dim mapResourceNode As TreeViewPlusNode = FindParentMapResourceNodeForLayerNode(selectedNode)
        If (mapResourceNode Is Nothing) Then
            Return
        End If
        Dim mapResItem As MapResourceItem = FindMapResourceItemByName(mapResourceNode.Value)
        If (mapResItem Is Nothing) Then
            Return
        End If
        ' The item's layer definitions are brought up to date before they are read, so the changes
        ' below apply to the current tree.
        mapResItem.UpdateLayerDefinitions()
        Dim layerDefColl As LayerDefinitionCollection = mapResItem.LayerDefinitions

        ''If the layer format contents is same as the one from the default layers
        ''and if the layer format contents sent from server is same as the default
        ''layer format contents, set it to null otherwise it will override the contents
        ''from the server.
        If (layerDef IsNot Nothing AndAlso layerDef.LayerFormat.Contents = layerDef.LayerFormat.Fields.GetDefaultContents(True)) Then
            ' layerDef is the same object already stored on the node, so clearing Contents here
            ' also clears it in the node's data.
            layerDef.LayerFormat.Contents = Nothing
        End If
        SetLayerFormatInLayerDefinitionSubTree(layerDefColl, mapResourceNode, selectedNode, layerDef)
        ApplyLayerDefinitionChange(mapResourceNode.Value, layerDefColl)
    End Sub


    ''' <summary>
    ''' Walks the node's ValuePath, split on "/". Segment 0 is the service, segment 1 the top layer,
    ''' and later segments are nested layers, matched by Text in both the definition tree and the
    ''' TreeView. At each level the TreeView node's LayerDefinition is copied onto the matching
    ''' definition node, which keeps formats edited earlier on ancestors. The new layerDef lands on
    ''' the deepest node reached. Example: "Roads/Streets/Minor" finds "Streets" and then its child
    ''' "Minor".
    ''' </summary>
    Private Sub SetLayerFormatInLayerDefinitionSubTree(ByVal layerDefinitions As LayerDefinitionCollection, ByVal mapServiceNode As TreeViewPlusNode, ByVal layerNode As TreeViewPlusNode, ByVal layerDef As LayerDefinition)
        Dim valuePath As String = layerNode.ValuePath
        Dim layerDefNode As TreeNode(Of LayerDefinition) = Nothing
        Dim layerNodeInTree As TreeViewPlusNode = Nothing

        ' Split returns an array, never Nothing. The code expects at least two segments, a service
        ' and a layer, because it reads index 1.
        Dim valuePathArr As String() = valuePath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
        If valuePathArr Is Nothing Then
            Return
        End If

        Dim mapResourceName As String = valuePathArr(0)
        Dim serviceLayerName As String = valuePathArr(1)
        ' The top layer is located with the definition tree's own FindNode. Nested levels use
        ' FindChildNodeByText instead.
        layerDefNode = TryCast(layerDefinitions, Tree(Of Object, LayerDefinition)).FindNode(serviceLayerName)
        layerNodeInTree = FindChildTreeViewPlusNodeByText(mapServiceNode, serviceLayerName)

        If Not layerDefNode Is Nothing AndAlso Not layerNodeInTree Is Nothing Then
            layerDefNode.Data = TryCast(layerNodeInTree.Data, LayerDefinition)
        End If


        Dim arrSize As Integer = valuePathArr.Length
        Dim idx As Integer = 2

        ' The walk stops at the first segment with no matching definition node. layerDefNode is
        ' then Nothing, and the format is not stored.
        While (idx < arrSize AndAlso Not layerDefNode Is Nothing)
            Dim name As String = valuePathArr(idx)
            layerDefNode = FindChildNodeByText(layerDefNode, name)
            layerNodeInTree = FindChildTreeViewPlusNodeByText(layerNodeInTree, name)
            If Not layerDefNode Is Nothing AndAlso Not layerNodeInTree Is Nothing Then
                layerDefNode.Data = TryCast(layerNodeInTree.Data, LayerDefinition)
            End If
            idx += 1
        End While

        If layerDefNode Is Nothing Then
            Return
        End If
        layerDefNode.Data = layerDef
    End Sub


    ''' <summary>
    ''' Returns the first direct child whose Text equals the given text. String.Compare is
    ''' case-sensitive here, and a Nothing parent returns Nothing.
    ''' </summary>
    Private Function FindChildTreeViewPlusNodeByText(ByVal parentNode As TreeViewPlusNode, ByVal text As String) As TreeViewPlusNode
        Dim retNode As TreeViewPlusNode = Nothing
        If parentNode Is Nothing Then
            Return retNode
        End If

        For Each child As TreeViewPlusNode In parentNode.Nodes
            If (String.Compare(child.Text, text) <> 0) Then
                Continue For
            End If

            retNode = child
            Exit For
        Next

        Return retNode

    End Function

    ''' <summary>
    ''' Same search as FindChildTreeViewPlusNodeByText, over a layer definition tree node's direct
    ''' children.
    ''' </summary>
    Private Function FindChildNodeByText(ByVal parentNode As TreeNode(Of LayerDefinition), ByVal text As String) As TreeNode(Of LayerDefinition)
        Dim retNode As TreeNode(Of LayerDefinition) = Nothing
        If parentNode Is Nothing Then
            Return retNode
        End If

        For Each child As TreeNode(Of LayerDefinition) In parentNode.Nodes
            If (String.Compare(child.Text, text) <> 0) Then
                Continue For
            End If

            retNode = child
            Exit For
        Next

        Return retNode
    End Function


    ''' <summary>
    ''' Climbs until it reaches a node whose parent is not a TreeViewPlusNode, which is the
    ''' top-level service node. For a top-level node passed in, it returns Nothing.
    ''' </summary>
    Private Function FindParentMapResourceNodeForLayerNode(ByVal layerNode As TreeViewPlusNode) As TreeViewPlusNode
        Dim mapResourceNode As TreeViewPlusNode = TryCast(layerNode.Parent, TreeViewPlusNode)
        While (Not mapResourceNode Is Nothing AndAlso Not TryCast(mapResourceNode.Parent, TreeViewPlusNode) Is Nothing)
            mapResourceNode = TryCast(mapResourceNode.Parent, TreeViewPlusNode)
        End While
        Return mapResourceNode
    End Function




    ''' <summary>
    ''' Loads a service's layers when its node is expanded. It reloads when the only child is the
    ''' "retrieving layers" placeholder, or when any child carries layer data. A lone "no layers"
    ''' node has no Data and is not reloaded. Reloading clears the children, updates the working
    ''' item's layer definitions and rebuilds child nodes from them. Any error appears as a client
    ''' alert.
    ''' </summary>
    Protected Sub MapServiceExpanded(ByVal sender As Object, ByVal args As TreeViewPlusNodeEventArgs)
        Dim selectedNode As TreeViewPlusNode = args.Node

        Try
            If (selectedNode.Depth = 1) Then
                ' The placeholder is recognised by its Text matching RetrievingLayersMessage, the
                ' same text AddRetrievingLayersNode sets.
                Dim refreshNodeTree As Boolean = (selectedNode.Nodes.Count = 1 AndAlso String.Compare(selectedNode.Nodes(0).Text, Resources.ManagerResources.RetrievingLayersMessage) = 0)
                If (Not refreshNodeTree) Then
                    Dim noLayerData As Boolean = True
                    If selectedNode.Nodes.Count > 0 Then
                        For Each tempNode As TreeViewPlusNode In selectedNode.Nodes
                            If Not tempNode.Data Is Nothing Then
                                noLayerData = False
                                Exit For
                            End If
                        Next
                    End If
                    refreshNodeTree = Not noLayerData
                End If

                If (refreshNodeTree) Then
                    selectedNode.Nodes.Clear()
                    Dim mapResItem As MapResourceItem = FindMapResourceItemByName(selectedNode.Value)

                    If (Not mapResItem Is Nothing) Then
                        mapResItem.UpdateLayerDefinitions()

                        Dim layerDefColl As LayerDefinitionCollection = mapResItem.LayerDefinitions

                        mapResItem.LayerDefinitions.Updated = False


                        ' A service without layers gets a single node that ignores clicks, so it
                        ' is never selected as a layer.
                        If (layerDefColl Is Nothing OrElse layerDefColl.Nodes.Count = 0) Then
                            Dim noLayersNode As New TreeViewPlusNode()
                            noLayersNode.ShowCheckBox = False
                            noLayersNode.ShowClearButton = False
                            noLayersNode.ClickBehavior = TreeViewPlusNodeClickBehavior.NoClick
                            noLayersNode.Text = Resources.ManagerResources.NoLayersForService
                            selectedNode.Nodes.Add(noLayersNode)
                        Else
                            If (layerDefColl.Nodes.Count > 0) Then
                                addNodes(selectedNode, layerDefColl.Nodes)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception message is made JavaScript-safe because it is placed inside a
            ' single-quoted alert string.
            Dim friendlyError As String = Utility.MakeStringJavascriptSafe(ex.Message)
            Dim displayError As String = String.Format(Resources.ManagerResources.RetrieveLayersFailed, friendlyError)

            ''Display error messages if any occur
            Dim script As String = String.Format("alert('{0}');", displayError)
            Dim expandedTree As TreeViewPlus = TryCast(sender, TreeViewPlus)
            expandedTree.CallbackResults.Add(CallbackResult.CreateJavaScript(script))
            expandedTree.Refresh()
        End Try

        ' Runs after both success and error, so the node's client view is always refreshed.
        selectedNode.Refresh()

    End Sub

    ''' <summary>
    ''' Searches the working collection, MapResourceManager1, for the first item whose Name matches
    ''' case-sensitively; returns Nothing when none does.
    ''' </summary>
    Private Function FindMapResourceItemByName(ByVal name As String) As MapResourceItem
        Dim resItm As MapResourceItem = Nothing

        For Each rsItem As MapResourceItem In MapResourceManager1.ResourceItems
            If (String.Compare(rsItem.Name, name) <> 0) Then
                Continue For
            End If

            resItm = rsItem
            Exit For
        Next

        Return resItm
    End Function

    ''' <summary>
    ''' Same search as FindMapResourceItemByName, over the model's first resource manager.
    ''' </summary>
    Private Function FindMapResourceItemByNameInModel(ByVal name As String) As MapResourceItem
        Dim resItm As MapResourceItem = Nothing

        For Each rsItem As MapResourceItem In MapResourceManager.ResourceItems
            If (String.Compare(rsItem.Name, name) <> 0) Then
                Continue For
            End If

            resItm = rsItem
            Exit For
        Next

        Return resItm
    End Function

    ''' <summary>
    ''' Position in the working collection, or -1 if absent. idx grows only on a mismatch, so for
    ''' names [A, B, C] the search for "B" returns 1.
    ''' </summary>
    Private Function FindIndexOfMapResourceByName(ByVal name As String) As Integer
        Dim resItmIndex As Integer = -1
        Dim idx As Integer = 0
        For Each rsItem As MapResourceItem In MapResourceManager1.ResourceItems
            If (String.Compare(rsItem.Name, name) <> 0) Then
                idx = idx + 1
                Continue For
            End If


            resItmIndex = idx
            Exit For
        Next

        Return resItmIndex
    End Function

    ''' <summary>
    ''' Recursively mirrors the layer definition tree. Nodes with children expand or collapse when
    ''' clicked. Leaves are selectable, and selecting one raises MapServiceSelected, which opens the
    ''' layer format editor.
    ''' </summary>
    Private Sub addNodes(ByVal node As TreeViewPlusNode, ByVal nodes As List(Of TreeNode(Of LayerDefinition)))
        For Each tNode As TreeNode(Of LayerDefinition) In nodes
            Dim n As TreeViewPlusNode = createLayerNode(tNode.Text, tNode.Data)

            If (tNode.Nodes.Count > 0) Then
                n.ClickBehavior = TreeViewPlusNodeClickBehavior.ExpandCollapse
                Me.addNodes(n, tNode.Nodes)
            Else
                n.ClickBehavior = TreeViewPlusNodeClickBehavior.SelectNode
            End If

            node.Nodes.Add(n)
        Next
    End Sub

    ''' <summary>
    ''' Layer nodes carry their LayerDefinition in Data. That Data is what DisplayPropertiesForLayer
    ''' and SetLayerFormatInLayerDefinitionSubTree read.
    ''' </summary>
    Private Function createLayerNode(ByVal text As String, ByVal data As LayerDefinition) As TreeViewPlusNode
        Dim layerNode As New TreeViewPlusNode(text)
        layerNode.ShowCheckBox = False
        layerNode.ShowClearButton = False

        layerNode.Data = data
        layerNode.LegendCollapsedImage = "./images/Layer.gif"
        layerNode.LegendExpandedImage = "./images/Layer.gif"

        Return layerNode
    End Function


    ''' <summary>
    ''' Opens the preview map. Without a primary resource in the model, Map2 is reset. A saved
    ''' initial extent is applied as a Clone rather than the model's own envelope.
    ''' </summary>
    Protected Sub DisplayPreviewMap(ByVal sender As Object, ByVal args As EventArgs)

        Dim btn As CallbackButton = TryCast(sender, CallbackButton)
        ''If the user has changed the primary map resource in the first page,
        ''the second page's primary map resource contains info regarding the 
        ''first page's primary map
        If (String.IsNullOrEmpty(WebSiteModel.WebPage.PrimaryMapResource)) Then
            Map2.Reset()
        End If

        If (Not WebSiteModel.WebPage.MapInitialExtent Is Nothing) Then
            Map2.Extent = CType(WebSiteModel.WebPage.MapInitialExtent.Clone(), Envelope)
        End If
        btn.CallbackResults.CopyFrom(Map2.CallbackResults)
        btn.CallbackResults.Add(CallbackResult.CreateJavaScript("DisplayPreviewMap();"))
    End Sub

    ''' <summary>
    ''' Applies a primary resource picked on the client. Map2 is reset and re-initialized with it.
    ''' The model is updated only after initialization succeeds. On spatial reference or rotation
    ''' errors the error is cleared, the client is alerted, and Map2 is pointed back at the model's
    ''' previous value.
    ''' </summary>
    Protected Sub SetPrimaryMapResourceLayer(ByVal sender As Object, ByVal args As EventArgs)
        Dim btn As CallbackButton = TryCast(sender, CallbackButton)
        Dim selectedMapResource As String = btn.CallbackArguments("primarymapresource")

        Map2.Reset()
        Try

            Map2.PrimaryMapResource = selectedMapResource
            Map2.InitializeFunctionalities()
            Map2.InitializeTileFunctionalities()

            'Set the primary map resource value on the model
            WebSiteModel.WebPage.PrimaryMapResource = selectedMapResource

            ' A saved initial extent may be in another coordinate system after the primary
            ' changes, so the client shows a warning.
            If (Not WebSiteModel.WebPage.MapInitialExtent Is Nothing) Then
                btn.CallbackResults.Add(CallbackResult.CreateJavaScript("ShowCoOrdinateSystemChangedWarningMessage();"))
            End If
            btn.CallbackResults.CopyFrom(Map2.CallbackResults)
        Catch usex As UnsupportedSpatialReferenceException
            Me.Server.ClearError()
            btn.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert({0});", ToJavaScriptString(usex.Message))))
            Map2.PrimaryMapResource = WebSiteModel.WebPage.PrimaryMapResource
        Catch sEx As SpatialReferenceNotSupportedException
            Me.Server.ClearError()
            btn.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert({0});", ToJavaScriptString(sEx.Message))))
            Map2.PrimaryMapResource = WebSiteModel.WebPage.PrimaryMapResource
        Catch rotex As RotationNotSupportedException
            ' The alert combines the exception message, the primary-resource prompt, and the name
            ' of the resource that lacks rotation support.
            Dim errorString As String = String.Format("{0}  {1} {2}", rotex.Message, Resources.ManagerResources.PrimaryMapResourcePrompt, rotex.ResourceName)
            Me.Server.ClearError()
            btn.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert({0});", ToJavaScriptString(errorString))))
            Map2.PrimaryMapResource = WebSiteModel.WebPage.PrimaryMapResource
        End Try

    End Sub

    Private Sub dataSourceDiscovery_DataSourceAdd(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal dsi As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo)
        ''Notify wizard of DataSource remove and add so that the finish button will reflect the availability of mapservices
        ''to create the web application
        sender.CallbackResults.Add(CallbackResult.CreateJavaScript("NotifyWizardOfDataSourceChange();"))
    End Sub

    Private Sub dataSourceDiscovery_DataSourceRemove(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal dsi As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo)
        ''Notify wizard of DataSource remove and add so that the finish button will reflect the availability of mapservices
        ''to create the web application
        sender.CallbackResults.Add(CallbackResult.CreateJavaScript("NotifyWizardOfDataSourceChange();"))
    End Sub


    ''' <summary>
    ''' After a successful add the client shows a confirmation. The discovery dialog is hidden only
    ''' when AutoCloseBrowserOnDoubleClick is False.
    ''' </summary>
    Private Sub dataSourceDiscovery_ServicePicked(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal rInfo As ESRI.ArcGIS.ADF.Web.DataSources.ResourceInfo, ByVal resourceName As String, ByVal dsInfo As DataSourceInfo)
        If (AddServiceToSelectedList(sender, rInfo, resourceName, dsInfo)) Then
            sender.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showServiceAddedMessage('{0}');", Resources.ManagerResources.LayerAdded)))
            If (AppSettings.AutoCloseBrowserOnDoubleClick = False) Then
                sender.CallbackResults.Add(CallbackResult.CreateJavaScript("hideDataSourceDiscoveryModalDialog();"))
            End If
        End If

    End Sub

    Private Sub WireUpDataSourceEvents()
        AddHandler dataSourceDiscovery.DataSourceAdd, AddressOf dataSourceDiscovery_DataSourceAdd
        AddHandler dataSourceDiscovery.DataSourceRemove, AddressOf dataSourceDiscovery_DataSourceRemove
        AddHandler dataSourceDiscovery.ServicePicked, AddressOf dataSourceDiscovery_ServicePicked
        ' Only map resources are offered in the discovery control.
        dataSourceDiscovery.ResourceTypes = New ResourceType() {ResourceType.MapResource}
    End Sub

    ''' <summary>
    ''' A top-level node's index in the tree equals its index in both collections. IndexOf returns
    ''' -1 for a nested layer node, so the "&lt;= 0" check covers both the first service and layer
    ''' selections. Example: position 2 moves both collections from 2 to 1, then the node moves in
    ''' the tree.
    ''' </summary>
    Protected Sub MoveLayerNodeUp(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedNode As TreeViewPlusNode = SelectedMapServicesTree.SelectedNode
        If (selectedNode Is Nothing) Then
            Return
        End If

        Dim btn As CallbackButton = TryCast(sender, CallbackButton)
        Dim nodePosition As Integer = SelectedMapServicesTree.Nodes.IndexOf(selectedNode)
        If (nodePosition <= 0) Then
            Return
        End If

        SwapMapResources(nodePosition, nodePosition - 1)
        SwapMapResourceItemsInSelectedMapServices(nodePosition, nodePosition - 1, selectedNode)

        btn.CallbackResults.CopyFrom(RefreshSelectedMapResources())
    End Sub

    ''' <summary>
    ''' Both collections are moved together. Keeping the same order is what the index-based model
    ''' lookups in the Apply methods rely on.
    ''' </summary>
    Private Sub SwapMapResources(ByVal pos As Integer, ByVal pos2 As Integer)
        MapResourceManager.ResourceItems.Move(pos, pos2)
        MapResourceManager1.ResourceItems.Move(pos, pos2)
    End Sub

    ''' <summary>
    ''' The last position is checked against the model's count. A selected layer node gives -1 and
    ''' returns early.
    ''' </summary>
    Protected Sub MoveLayerNodeDown(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedNode As TreeViewPlusNode = SelectedMapServicesTree.SelectedNode
        If (selectedNode Is Nothing) Then
            Return
        End If

        Dim btn As CallbackButton = TryCast(sender, CallbackButton)
        Dim nodePosition As Integer = SelectedMapServicesTree.Nodes.IndexOf(selectedNode)
        Dim resCount As Integer = MapResourceManager.ResourceItems.Count
        If (nodePosition <= -1 OrElse nodePosition = resCount - 1) Then
            Return
        End If

        SwapMapResources(nodePosition, nodePosition + 1)
        SwapMapResourceItemsInSelectedMapServices(nodePosition, nodePosition + 1, selectedNode)

        btn.CallbackResults.CopyFrom(RefreshSelectedMapResources())
    End Sub

    ''' <summary>
    ''' Removes the node and reinserts the same node. Moving down from 1 to 2: after RemoveAt(1) the
    ''' former index 2 shifts to 1, so Insert at 2 places the node after it.
    ''' </summary>
    Private Sub SwapMapResourceItemsInSelectedMapServices(ByVal removePos As Integer, ByVal insertFrom As Integer, ByVal node As TreeViewPlusNode)
        'Swap the map resources in the map services tree
        SelectedMapServicesTree.Nodes.RemoveAt(removePos)
        SelectedMapServicesTree.Nodes.Insert(insertFrom, node)
    End Sub


    ''' <summary>
    ''' Value and Text start equal. Renames change only Text, so Value remains the key for the
    ''' working collection. The placeholder child gives the node an expander and lets
    ''' MapServiceExpanded know to load the layers.
    ''' </summary>
    Private Sub AddMapResourceItemToSelectedMapServicesTree(ByVal resourceName As String, ByVal rsInfo As ResourceInfo, ByVal dsInfo As DataSourceInfo)
        Dim rsNode As New TreeViewPlusNode
        rsNode.Value = resourceName
        rsNode.Text = resourceName
        rsNode.Data = New ResourceAndDataSourceInfo(rsInfo, dsInfo)
        rsNode.ClickBehavior = TreeViewPlusNodeClickBehavior.SelectNode
        rsNode.ShowCheckBox = False
        rsNode.ShowClearButton = False
        rsNode.LegendCollapsedImage = "./images/LayerGroup.gif"
        rsNode.LegendExpandedImage = "./images/LayerGroup.gif"
        rsNode.Nodes.Add(AddRetrievingLayersNode())
        SelectedMapServicesTree.Nodes.Add(rsNode)
    End Sub

    ''' <summary>
    ''' The empty first argument and the message text produce the node whose Text MapServiceExpanded
    ''' compares with RetrievingLayersMessage.
    ''' </summary>
    Private Function AddRetrievingLayersNode() As TreeViewPlusNode
        Dim retrievingLayersNode As New TreeViewPlusNode(String.Empty, Resources.ManagerResources.RetrievingLayersMessage)
        retrievingLayersNode.ClickBehavior = TreeViewPlusNodeClickBehavior.NoClick
        retrievingLayersNode.ShowCheckBox = False
        retrievingLayersNode.ShowClearButton = False
        retrievingLayersNode.LegendCollapsedImage = "./images/callbackActivityIndicator.gif"
        retrievingLayersNode.LegendExpandedImage = "./images/callbackActivityIndicator.gif"
        Return retrievingLayersNode
    End Function

    ''' <summary>
    ''' Changes only the node's Text. The tree's callback results are gathered so the client shows
    ''' the new label. An empty name returns an empty collection.
    ''' </summary>
    Private Function RefreshMapResourceItemName(ByVal selectedNode As TreeViewPlusNode, ByVal newName As String) As CallbackResultCollection
        Dim callbackResCollection As New CallbackResultCollection

        If Not String.IsNullOrEmpty(newName) Then
            selectedNode.Text = newName
            selectedNode.Refresh()
            callbackResCollection.CopyFrom(SelectedMapServicesTree.CallbackResults)
        End If
        Return callbackResCollection
    End Function

    ''' <summary>
    ''' Text that cannot be parsed as a Single changes nothing. Otherwise the value goes onto the
    ''' working item, the model item at the same index, and each item's live resource.
    ''' </summary>
    Private Sub ApplyMapResourceTransparencyChange(ByVal mapResourceName As String, ByVal transparency As String)
        Dim transparencyVal As Single = 0.0F
        If Not Single.TryParse(transparency, transparencyVal) Then
            Return
        End If

        Dim mapResItem As MapResourceItem = FindMapResourceItemByName(mapResourceName)
        Dim mapResourceItemIndex As Integer = FindIndexOfMapResourceByName(mapResourceName)
        Dim mapResource As IMapResource

        If (Not mapResItem Is Nothing) Then
            mapResItem.DisplaySettings.Transparency = transparencyVal
            mapResource = TryCast(mapResItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                mapResource.DisplaySettings.Transparency = transparencyVal
            End If
        End If

        If (mapResourceItemIndex > -1 AndAlso mapResourceItemIndex < MapResourceManager.ResourceItems.Count) Then
            Dim resItem As MapResourceItem = MapResourceManager.ResourceItems(mapResourceItemIndex)
            resItem.DisplaySettings.Transparency = transparencyVal
            mapResource = TryCast(resItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                mapResource.DisplaySettings.Transparency = transparencyVal
            End If
        End If

    End Sub

    ''' <summary>
    ''' Visibility is mirrored onto the working item, the model item at the same index, and each
    ''' live resource, like the other display settings.
    ''' </summary>
    Private Sub ApplyMapResourceVisibilityChange(ByVal mapResourceName As String, ByVal visible As Boolean)
        Dim mapResItem As MapResourceItem = FindMapResourceItemByName(mapResourceName)
        Dim mapResourceItemIndex As Integer = FindIndexOfMapResourceByName(mapResourceName)
        Dim mapResource As IMapResource

        If (Not mapResItem Is Nothing) Then
            mapResItem.DisplaySettings.Visible = visible
            mapResource = TryCast(mapResItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                mapResource.DisplaySettings.Visible = visible
            End If
        End If

        If (mapResourceItemIndex > -1 AndAlso mapResourceItemIndex < MapResourceManager.ResourceItems.Count) Then
            Dim resItem As MapResourceItem = MapResourceManager.ResourceItems(mapResourceItemIndex)
            resItem.DisplaySettings.Visible = visible
            mapResource = TryCast(resItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                mapResource.DisplaySettings.Visible = visible
            End If
        End If

    End Sub

    ''' <summary>
    ''' The format is converted once and written to both items and their resources. Since both
    ''' lookups search the working collection, resType is always converted whenever the model branch
    ''' runs.
    ''' </summary>
    Private Sub ApplyMapResourceImageFormatChange(ByVal mapResourceName As String, ByVal webImageFormat As WebImageFormat)
        Dim mapResItem As MapResourceItem = FindMapResourceItemByName(mapResourceName)
        Dim mapResourceItemIndex As Integer = FindIndexOfMapResourceByName(mapResourceName)
        Dim resType As ImageFormat = ImageFormat.PNG
        Dim mapResource As IMapResource

        If (Not mapResItem Is Nothing) Then
            resType = convertToImageFormat(webImageFormat)
            mapResItem.DisplaySettings.ImageDescriptor.ImageFormat = resType
            mapResource = TryCast(mapResItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                mapResource.DisplaySettings.ImageDescriptor.ImageFormat = resType
            End If
        End If

        If (mapResourceItemIndex > -1 AndAlso mapResourceItemIndex < MapResourceManager.ResourceItems.Count) Then
            Dim resItem As MapResourceItem = MapResourceManager.ResourceItems(mapResourceItemIndex)
            resItem.DisplaySettings.ImageDescriptor.ImageFormat = resType
            mapResource = TryCast(resItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                mapResource.DisplaySettings.ImageDescriptor.ImageFormat = resType
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks up the index of the old name in the working collection and renames the model item at
    ''' that index, together with its resource. The working item keeps its name.
    ''' </summary>
    Private Sub ApplyMapResourceItemNameChange(ByVal oldName As String, ByVal newName As String)
        Dim mapResourceItemIndex As Integer = FindIndexOfMapResourceByName(oldName)
        If (mapResourceItemIndex <= -1 OrElse mapResourceItemIndex >= MapResourceManager.ResourceItems.Count) Then
            Return
        End If

        Dim resItem As MapResourceItem = MapResourceManager.ResourceItems(mapResourceItemIndex)
        resItem.Name = newName
        Dim mapResource As IMapResource = TryCast(resItem.Resource, IMapResource)
        If (mapResource Is Nothing) Then
            Return
        End If

        mapResource.Name = newName
    End Sub

    ''' <summary>
    ''' The same LayerDefinitionCollection object is assigned to both the working and the model
    ''' item.
    ''' </summary>
    Private Sub ApplyLayerDefinitionChange(ByVal name As String, ByVal layerDefColl As LayerDefinitionCollection)
        Dim mapResItem As MapResourceItem = FindMapResourceItemByName(name)
        Dim mapResourceItemIndex As Integer = FindIndexOfMapResourceByName(name)

        If (Not mapResItem Is Nothing) Then
            mapResItem.LayerDefinitions = layerDefColl
        End If

        If (mapResourceItemIndex > -1 AndAlso mapResourceItemIndex < MapResourceManager.ResourceItems.Count) Then
            Dim resItem As MapResourceItem = MapResourceManager.ResourceItems(mapResourceItemIndex)
            resItem.LayerDefinitions = layerDefColl
        End If

    End Sub

    ''' <summary>
    ''' The working item gets only the new Definition. The model item also has its live resource's
    ''' data source definition replaced.
    ''' </summary>
    Private Sub ApplyMapResourceDefinitionChange(ByVal mapResourceName As String, ByVal definition As GISResourceItemDefinition)
        Dim mapResItem As MapResourceItem = FindMapResourceItemByName(mapResourceName)
        Dim mapResourceItemIndex As Integer = FindIndexOfMapResourceByName(mapResourceName)
        Dim mapResource As IMapResource

        If (Not mapResItem Is Nothing) Then
            CType(mapResItem, GISResourceItem).Definition = definition
        End If
        If (mapResourceItemIndex > -1 AndAlso mapResourceItemIndex < MapResourceManager.ResourceItems.Count) Then
            Dim resItem As MapResourceItem = MapResourceManager.ResourceItems(mapResourceItemIndex)
            CType(resItem, GISResourceItem).Definition = definition
            mapResource = TryCast(resItem.Resource, IMapResource)
            If (Not mapResource Is Nothing) Then
                CType(mapResource, IGISResource).DataSource.DataSourceDefinition = definition.DataSourceDefinition
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True on the first top-level node whose resource definition and data source
    ''' definition strings both match. Nodes without complete info, such as unavailable resources,
    ''' are skipped.
    ''' </summary>
    Private Function AlreadyAddedMapResource(ByVal dsInfo As DataSourceInfo, ByVal resourceInfo As ResourceInfo) As Boolean
        Dim result As Boolean = False

        For Each node As TreeViewPlusNode In SelectedMapServicesTree.Nodes
            Dim resData As ResourceAndDataSourceInfo = TryCast(node.Data, ResourceAndDataSourceInfo)
            If ((resData Is Nothing OrElse resData.DataSourceInfo Is Nothing OrElse resData.ResourceInfo Is Nothing OrElse String.Compare(resourceInfo.ResourceDefinition, resData.ResourceInfo.ResourceDefinition) <> 0) OrElse String.Compare(dsInfo.DataSourceDefinition, resData.DataSourceInfo.DataSourceDefinition) <> 0) Then
                Continue For
            End If

            Return True
        Next

        Return result
    End Function


    Private Function getDataSourceInfo(ByVal resourceNode As TreeViewPlusNode) As DataSourceInfo
        Dim dsInfoNode As TreeViewPlusNode = TryCast(resourceNode.Parent, TreeViewPlusNode)
        If (dsInfoNode Is Nothing OrElse Not TypeOf (dsInfoNode.Data) Is DataSourceInfo) Then
            Return getDataSourceInfo(dsInfoNode)
        End If

        Return TryCast(dsInfoNode.Data, DataSourceInfo)
    End Function

    ''' <summary>
    ''' The order matters: the tree refreshes first, then transparency is adjusted, and each working
    ''' resource is redrawn on Map2. Both sets of callback output are gathered, and the client's
    ''' "map resources required" error is cleared.
    ''' </summary>
    Private Function RefreshSelectedMapResources() As CallbackResultCollection
        Dim callbackResCollection As New CallbackResultCollection
        'Update the model by invoking this method
        SelectedMapServicesTree.Refresh()
        callbackResCollection.CopyFrom(SelectedMapServicesTree.CallbackResults)
        AdjustTransparentBackgroundOnMapResources()
        callbackResCollection.CopyFrom(Map2.CallbackResults)
        callbackResCollection.Add(CallbackResult.CreateJavaScript("MapResourcesUIManager.ClearMapResourcesRequiredError(document);"))
        Return callbackResCollection
    End Function

    ''' <summary>
    ''' In each collection every item except the last gets a transparent background with a fixed
    ''' transparent color, and the last stays opaque. With three items, indexes 0 and 1 become
    ''' transparent and index 2 does not. Only working items are redrawn on Map2.
    ''' </summary>
    Private Sub AdjustTransparentBackgroundOnMapResources()
        Dim idx As Integer = 0
        Dim count As Integer = MapResourceManager1.ResourceItems.Count

        For Each resItem As MapResourceItem In MapResourceManager1.ResourceItems
            If (idx = count - 1) Then
                resItem.DisplaySettings.ImageDescriptor.TransparentBackground = False
            Else
                resItem.DisplaySettings.ImageDescriptor.TransparentBackground = True
                resItem.DisplaySettings.ImageDescriptor.TransparentColor = System.Drawing.Color.FromArgb(1, 3, 7)
            End If
            Map2.RefreshResource(resItem.Name)
            idx = idx + 1
        Next

        idx = 0
        count = MapResourceManager.ResourceItems.Count
        For Each resItem As MapResourceItem In MapResourceManager.ResourceItems
            If (idx = count - 1) Then
                resItem.DisplaySettings.ImageDescriptor.TransparentBackground = False
            Else
                resItem.DisplaySettings.ImageDescriptor.TransparentBackground = True
                resItem.DisplaySettings.ImageDescriptor.TransparentColor = System.Drawing.Color.FromArgb(1, 3, 7)
            End If
            idx = idx + 1
        Next

    End Sub

    ''' <summary>
    ''' Tasks without a Tag are skipped. For the others a task control is created to read its
    ''' dependencies. If any dependency is on a MapResourceManager item with exactly this name, the
    ''' task's Tag is cleared. For example, a task depending on "Roads" loses its Tag when "Roads"
    ''' is removed.
    ''' </summary>
    Private Sub RemoveAllTasksDependentOnMapResource(ByVal mapResourceName As String)
        For Each ti As TaskInfo In WizardState.Current.ApplicationModel.WebPage.TaskInfos
            If (String.IsNullOrEmpty(ti.Tag)) Then
                Continue For
            End If

            'If the task info is not empty, then check to see if we
            'have all the resources the task requires
            Dim taskControl As ITask = ti.CreateTaskControl()
            Dim dependencies As List(Of GISResourceItemDependency) = taskControl.GetGISResourceItemDependencies()
            Dim foundDependency As Boolean = False
            For Each dependency As GISResourceItemDependency In dependencies
                If Not dependency.ManagerType.Equals(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager)) OrElse Not mapResourceName.Equals(dependency.ItemName) Then
                    Continue For
                End If

                foundDependency = True
                Exit For
            Next

            If (Not foundDependency) Then
                Continue For
            End If

            'Clear the Import Wizard XML of the tasks
            ti.Tag = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Resets the preview map to the primary resource's default extent. The model's saved extent is
    ''' left unchanged. Without a primary instance or map information the handler returns with no
    ''' output.
    ''' </summary>
    Protected Sub ResetMapExtent(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As CallbackButton = TryCast(sender, CallbackButton)
        If (Map2.PrimaryMapResourceInstance Is Nothing OrElse Map2.PrimaryMapResourceInstance.MapInformation Is Nothing) Then
            Return
        End If

        Dim defaultExtent As Envelope = Map2.PrimaryMapResourceInstance.MapInformation.DefaultExtent
        Map2.Extent = defaultExtent
        btn.CallbackResults.CopyFrom(Map2.CallbackResults)
        btn.CallbackResults.Add(CallbackResult.CreateJavaScript("DisplayPreviewMap();"))

    End Sub

    ''' <summary>
    ''' The model side of the two collections: the first resource manager of the wizard's web page.
    ''' Throws if the page has no resource managers.
    ''' </summary>
    Private ReadOnly Property MapResourceManager() As ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager
        Get
            Return WebSiteModel.WebPage.MapResourceManagers(0)
        End Get
    End Property

    ''' <summary>
    ''' The application model held by the current wizard state.
    ''' </summary>
    Private ReadOnly Property WebSiteModel() As ADFWebApplication
        Get
            Return WizardState.Current.ApplicationModel
        End Get
    End Property

    ''' <summary>
    ''' Fills the four extent text boxes from the envelope's corners. Convert.ToString formats the
    ''' numbers with the current culture.
    ''' </summary>
    Private Sub SetExtentValues(ByVal env As Envelope)
        txtLeftX.Text = Convert.ToString(env.XMin)
        txtLeftY.Text = Convert.ToString(env.YMin)
        txtRightX.Text = Convert.ToString(env.XMax)
        txtRightY.Text = Convert.ToString(env.YMax)
    End Sub


    ''' <summary>
    ''' Stores a custom initial extent in the model and on Map2, but only when all four values
    ''' parse. If any value fails, the handler returns without sending OnSetMapExtentSuccess.
    ''' </summary>
    Protected Sub SetMapCustomExtent(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As CallbackButton = TryCast(sender, CallbackButton)
        Dim minXString As String = btn.CallbackArguments("minXString")
        Dim minYString As String = btn.CallbackArguments("minYString")
        Dim maxXString As String = btn.CallbackArguments("maxXString")
        Dim maxYString As String = btn.CallbackArguments("maxYString")

        Dim minXVal As Double = Double.NaN
        ' Double.TryParse sets its output to 0 when parsing fails. Setting NaN again is what lets
        ' the check below detect bad input.
        If (Not Double.TryParse(minXString, minXVal)) Then minXVal = Double.NaN
        Dim minYVal As Double = Double.NaN
        If (Not Double.TryParse(minYString, minYVal)) Then minYVal = Double.NaN
        Dim maxXVal As Double = Double.NaN
        If (Not Double.TryParse(maxXString, maxXVal)) Then maxXVal = Double.NaN
        Dim maxYVal As Double = Double.NaN
        If (Not Double.TryParse(maxYString, maxYVal)) Then maxYVal = Double.NaN

        If (Double.IsNaN(minXVal) OrElse Double.IsNaN(minYVal) OrElse Double.IsNaN(maxXVal) OrElse _
                Double.IsNaN(maxYVal)) Then
            Return
        End If
        Dim customExtent As New ESRI.ArcGIS.ADF.Web.Geometry.Envelope(minXVal, minYVal, maxXVal, maxYVal)
        WebSiteModel.WebPage.MapInitialExtent = customExtent
        Map2.Extent = customExtent
        btn.CallbackResults.Add(CallbackResult.CreateJavaScript("OnSetMapExtentSuccess();"))
    End Sub

    ''' <summary>
    ''' Clears only the model's initial extent. Map2 and the client get no update from this handler.
    ''' </summary>
    Protected Sub ClearMapExtent(ByVal sender As Object, ByVal e As EventArgs)
        WebSiteModel.WebPage.MapInitialExtent = Nothing
    End Sub

    ''' <summary>
    ''' A shared page method, so it reads the wizard state directly instead of through instance
    ''' properties. It is True when the model's first resource manager holds at least one item.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function HasAtleastOneLayer(ByVal randomNumber As String) As Boolean
        Return WizardState.Current.ApplicationModel.WebPage.MapResourceManagers(0).ResourceItems.Count > 0
    End Function

    Public Overrides ReadOnly Property WizardStepID() As String
        Get
            Return "SelectLayersStep"
        End Get
    End Property


    ''' <summary>
    ''' Rebuilds the step from the model. Working state, tree and dropdown are cleared. Each model
    ''' item is added to the working collection and initialized. Successful items get a tree node,
    ''' with info rebuilt from the item, and a dropdown entry. Failed items get an "unavailable"
    ''' node without Data. It then sets the client message, the primary resource selection, and the
    ''' extent radio buttons.
    ''' </summary>
    Public Overrides Sub LoadFromModel(ByVal model As ADFWebApplication)
        ''Launch the data source discovery modal control values that have already been configured

        MapResourceManager1.StateManager.RemoveAllSessionState(True)
        MapResourceManager1.ResourceItems.Clear()
        Me.SelectedMapServicesTree.Nodes.Clear()
        lstPrimaryMapResources.Items.Clear()
        ' The first dropdown entry has an empty value and stands for "no primary resource"; index
        ' 0 is selected when the model has none.
        lstPrimaryMapResources.Items.Add(New ListItem(Resources.ManagerResources.DefaultItem, String.Empty))

        Dim showLayersExistMsg As String = "true"

        ''Add any existing Map Resources from the Model to the working collection.
        If MapResourceManager.ResourceItems.Count = 0 Then
            showLayersExistMsg = "false"
        Else
            For Each mapResItem As MapResourceItem In MapResourceManager.ResourceItems
                Dim rsName As String = mapResItem.Name
                Dim initSucceeded As Boolean = False

                Try
                    ' The model's own instance is added here, not a clone, unlike in
                    ' AddServiceToSelectedList. Failures are only logged as warnings, and the loop
                    ' goes on with the next item.
                    MapResourceManager1.ResourceItems.Add(mapResItem)
                    MapResourceManager1.CreateResource(mapResItem)
                    mapResItem.InitializeResource()
                    initSucceeded = (Not mapResItem.FailedToInitialize)
                Catch ex As Exception
                    EventLog.WriteEntry("ArcGIS Server Manager", "Failed to init resource" & ex.Message & vbCrLf & ex.StackTrace, EventLogEntryType.Warning)
                End Try

                If (initSucceeded) Then
                    ''Add a node to the tree
                    ' If the resource cannot be added, we suffice in the catch clause
                    ' Otherwise, add the resources to the tree control
                    Dim dsource As IGISDataSource = mapResItem.Resource.DataSource
                    ' The data source's identity string and definition, plus the item's data
                    ' source type, rebuild the DataSourceInfo that the tree node stores.
                    Dim sUser As ESRI.ArcGIS.ADF.Identity = ESRI.ArcGIS.ADF.Identity.FromString(dsource.Identity)
                    Dim dsInfo As DataSourceInfo = New DataSourceInfo(dsource.DataSourceDefinition, sUser, mapResItem.Definition.DataSourceType)
                    Dim sourceString As String = String.Empty
                    Dim definer As IDataSourceDefiner = ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.CreateDataSourceDefiner(dsInfo.DataSourceType, DataSourceDiscoveryTarget.View.ToString(), sourceString)
                    Dim rsInfo As ResourceInfo = Nothing
                    ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.FromResourceItem(mapResItem, definer, DataSourceDiscoveryTarget.View.ToString(), dsInfo, rsInfo)
                    AddMapResourceItemToSelectedMapServicesTree(rsName, rsInfo, dsInfo)
                    'Set the primary map resource in a non-reset state
                    Dim ddlItemName As String
                    ' Names longer than 35 characters are cut to their first 34 for display, while
                    ' the full name stays the item's value. A 40-character name shows 34
                    ' characters; a 35-character name is shown whole.
                    If rsName.Length > 35 Then
                        ddlItemName = rsName.Substring(0, 34)
                    Else
                        ddlItemName = rsName
                    End If
                    lstPrimaryMapResources.Items.Add(New ListItem(ddlItemName, rsName))
                Else
                    ' The label is the name followed by the LayerUnavailable text in parentheses.
                    ' The node has no Data, so the property and duplicate checks pass over it.
                    Dim notAvailableNode As New TreeViewPlusNode(String.Format("{0} ({1})", rsName, Resources.ManagerResources.LayerUnavailable))
                    notAvailableNode.ClickBehavior = TreeViewPlusNodeClickBehavior.SelectNode
                    notAvailableNode.ShowCheckBox = False
                    notAvailableNode.ShowClearButton = False
                    SelectedMapServicesTree.Nodes.Add(notAvailableNode)
                End If

            Next
        End If

        ' "false" is sent when the model has no resources, so the client shows the "no layers
        ' selected" state.
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "layersMsg", String.Format("showHideNoLayersSelectedMessage({0});", showLayersExistMsg), True)

        Dim primaryMapResource As String = model.WebPage.PrimaryMapResource
        If (String.IsNullOrEmpty(primaryMapResource)) Then
            ''Choose the DEFAULT option
            lstPrimaryMapResources.SelectedIndex = 0
        Else
            'Set the primary map resource dropdown selection
            Utility.SelectDropDownListItemByValue(lstPrimaryMapResources, primaryMapResource)
            ' Map2's primary resource is set only if a model item has that exact name.
            SetPrimaryMapResourceOnMapOnLoad(primaryMapResource)
        End If

        ' A saved extent selects the custom-extent option, enables the preview button, and fills
        ' the map and the text boxes. Otherwise the default option is selected and the button is
        ' disabled.
        If (Not WebSiteModel.WebPage.MapInitialExtent Is Nothing) Then
            rdoUseCustomExtent.Checked = True
            btnInitialExtentMapLaunch.Enabled = True
            Dim inExt As Envelope = WebSiteModel.WebPage.MapInitialExtent
            Map2.Extent = inExt
            SetExtentValues(inExt)
        Else
            rdoUseDefaultExtent.Checked = True
            btnInitialExtentMapLaunch.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' JSON-serializes the string, which gives a double-quoted literal with quotes and control
    ''' characters escaped; Nothing serializes to null.
    ''' </summary>
    Private Shared Function ToJavaScriptString(ByVal value As String) As String
        Return New System.Web.Script.Serialization.JavaScriptSerializer().Serialize(value)
    End Function

    ''' <summary>
    ''' Only a name found among the model's items is applied to Map2; an unknown name leaves Map2
    ''' unchanged.
    ''' </summary>
    Private Sub SetPrimaryMapResourceOnMapOnLoad(ByVal primaryMapResource As String)
        For Each mapResItem As MapResourceItem In MapResourceManager.ResourceItems
            If (String.Compare(mapResItem.Name, primaryMapResource) <> 0) Then
                Continue For
            End If
            Map2.PrimaryMapResource = primaryMapResource
            Exit For
        Next

    End Sub
    ''' <summary>
    ''' Created in CreateChildControls. OnPreRender and RefreshMapServiceProperties read it, so they
    ''' rely on the child controls having been built first.
    ''' </summary>
    Private mapServicesProperties As PropertyPanel = Nothing

End Class
