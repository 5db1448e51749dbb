Imports esriToolkitControls = ESRI.ArcGIS.ADF.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF.Web.DataSources
Imports ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer
Imports System.Configuration
Imports ESRI.ArcGIS.ADF.Web.UI
Imports System.IO
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Text
Imports System.Xml.XPath
Imports ESRI.ArcGIS.ADF.ApplicationBuilder
Imports ESRI.ArcGIS.ADF.Web
Imports System.ComponentModel
Imports System.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF

Partial Class Modules_Applications_Wizard_SelectTasksStep
    Inherits ApplicationBuilderWizardStepBase
    Implements System.Web.SessionState.IRequiresSessionState


#Region "Member variables"
    ''' <summary>
    ''' Key in TempSettings for the TaskInfo whose configurator is open. While it is set, Page_Init
    ''' rebuilds that configurator on every request.
    ''' </summary>
    Private Const displayedTaskKey As String = "DisplayedTask"
    ''' <summary>
    ''' Key for the ID of the displayed task. TryLoadAndShowTaskConfigurator reads it with ToString,
    ''' so it has to be set whenever displayedTaskKey is set. Both callers set the two keys
    ''' together.
    ''' </summary>
    Private Const displayedTaskIDKey As String = "DisplayedTaskID"
    ''' <summary>
    ''' Marker kept in a folder node's hidden Value. Any node whose Value equals this text is
    ''' treated as a folder by isFolderNode, UpdateTasksFromTreeNodes and btnConfigure_Click.
    ''' </summary>
    Private Const _folder As String = "folder"
    ''' <summary>
    ''' Used only in LoadFromModel to change the caption of geocode nodes. The node Value keeps the
    ''' resource item's real name.
    ''' </summary>
    Friend Shared MicrosoftBingMaps As String = "Bing Maps"
    Friend Shared MicrosoftVirtualEarth As String = "Microsoft Virtual Earth"
#End Region

#Region "Page Events"


    ''' <summary>
    ''' Runs on every request. A dynamically added configurator has to be re-added this early so its
    ''' posted state and its completed/canceled events can reach it.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs)
        ' "none" is set only on the first load. On later posts the hidden field keeps whatever
        ' value the server or client last gave it.
        If Not IsPostBack Then
            ' Initialize the control which shows javascript alerts on retrieving
            ' async callback results.
            Me.visibleDialog.Value = "none"
        End If

        ' if there was a task being configured, try re-initializing the configurator
        Dim taskToConfigure As TaskInfo = CType(Me.TempSettings(displayedTaskKey), TaskInfo)
        If (Not taskToConfigure Is Nothing) Then
            ' validate is False here, so the dialog value set by the earlier request is left
            ' alone. The configurator is only re-created so its events can fire.
            Me.TryLoadAndShowTaskConfigurator(taskToConfigure, False)
        End If
    End Sub
    Protected Overrides Sub CreateChildControls()
        ' The data source event handlers are not persisted between requests, so they are attached
        ' again each time the child controls are built.
        MyBase.CreateChildControls()

        ' helper method - sets up event handling of datasources
        Me.WireUpDataSourceEvents()
    End Sub

    ''' <summary>
    ''' The onclick strings are built only on full page loads. Callbacks and async postbacks do not
    ''' re-render these attributes.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs)
        ' set up the re-arrange selection task buttons
        If Not (Me.IsCallback OrElse ScriptManager1.IsInAsyncPostBack) Then
            ' Since we've attached to the button click - we need the onclick attribute of the ASP:ImageButton
            ' to get set before the call to Refresh().  So, call refresh on the btnReArrangeSelectedTasks callback button, which is never visible
            ' but which is responsible through its attached function for making calls async update any selected tree node.
            Dim doPostBackDirective As String = btnReArrangeSelectedTasks.Attributes("onclick")
            ' The move kind goes through the hidden field reArrangeSelectedTaskType, which
            ' ReArrangeSelectedTask reads as a callback argument. "return false" stops the image's
            ' own postback, so only the callback runs.
            btnUp.Attributes("onclick") = String.Format("$get('reArrangeSelectedTaskType').value = 'moveUp';{1};return false;", btnReArrangeSelectedTasks.ClientID, doPostBackDirective)
            btnDown.Attributes("onclick") = String.Format("$get('reArrangeSelectedTaskType').value = 'moveDown';{1};return false;", btnReArrangeSelectedTasks.ClientID, doPostBackDirective)
            btnLeft.Attributes("onclick") = String.Format("$get('reArrangeSelectedTaskType').value = 'moveLeft';{1};return false;", btnReArrangeSelectedTasks.ClientID, doPostBackDirective)
            btnRight.Attributes("onclick") = String.Format("$get('reArrangeSelectedTaskType').value = 'moveRight';{1};return false;", btnReArrangeSelectedTasks.ClientID, doPostBackDirective)
            btnAddFolder.Attributes("onclick") = String.Format("$get('reArrangeSelectedTaskType').value = 'addFolder';{1};return false;", btnReArrangeSelectedTasks.ClientID, doPostBackDirective)
            ' Folder removal sets the move kind first and then opens the client confirm dialog
            ' instead of firing the callback directly.
            btnRemoveFolder.Attributes("onclick") = String.Format("$get('reArrangeSelectedTaskType').value = 'deleteFolder';ShowRemoveFolder();return false;")

            btnFinish.Attributes("onclick") = Me.FinishButtonJavascript()
            btnCancel.Attributes("onclick") = Me.CancelButtonJavascript()

            ' The client function names are spelled "Serice" and must match the script functions
            ' exactly as spelled.
            Me.txtMinCandidateScore.Attributes("onchange") = "SetGeocodeSericeMinCandidateScore(this);"
            Me.txtMinMatchScore.Attributes("onchange") = "SetGeocodeSericeMinMatchScore(this);"
            Me.ddlShowAll.Attributes("onchange") = "SetGeocodeSericeShowAllCandidates(this);"

            'Register javascript for remove host dialog
            Dim RemoveHostScript As String = String.Format("var ConfirmDeleteHost = '{0}';  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbCrLf & _
                                                "                                                ", Resources.ManagerResources.ConfirmRemoveHost)

            ' The "ClientIDs" key is registered once per control type, so only the first
            ' registration in a request is kept.
            System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "ClientIDs", RemoveHostScript, True)
        End If
    End Sub

#End Region

#Region "Tasks Tab related methods"

    ' wrapper for WizardState's TempSettings, convenience
    Private ReadOnly Property TempSettings() As Hashtable
        Get
            ' TempSettings belongs to WizardState, so values stored here outlive the request and
            ' last for the wizard session.
            Return WizardState.Current.TempSettings
        End Get
    End Property

    Private ReadOnly Property InstalledTasks() As ESRI.ArcGIS.ADF.ApplicationBuilder.TaskInfo()
        Get
            ' Each read calls GetTasks again. The loop in ShowAvailableTasks reads this property
            ' for its bound and for every element.
            Return ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration.TaskConfiguration.GetTasks()
        End Get
    End Property


    ''' <summary>
    ''' Populates the treeview 'AvailableTasks' with all the tasks found installed on server. Clears the tree view before adding new nodes.
    ''' </summary>
    Private Sub ShowAvailableTasks()
        AvailableTasks.Nodes.Clear()

        ' Populate the AvailableTasks tree. Presently the deserialization of taskfile happens every time the funcion is called. 
        ' We need taskfile path (installed location of files)
        For i As Integer = 0 To Me.InstalledTasks.GetLength(0) - 1
            Dim ti As ESRI.ArcGIS.ADF.ApplicationBuilder.TaskInfo = Me.InstalledTasks(i)
            ' The node Value holds the task Name and the Data holds the TaskControl path.
            ' AddTaskToSelectedList passes both back to FindTask.
            Dim ntask As TreeViewPlusNode = Me.CreateNewTaskNode(ti.DisplayName, ti.Name, ti.Name, ti.TaskControl, btnSelectCallbackString)
            ' This replaces the double-click action that CreateNewTaskNode set from
            ' btnSelectCallbackString.
            ntask.TextCellAttributes("ondblclick") = "AvailableTasks_OnPicked();"
            AvailableTasks.Nodes.Add(ntask)
        Next
    End Sub


    ''' <summary>
    ''' Every folder node is built here, so the _folder marker in Value is the single rule that
    ''' separates folders from tasks.
    ''' </summary>
    Private Function CreateFolderNode(ByVal folderText As String) As TreeViewPlusNode
        Dim folderNode As New TreeViewPlusNode
        folderNode.Text = folderText
        ' Use the node's value (which is hidden) to store a known value for folder
        ' This will distinguish a folder node from a task node
        folderNode.Value = _folder
        folderNode.LegendExpandedImage = "./images/folder_open.gif"
        folderNode.LegendCollapsedImage = "./images/folder.gif"
        ' New folders loaded from task paths start expanded. AddFolder collapses the ones it
        ' creates.
        folderNode.Expanded = True
        folderNode.ClickBehavior = TreeViewPlusNodeClickBehavior.Select
        folderNode.ShowCheckBox = False  ' don't allow users to check folders (should we?)
        folderNode.ToolTip = folderText
        ' don't allow users to create empty folders by allowing to expand/collapse unpopulated nodes
        folderNode.AlwaysShowExpandCollapseButton = True

        ' Double-clicking a folder starts the same inline rename as a task. FinishEditNode then
        ' rebuilds every task path, because the folder text is part of each path.
        folderNode.TextCellAttributes("ondblclick") = btnEditDoubleClick

        Return folderNode
    End Function

    ''' <summary>
    ''' Returns script such as "g_folderNodeIds=['n1','n7']", or an empty string when there are no
    ''' folders. Callers wrap it as "{1};", so an empty result still leaves valid script.
    ''' </summary>
    Private Function getJavaScriptToInitializeFolderIds() As String
        Dim folderNodeIds As List(Of String) = New List(Of String)()
        getFolderIdsInSelectedNodes(SelectedTasks.Nodes, folderNodeIds)

        Dim jsCode As StringBuilder = New StringBuilder()
        If folderNodeIds.Count > 0 Then
            jsCode.Append("g_folderNodeIds=[")

            Dim folderNodeId As String
            For Each folderNodeId In folderNodeIds
                jsCode.AppendFormat("'{0}',", folderNodeId)
            Next

            ' We know there must be at least one tag here
            jsCode.Replace(","c, "]"c, jsCode.Length - 1, 1)
        End If

        Return jsCode.ToString()
    End Function

    ''' <summary>
    ''' Depth-first and pre-order, so a folder's ID comes before the IDs of the folders nested in
    ''' it. A Nothing list is replaced with a new one, and the ByRef lets the caller see it.
    ''' </summary>
    Private Sub getFolderIdsInSelectedNodes(ByVal nodes As TreeViewPlusNodeCollection, ByRef folderNodeIds As List(Of String))
        If folderNodeIds Is Nothing Then
            folderNodeIds = New List(Of String)()
        End If

        Dim node As TreeViewPlusNode

        For Each node In nodes
            If isFolderNode(node) Then
                folderNodeIds.Add(node.NodeID)
            End If

            If node.Nodes.Count > 0 Then
                getFolderIdsInSelectedNodes(node.Nodes, folderNodeIds)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Populates the treeview SelectedTasks on upper left by reading the selected tasks from the WebSiteModel
    ''' </summary>
    ''' <remarks>
    ''' Makes sure to start with an empty treeview before repopulating it by clearing it at the start of this function
    ''' </remarks>
    Private Sub ShowSelectedTasks()
        ' clear existing nodes
        ' Update the display
        SelectedTasks.Nodes.Clear()

        ' With no wizard model the tree is left empty and no startup script is registered.
        If ESRI.ArcGIS.ADF.ApplicationBuilder.WizardState.Current Is Nothing OrElse _
            ESRI.ArcGIS.ADF.ApplicationBuilder.WizardState.Current.ApplicationModel Is Nothing Then
            Return
        End If

        Dim selectedTaskInfos As List(Of TaskInfo) = ESRI.ArcGIS.ADF.ApplicationBuilder.WizardState.Current.ApplicationModel.WebPage.TaskInfos

        For Each task As TaskInfo In selectedTaskInfos
            ' An empty Path means the task sits at the root of the tree.
            If (String.IsNullOrEmpty(task.Path)) Then

                Dim nodeValue As String
                ' The node Value holds either the plain task Name or the HTML-encoded tag.
                ' UpdateTasksFromTreeNodes tells them apart by whether the decoded text starts
                ' with "<".
                If (String.IsNullOrEmpty(task.Tag)) Then
                    nodeValue = task.Name
                Else
                    ' Encode the tagged information here to avoid script injections
                    'via the node value field
                    nodeValue = Server.HtmlEncode(task.Tag)
                End If


                ' Create the new task node
                Dim ntask As TreeViewPlusNode = Me.CreateNewTaskNode(task.Title, nodeValue, task.Name, task.TaskControl, btnEditDoubleClick)
                ' This replaces the control path that CreateNewTaskNode put in Data. Every editing
                ' handler expects the TaskInfo here.
                ntask.Data = task
                SelectedTasks.Nodes.Add(ntask)
            Else

                ' Navigate to or create the folder this task is in.
                Dim nodeCollection As TreeViewPlusNodeCollection = SelectedTasks.Nodes
                ' A path "A/B" walks into or creates folder A at the root and then folder B inside
                ' it. A path with an empty segment, such as "A//B", yields a folder whose text is
                ' empty.
                Dim folders = task.Path.Split("/"c)
                For i As Integer = 0 To folders.Length - 1
                    nodeCollection = getFolder(nodeCollection, folders(i))
                Next

                Dim nodeValue As String

                If (String.IsNullOrEmpty(task.Tag)) Then
                    nodeValue = task.Name
                Else
                    ' Encode the tagged information here to avoid script injections
                    'via the node value field
                    nodeValue = Server.HtmlEncode(task.Tag)
                End If

                Dim ntask As TreeViewPlusNode = Me.CreateNewTaskNode(task.Title, nodeValue, task.Name, task.TaskControl, btnEditDoubleClick)

                ntask.Data = task
                nodeCollection.Add(ntask)
            End If
        Next

        Dim title As String = ""
        Dim hasTask As String = "true"
        Dim selectedNodeIsTask As Boolean = False
        If SelectedTasks.Nodes.Count = 0 Then
            hasTask = "false"
            SelectedTasks.SelectedNode = Nothing

        Else
            ' After a rebuild the first root node is always selected, whatever was selected
            ' before.
            SelectedTasks.SelectedNode = SelectedTasks.Nodes(0)
            title = SelectedTasks.SelectedNode.Text

            selectedNodeIsTask = Not isFolderNode(SelectedTasks.SelectedNode)

        End If
        ' "TasksMsg" is also the key used in btnConfigure_Click. A later registration with the
        ' same key and type is ignored, so whichever runs first in a request wins.
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "TasksMsg", String.Format("g_selectedNodeName = ""{0}"";{1};showHideNoTasksSelectedMessage({2}, {3});{4};", title, Me.getJavaScriptToInitializeFolderIds(), hasTask, selectedNodeIsTask.ToString().ToLower(), Me.GetEnableDisableReArrangeSelectedTaskButtonsJavascript()), True)

    End Sub

    ''' <summary>
    ''' Folder names are matched exactly and the first match wins. Sibling folders with the same
    ''' text are merged into one when the tree is rebuilt from task paths.
    ''' </summary>
    Private Function getFolder(ByVal nodes As TreeViewPlusNodeCollection, ByVal folderName As String) As TreeViewPlusNodeCollection
        For Each node As TreeViewPlusNode In nodes
            If isFolderNode(node) AndAlso node.Text.Equals(folderName) Then
                Return node.Nodes
            End If
        Next

        ' The folder was not found, so create a node
        Dim newFolderNode As TreeViewPlusNode = CreateFolderNode(folderName)
        nodes.Add(newFolderNode)
        Return newFolderNode.Nodes
    End Function

    ''' <summary>
    ''' Rebuilds the task list in tree order, depth first. Each folder adds its text to the path, so
    ''' a task under folder A, then folder B, gets Path "A/B". Empty folders add no task, so they
    ''' are not kept in the model.
    ''' </summary>
    Private Sub UpdateTasksFromTreeNodes(ByVal tasks As List(Of TaskInfo), ByVal nodes As TreeViewPlusNodeCollection, ByVal parentPath As String)
        For Each node As TreeViewPlusNode In nodes
            If node.Value.Equals(_folder) Then
                Dim multiplePath As String = Nothing
                If (String.IsNullOrEmpty(parentPath)) Then
                    multiplePath = node.Text
                Else
                    multiplePath = CStr(parentPath) & "/" & node.Text
                End If
                UpdateTasksFromTreeNodes(tasks, node.Nodes, multiplePath)
            Else
                ' Every non-folder node has to carry its TaskInfo in Data.
                Dim task As TaskInfo = TryCast(node.Data, TaskInfo)
                task.Title = node.Text
                task.Path = parentPath

                ' Decode the node's tagged content if any into a string that references folder path information             
                Dim decodedTagContent = Server.HtmlDecode(node.Value)
                Dim convertedTag As String
                ' "&lt;Task .../&gt;" decodes to "<Task .../>" and is kept as a tag. A plain task
                ' name such as "Search" gives a Nothing tag.
                If (decodedTagContent.StartsWith("<")) Then
                    ' Note that HTMLDecode translates "&quot; into "
                    convertedTag = decodedTagContent
                Else
                    ' Initialize the tagged information as empty
                    convertedTag = Nothing
                End If

                ' Ensure that the multiplePath is embedded as a property within 
                ' the tagged information
                If (Not String.IsNullOrEmpty(convertedTag)) Then
                    ' The tag's NavigationPath follows the node's current folder, so a moved task
                    ' keeps its new location inside its tag.
                    convertedTag = ControlTagParsingUtility.SetProperty(convertedTag, "NavigationPath", parentPath)
                End If

                task.Tag = convertedTag

                tasks.Add(task)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Leaves visibleDialog as "fail", "servicesDialog" or "taskConfigurator", or unchanged when
    ''' validate is False. btnConfigure_Click calls it with True and Page_Init calls it with False.
    ''' </summary>
    Private Sub TryLoadAndShowTaskConfigurator(ByVal t As TaskInfo, _
                                               ByVal validate As Boolean)
        Dim configurator As IWebConfigurator = TryCast(t.CreateConfigurator(), IWebConfigurator)

        ' Without a configurator nothing is added to the panel, and the client shows the
        ' NoConfiguratorMsg text.
        If (configurator Is Nothing) Then
            Me.visibleDialog.Value = "fail"
            Me.configuratorMessage.Value = Resources.ManagerResources.NoConfiguratorMsg
            Return
        End If

        Dim controlsToDispose As List(Of esriToolkitControls.ResourceManager) = Nothing
        Try

            ' Requires TempSettings(displayedTaskIDKey) to be set. A missing value throws on
            ' ToString and ends in the catch block below.
            With configurator
                ' Use the same configurator if a config for this woould have been loaded a task before
                ' so we dont have to reload the task controls again, as they may have State and
                ' ViewState. So we just show the config UI from last time.
                CType(configurator, System.Web.UI.Control).ID = Me.TempSettings(displayedTaskIDKey).ToString
                ' load up any additional resource managers that the configurator needs
                .AdditionalControls = GetADFControlsCollectionFromModel()

                ' A new task control is created on each call, and the TaskInfo's path and title
                ' are copied onto it.
                Dim taskToConfigure As ITask = t.CreateTaskControl()
                taskToConfigure.NavigationPath = t.Path
                taskToConfigure.Title = t.Title
                Me.lblTaskTitle.Text = t.Title

                ' IMPORTANT
                ' Use the same task control if a config task is again being re-loaded
                ' as a config for it had been loaded before into the config panel
                .ControlToConfigure = CType(taskToConfigure, System.Web.UI.Control)

                Dim errorMessage As String = String.Empty
                Dim validationResult As Boolean = False

                ' Do we need to validate pre-config resources?
                If Not validate Then
                    ' Do not attempt to validate any resources that this task depends on 
                Else
                    Try
                        ' Check for Invalid resources before loading the configuration UI
                        validationResult = .ValidateResources(errorMessage)
                        ' Turns a Nothing message into an empty string before it is sent to the
                        ' client.
                        errorMessage = If(String.IsNullOrEmpty(errorMessage), String.Empty, errorMessage)
                        ' A failed validation clears the displayed task, so Page_Init will not
                        ' rebuild this configurator on the next request. The configurator is still
                        ' added below for this request.
                        If Not validationResult Then
                            Me.ClearDisplayedTask()
                            ' Initiate the validation completed callback
                            Me.visibleDialog.Value = "fail"
                            Me.configuratorMessage.Value = errorMessage
                        End If
                    Catch ex As SupportingServiceRequiredException
                        ' The task has a dependency on a service type that has not been
                        ' added to the web site.  The user will need to add the service
                        ' before doing the validation a second time
                        errorMessage = ex.Message
                        ' Unlike a plain failure, the displayed task stays in TempSettings here.
                        ' After the user adds the service, the configurator is rebuilt on the next
                        ' postback.
                        Me.visibleDialog.Value = "servicesDialog"
                        Me.configuratorMessage.Value = errorMessage
                    End Try
                End If

                ' The handlers are attached on every call because the configurator object is new
                ' on every request.
                AddHandler .WebConfigurationCompleted, AddressOf OnWebConfigurationCompleted
                AddHandler .WebConfigurationCanceled, AddressOf OnWebConfigurationCanceled

                Me.pnlTaskConfigurator.Controls.Clear()
                Dim controlToAdd As System.Web.UI.Control = TryCast(configurator, System.Web.UI.Control)
                ' The fixed ID gives the configurator the same ID on every rebuild, so posted
                ' values and callbacks find it again.
                controlToAdd.ID = "taskConfigurator" 'avoid control with the same ID
                Me.pnlTaskConfigurator.Controls.Add(controlToAdd)

                ' This is True only when validation was requested and passed. On a rebuild from
                ' Page_Init the dialog value posted by the client stays in place.
                If validationResult Then
                    ' Show Task configuration UI when pre-config resource validation is a success
                    Me.visibleDialog.Value = "taskConfigurator"
                    Me.configuratorMessage.Value = String.Empty
                End If

            End With

        Catch ex As Exception
            System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", ex.Message, EventLogEntryType.Error)
            Me.ClearDisplayedTask()
            Me.visibleDialog.Value = "fail"
            Me.configuratorMessage.Value = Resources.ManagerResources.ConfiguratorExceptionMsg + " " + ex.Message

        Finally
            If (Not controlsToDispose Is Nothing) Then
                ' Dispose all ADF Control resource manager controls which were created just to
                ' run configuration over its life-span of a postback ( no viewstate/state/or session presence)
                For Each controlToDispose As esriToolkitControls.ResourceManager In controlsToDispose
                    controlToDispose.Dispose()
                Next
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Requires displayedTaskKey in TempSettings and a selected SelectedTasks node whose Data is a
    ''' TaskInfo.
    ''' </summary>
    Protected Sub OnWebConfigurationCompleted(ByVal sender As Object, ByVal args As WebConfigurationCompleteEventArgs)
        If args Is Nothing Then
            Throw New ArgumentNullException("args cannot be null")
        End If


        ' Update tagged information
        Dim newTaggedContent As String = args.DesignTimeTag
        Dim savedTaskInfo As TaskInfo = CType(TempSettings(displayedTaskKey), TaskInfo)
        savedTaskInfo.Tag = newTaggedContent

        Dim configuredTask As ITask = CType(args.ConfiguredWebControl, ITask)
        If (configuredTask Is Nothing) Then
            Throw New ApplicationException("Configured web control is null or doesnt implement ITask")
        End If

        Dim selectedTaskInfo As TaskInfo = TryCast(SelectedTasks.SelectedNode.Data, TaskInfo)

        ' Set task title, description and configuration state.
        ' Outside InProc, update the model.
        ' In InProc the designtime model is already being set
        ' by reference since all the applications settings and tasks
        ' are being stored in the session model.
        If Session.Mode <> SessionStateMode.InProc Then
            ' Outside InProc the model entry is found by Name, Path, Title and Type. The search
            ' has to run before selectedTaskInfo.Title is changed further down, or the old title
            ' no longer matches.
            For Each taskInfoInModel As TaskInfo In Me.WebSiteModel.WebPage.TaskInfos
                If (String.Compare(taskInfoInModel.Name, selectedTaskInfo.Name) = 0 AndAlso String.Compare(taskInfoInModel.Path, selectedTaskInfo.Path) = 0 AndAlso String.Compare(taskInfoInModel.Title, selectedTaskInfo.Title) = 0) _
                AndAlso (String.Compare(taskInfoInModel.Type, selectedTaskInfo.Type) = 0) Then
                    taskInfoInModel.Title = configuredTask.Title
                    taskInfoInModel.Tag = newTaggedContent
                    Exit For
                End If
            Next
        End If

        ' Updates to the saveTaskInfo object made here are reflected in the settings made on 
        ' the server (InProc mode)
        savedTaskInfo.Title = configuredTask.Title

        ' Updates to the selectedTaskInfo object made here are reflected in the designtime model
        ' (StateManagement mode)                    
        selectedTaskInfo.Tag = newTaggedContent

        ' update description - maybe we should pass this directly to configurator, since
        ' the task itself may not know what it's name will be, but the configurator
        ' totally at design-time generates the final name.
        ' e.g. In the CoordinateZoom task, the name may depend on what service
        ' and feature class user picks in the UX.


        ' UI updates here
        Dim helper As New XmlHelper()
        ' The title is changed only after the model search above.
        selectedTaskInfo.Title = configuredTask.Title
        SelectedTasks.SelectedNode.Text = configuredTask.Title
        ' The Value keeps the encoded tag so UpdateTasksFromTreeNodes can decode it later. The
        ' tooltip shows the decoded title.
        SelectedTasks.SelectedNode.Value = helper.Encode(newTaggedContent)
        SelectedTasks.SelectedNode.ToolTip = helper.Decode(configuredTask.Title)

        ' The displayed task is cleared here so Page_Init does not rebuild the configurator on the
        ' next request.
        ClearDisplayedTask()

        ' Emit the javascript callback actions to update the view state on the browser.
        HandleEventRaisedOnPartialPagePostback(sender)

    End Sub

    Protected Sub OnWebConfigurationCanceled(ByVal sender As Object, ByVal args As System.EventArgs)
        ' remove from temp settings
        ClearDisplayedTask()
        ' Emit the javascript callback actions to update the view state on the browser.
        HandleEventRaisedOnPartialPagePostback(sender)
    End Sub

    ''' <summary>
    ''' Emits results only during a callback or async postback. The sender must be an ADF WebControl
    ''' or CompositeControl, otherwise nothing is sent.
    ''' </summary>
    Private Sub HandleEventRaisedOnPartialPagePostback(ByVal sender As Object)
        ' If at this point, it is not an Asynchronous postback - return
        ' Required for the custom task validation dialog which is invokated on the clients
        ' browser.
        If (ScriptManager1.IsInAsyncPostBack OrElse Page.IsCallback) Then

            ' The tree's callback results are copied into the sender, because only the sender's
            ' results go back to the browser.
            Dim wc As ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl)
            If (Not wc Is Nothing) Then
                ' add the call to update the UI
                wc.CallbackResults.Add(CallbackResult.CreateJavaScript("HideTaskConfigurator();"))
                ' refresh the task nodes on the list here (not just on the client)

                ' Refreshing the tree does NOT reset the selected node.
                SelectedTasks.SelectedNode.Refresh()

                ' The update manager will only update webcontrols in the next pass thru
                wc.CallbackResults.CopyFrom(SelectedTasks.CallbackResults)
            Else
                ' check if it's a composite control instead
                Dim cc As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl)
                If (Not cc Is Nothing) Then
                    cc.CallbackResults.Add(CallbackResult.CreateJavaScript("HideTaskConfigurator();"))

                    ' Refreshing the tree does NOT reset the selected node.
                    SelectedTasks.SelectedNode.Refresh()
                    ' The update manager will only update webcontrols in the next pass thru
                    cc.CallbackResults.CopyFrom(SelectedTasks.CallbackResults)

                End If
            End If
        End If
    End Sub


    Private Sub dataSourceDiscovery_DataSourceAdd(ByVal sender As esriToolkitControls.CompositeControl, ByVal dsi As DataSourceInfo)
        ' Lets the wizard script know that the list of data sources changed.
        sender.CallbackResults.Add(CallbackResult.CreateJavaScript("NotifyWizardOfDataSourceChange();"))
    End Sub
    Private Sub dataSourceDiscovery_DataSourceRemove(ByVal sender As esriToolkitControls.CompositeControl, ByVal dsi As DataSourceInfo)
        sender.CallbackResults.Add(CallbackResult.CreateJavaScript("NotifyWizardOfDataSourceChange();"))
    End Sub
    Private Sub dataSourceDiscovery_ServicePickCancelled(ByVal sender As esriToolkitControls.CompositeControl, ByVal args As System.EventArgs)
        ' The DataSourceDiscovery control has a DataDiscoveryPanel with two buttons
        '    OK - Invokes the ServicePicked Event 
        '    Cancel - Invokes the ServicePickCancelled Event 
        ' This event is used to make sure that check changes on the Layers containing tasks prompt user for 
        ' unsaved data
        ' btnCancelPickService is a CallBack button declared in ServiceDiscovery.ascx

        sender.CallbackResults.Add(CallbackResult.CreateJavaScript("OnServicePickCancelled();"))

    End Sub

    Private Sub dataSourceDiscovery_ServicePicked(ByVal sender As esriToolkitControls.CompositeControl, ByVal args As ESRI.ArcGIS.ADF.Web.DataSources.ResourceInfo, ByVal resourceName As String, ByVal dsInfo As DataSourceInfo)
        'load the new service into our 'selected Tree', which will load it into the model also
        Me.AddServiceToSelectedList(sender, args, resourceName, dsInfo)
    End Sub


    ''' <summary>
    ''' Initialize all resource items in a resource manager.
    ''' </summary>
    Private Sub InitializeResourcesForResourceManagers()
        For Each mapResourceManager As esriToolkitControls.MapResourceManager In WizardState.Current.ApplicationModel.WebPage.MapResourceManagers
            If Not mapResourceManager Is Nothing Then
                For Each item As esriToolkitControls.MapResourceItem In mapResourceManager.ResourceItems
                    item.InitializeResource()
                Next

                mapResourceManager.CreateResources()
                mapResourceManager.Initialize()

            End If
        Next

        ' initialize all geocode resources
        Dim modelGeocodeResourceManager As esriToolkitControls.GeocodeResourceManager = WizardState.Current.ApplicationModel.WebPage.GeocodeResourceManager
        If (Not modelGeocodeResourceManager Is Nothing) Then
            For Each item As esriToolkitControls.GeocodeResourceItem In modelGeocodeResourceManager.ResourceItems
                item.InitializeResource()
            Next
            modelGeocodeResourceManager.CreateResources()
            modelGeocodeResourceManager.Initialize()
        End If

        ' initialize all geoprocessing resources
        Dim modelGeoprocessingResourceManager As esriToolkitControls.GeoprocessingResourceManager = WizardState.Current.ApplicationModel.WebPage.GeoprocessingResourceManager
        If Not modelGeoprocessingResourceManager Is Nothing Then
            For Each item As esriToolkitControls.GeoprocessingResourceItem In modelGeoprocessingResourceManager.ResourceItems
                item.InitializeResource()
            Next
            modelGeoprocessingResourceManager.CreateResources()
            modelGeoprocessingResourceManager.Initialize()
        End If
    End Sub

    ''' <summary>
    ''' Invoked when user clicks the 'Choose tasks' in the 'available tasks list'. User wants to add newly selected tasks to their application.
    ''' </summary>
    ''' <param name="sender">AvailableTasks treeview object</param>
    ''' <param name="args">TreeViewPlusNodeEventArgs object</param>
    ''' <remarks>
    ''' Creates a CallBackResult on this page - CallBackResult applies javascript to the 'SelectedTasks' treeview object on the this page.
    ''' </remarks>
    Protected Sub AvailableTasks_NodeSelected(ByVal sender As Object, _
                                              ByVal args As TreeViewPlusNodeEventArgs)
        ' The sender is expected to be a TreeViewPlus.
        Dim tree As TreeViewPlus = TryCast(sender, TreeViewPlus)
        tree.CallbackResults.Add(New CallbackResult(Nothing, Nothing, "javascript", New Object() {"AvailableTasks_OnClick();"}))
    End Sub

    ''' <summary>
    ''' Invoked when a node on the 'SelectedTasks' treeview ( Selected Tasks on this page list ) is clicked. 
    ''' </summary>
    ''' <param name="sender">SelectedTasks treeview object</param>
    ''' <param name="args">TreeViewPlusNodeEventArgs object</param>
    ''' <remarks>
    ''' Creates a CallBackResult on this page - CallBackResult actually displays the Title of the selected task in the HTML header ('lblTasksHeader' label on screen)
    ''' </remarks>
    Protected Sub SelectedTasks_NodeClicked(ByVal sender As Object, ByVal args As TreeViewPlusNodeEventArgs)
        Dim tree As TreeViewPlus = TryCast(sender, TreeViewPlus)
        Dim title As String = If(Not (SelectedTasks.SelectedNode Is Nothing), SelectedTasks.SelectedNode.Text, "")
        ' The title is placed inside double quotes in the emitted script.
        tree.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("g_selectedNodeName = ""{0}"";{1};", title, GetEnableDisableReArrangeSelectedTaskButtonsJavascript())))
    End Sub

    ''' <summary>
    ''' Returns the call with five lowercase JavaScript booleans in the order up, down, left, right,
    ''' delete folder. For a first root task followed by a folder, it returns
    ''' "EnableDisableReArrangeSelectedTaskButtons(false,true,false,true,false)".
    ''' </summary>
    Private Function GetEnableDisableReArrangeSelectedTaskButtonsJavascript() As String
        Dim enableMoveUpBtn As String = "false"
        Dim enableMoveDownBtn As String = "false"
        Dim enableMoveRightBtn As String = "false"
        Dim enableMoveLeftBtn As String = "false"

        Dim enableDeleteFolderBtn As String = "false"
        If Not SelectedTasks.SelectedNode Is Nothing Then

            Dim indexOfNode As Integer = GetIndexOfNode(SelectedTasks.SelectedNode)
            If indexOfNode > 0 Then
                enableMoveUpBtn = "true"
            End If

            Dim nodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(SelectedTasks.SelectedNode)
            ' indexOfNode is -1 when the node is not found in its parent collection.
            If indexOfNode > -1 AndAlso indexOfNode < nodeCollection.Count - 1 Then
                enableMoveDownBtn = "true"
            End If

            ' Left is enabled when any ancestor is a folder, not only the direct parent.
            If Not FindNearestParentFolder(SelectedTasks.SelectedNode, False) Is Nothing Then
                enableMoveLeftBtn = "true"
            End If

            ' Right is enabled only when a folder appears after the node among its siblings.
            If Not FindNearestFolderSiblingAfter(SelectedTasks.SelectedNode) Is Nothing Then
                enableMoveRightBtn = "true"
            End If

            If isFolderNode(SelectedTasks.SelectedNode) Then
                enableDeleteFolderBtn = "true"
            End If
        End If

        Return String.Format("EnableDisableReArrangeSelectedTaskButtons({0},{1},{2},{3},{4})", enableMoveUpBtn, enableMoveDownBtn, enableMoveLeftBtn, enableMoveRightBtn, enableDeleteFolderBtn)
    End Function

    'Call back routine to UI showing information. Fills in "selected Tasks " tree view
    Private Function CreateNewTaskNode(ByVal text As String, ByVal value As String, ByVal taskName As String, ByVal taskControlRelativePath As String, ByVal dblClickAction As String) As TreeViewPlusNode
        ' Data is set to the control path here. Callers for the selected tree replace it with the
        ' TaskInfo.
        Dim node As New TreeViewPlusNode
        node.Text = text
        node.Value = value
        node.ToolTip = text
        node.Data = taskControlRelativePath
        node.ShowCheckBox = False
        'gis server appication builder image for now
        Dim imageUrl As String = "../images/Tasks/customTask.gif"
        Dim imagePhysicalPath As String = String.Empty

        'check if a task is custom and if so it consults the different parameters to get to the icon:

        If (String.IsNullOrEmpty(taskControlRelativePath)) Then
            'here the task is a build-in one and as such will probably have an image computed with its name
            imagePhysicalPath = String.Format("~/Modules/Applications/images/Tasks/{0}.gif", taskName)
        Else
            'here is a custom task so the icon will be located at the same path as the usercontrol 
            'the usercontrol path looks like '~/control/Location/ControlName.ascx' and the icon is to be found at
            '~/control/Location/ControlName.gif so we need to change the extension of the control and remove as well
            'the leading "~/".
            Dim icon As String = VirtualPathUtility.Combine(VirtualPathUtility.GetDirectory(taskControlRelativePath), String.Format("{0}.gif", Path.GetFileNameWithoutExtension(taskControlRelativePath)))
            ' When the control has already been copied under the destination path and the website
            ' exists, the icon is resolved against the website's virtual root. Otherwise it is
            ' looked up next to the template.
            If taskControlRelativePath.StartsWith(AppSettings.UserControlTasksDestinationPath) AndAlso Not String.IsNullOrEmpty(WizardState.Current.ApplicationModel.Website.Name) AndAlso Not String.IsNullOrEmpty(WizardState.Current.ApplicationModel.WebsitePhysicalPath) Then
                'in this case the website is already built so we have to use the path on the website as well as modify it for
                'deployement (if the path points to a non-existing file to a path to which refer a default icon without forgetting
                'to modify the path in case it is modified by the IIS redirection mechanism
                Dim iconPath As String = VirtualPathUtility.MakeRelative(Request.Path, VirtualPathUtility.ToAbsolute(icon, "\" & WizardState.Current.ApplicationModel.Website.Name))
                ' If the built site has no icon file, the default icon stays.
                If (Not String.IsNullOrEmpty(iconPath)) AndAlso File.Exists(Server.MapPath(iconPath)) Then
                    imageUrl = iconPath
                End If
            Else
                imagePhysicalPath = icon
            End If
        End If

        'at the end of this, we need to have a physical path to check but we don't really want the physical path of the new settings since
        'the deployement will take place once the new settings are applied and that library will go elsewhere. hence we start from the
        'physical path to the .ascx templates and change it to the physical path of the library.

        'so now we have a physical path to check
        If (Not String.IsNullOrEmpty(imagePhysicalPath)) AndAlso File.Exists(Server.MapPath(imagePhysicalPath)) Then
            'the icon exists so we give the user control location in the right application and get the correct path from it
            imageUrl = VirtualPathUtility.MakeRelative(Request.Path, imagePhysicalPath)
        End If

        'update icon path
        node.LegendExpandedImage = imageUrl
        node.LegendCollapsedImage = imageUrl

        ' Task nodes never show an expand button.
        node.AlwaysShowExpandCollapseButton = False
        node.ClickBehavior = TreeViewPlusNodeClickBehavior.Select
        node.TextCellAttributes("ondblclick") = dblClickAction
        node.TextCellStyleAttributes("padding") = "4px 0px 3px 0px"
        Return node
    End Function

    ''' <summary>
    ''' With includeSelfInParentSearch True, a folder node returns itself. A Nothing node returns
    ''' Nothing, because isFolderNode handles Nothing before the null check.
    ''' </summary>
    Private Function FindNearestParentFolder(ByVal node As TreeViewPlusNode, ByVal includeSelfInParentSearch As Boolean) As TreeViewPlusNode
        If isFolderNode(node) AndAlso includeSelfInParentSearch Then
            Return node
        End If

        If node Is Nothing Then
            Return Nothing
        End If

        Dim parentNode As TreeViewPlusNode = TryCast(node.Parent, TreeViewPlusNode)

        If parentNode Is Nothing Then
            Return Nothing
        End If

        If isFolderNode(parentNode) Then
            Return parentNode
        Else
            ' Climbs through non-folder parents until a folder or the root is reached.
            Return FindNearestParentFolder(parentNode, False)
        End If
    End Function

    ''' <summary>
    ''' Invoked when a user clicks button on left [OK) 
    ''' </summary>
    ''' <param name="sender">OK Button</param>
    ''' <param name="args">OK Button_OnClick</param>
    ''' <remarks>
    ''' Performs the following tasks ,
    ''' - Adds the selected available task to the 'SelectedTasks' treeview
    ''' - Adds the task to the website model through actions.
    ''' </remarks> 
    Protected Sub AddTaskToSelectedList(ByVal sender As Object, ByVal args As EventArgs)
        Dim selectedNode As TreeViewPlusNode = Me.AvailableTasks.SelectedNode

        If selectedNode Is Nothing Then
            Return
        End If

        Dim serializedProperties As String = String.Empty
        ' This is the TaskControl path stored by ShowAvailableTasks. FindTask receives it as
        ' serialized properties.
        If TypeOf selectedNode.Data Is String Then
            serializedProperties = CStr(selectedNode.Data)
        End If

        ' Get the TaskInfo object for the task as designed on the TaskFile
        Dim info As TaskInfo = ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration.TaskConfiguration.FindTask(selectedNode.Value, serializedProperties).Clone

        'set information based on what is in the UI
        'id for tracking
        info.ID = System.Guid.NewGuid.ToString.Replace("-", "")
        ' The ID set above is a GUID without dashes, 32 hex characters. RemoveSelectedTaskNode
        ' matches on it in InProc mode, and the configurator takes it as its ID.
        info.Title = selectedNode.Text

        'feed the tree list   
        Dim newTreeNode As TreeViewPlusNode = CreateNewTaskNode(selectedNode.Text, selectedNode.Value, info.Name, info.TaskControl, btnEditDoubleClick)

        Dim treeSelectedNode As TreeViewPlusNode = SelectedTasks.SelectedNode
        If Not treeSelectedNode Is Nothing Then
            ' If not nested inside a treenode then add the new TreeNode
            Dim parentNode As TreeViewPlusNode = FindNearestParentFolder(treeSelectedNode, True)
            ' A selected folder receives the new task. A selected task sends it to its nearest
            ' ancestor folder, or to the root when there is none. The task is appended at the end,
            ' not placed after the selected node.
            If (parentNode Is Nothing) Then
                SelectedTasks.Nodes.Add(newTreeNode)
            Else
                parentNode.Expanded = True
                parentNode.Nodes.Add(newTreeNode)

                ' Set the navigation path for this newly added task
                ' This path parameter will be used in submodel navigation. By default all tasks are added
                ' to the root.
                Dim builder As StringBuilder = New StringBuilder()
                Dim node As ITreeViewPlusNodeContainer = parentNode

                ' Collects folder texts from the leaf up, giving "C/B/A", and the reversal below
                ' turns that into "A/B/C". A folder name containing "/" would be split into
                ' separate segments, and empty names are dropped.
                Do While Not node Is Nothing AndAlso TypeOf node Is TreeViewPlusNode
                    If builder.Length > 0 Then
                        builder.Append("/")
                    End If

                    builder.AppendFormat("{0}", CType(node, TreeViewPlusNode).Text)
                    node = CType(node, TreeViewPlusNode).Parent
                Loop

                ' Reverse the builder string to obtain the correct parent path
                ' There might be a better technique. This was the quickest way of
                ' thinking through constructing the string
                Dim entries() As String = builder.ToString().Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim folderPath As StringBuilder = New StringBuilder()
                If Not entries Is Nothing Then
                    Dim size As Integer = entries.Length
                    For i As Integer = size - 1 To 0 Step -1
                        Dim element As String = entries(i)

                        If folderPath.Length > 0 Then
                            folderPath.Append("/")
                        End If

                        folderPath.Append(element)
                    Next i
                End If

                ' Same format that ShowSelectedTasks splits on.
                info.Path = folderPath.ToString()
            End If
        Else
            SelectedTasks.Nodes.Add(newTreeNode)
        End If

        ' generate new task control
        newTreeNode.Data = info
        ' The new node becomes the selection. Refresh queues the tree's callback results, which
        ' are copied below.
        SelectedTasks.SelectedNode = newTreeNode
        SelectedTasks.Refresh()

        ' Create a new action to copy the files and add this to the web site model.
        ' When the action is executed, the task control will be copied to the website directory
        If Not String.IsNullOrEmpty(info.TaskControl) Then
            ' The info returned by the TaskConfiguration class has the path to the virtual directory so we need to
            ' convert to the physical path and take into account other IIS settings (for iis 6)
            Dim taskControlsDestinationPath As String = info.GenerateTaskControlRelativePath(AppSettings.UserControlTasksDestinationPath)

            ' The copy from the template's physical path to the destination runs later, when the
            ' model's actions are executed.
            Dim copyAction As New TaskControlDirectoryCopyDelete()
            copyAction.SetDirectoryCopy(HttpContext.Current.Server.MapPath(info.TaskControl), taskControlsDestinationPath)
            Me.WebSiteModel.Actions.Add(copyAction, ActionCategory.CodeFiles)
        End If

        ' add the information gathered to the model
        WebSiteModel.WebPage.TaskInfos.Add(info)

        ' raise CallBack event to update UI
        Dim nodeName As String = SelectedTasks.SelectedNode.Text
        ' Tree results go first so the node exists before the script refers to it. g_tasksNodeCnt
        ' counts root nodes only.
        btnAddTask.CallbackResults.CopyFrom(SelectedTasks.CallbackResults)
        btnAddTask.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("g_tasksNodeCnt = {0};g_selectedNodeName = ""{1}"";{2}", SelectedTasks.Nodes.Count, nodeName, GetEnableDisableReArrangeSelectedTaskButtonsJavascript())))
        btnAddTask.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showHideNoTasksSelectedMessage(true, true);")))
    End Sub

    ''' <summary>
    ''' Remove the selected task in the 'Selected tasks' treeview. 
    ''' </summary>
    ''' <param name="sender">On screen button to remove selected task.</param>
    ''' <param name="args">EventArgs </param>
    ''' <remarks>
    ''' Removes the selected task from the WebSiteModel task collection also !
    ''' </remarks>
    Protected Sub RemoveSelectedTaskNode(ByVal sender As Object, ByVal args As EventArgs)
        Dim selectedNode As TreeViewPlusNode = Me.SelectedTasks.SelectedNode

        If selectedNode Is Nothing OrElse isFolderNode(selectedNode) Then
            Return
        End If

        GetParentNodeCollection(selectedNode).Remove(selectedNode)

        Dim nodeIsTask As Boolean = False
        If SelectedTasks.Nodes.Count > 0 Then
            ' After a removal the first root node is selected.
            SelectedTasks.SelectedNode = SelectedTasks.Nodes(0)
            nodeIsTask = Not isFolderNode(SelectedTasks.SelectedNode)
        End If

        SelectedTasks.Refresh()

        ' Delete the selected tasks from the website model
        Dim selectedTaskInfo As TaskInfo = TryCast(selectedNode.Data, TaskInfo)

        If (Not selectedTaskInfo Is Nothing) Then
            ' We are in InProc
            ' Remove tasks from the WebSite Model
            ' !!! Task Info is a content heavy class. If this void is deemed too slow
            ' in the future - fix it. Do a reference compare instead.
            If Session.Mode = SessionStateMode.InProc Then
                ' InProc mode matches by ID and removes the node's own TaskInfo. Exit For right
                ' after Remove avoids continuing an enumeration over a changed list.
                For Each taskInfoInModel As TaskInfo In Me.WebSiteModel.WebPage.TaskInfos
                    If (String.Equals(selectedTaskInfo.ID, taskInfoInModel.ID)) Then
                        Me.WebSiteModel.WebPage.TaskInfos.Remove(selectedTaskInfo)
                        Exit For
                    End If
                Next

            Else
                ' Other modes match by Name, Path, Title and Type. Only the first matching entry
                ' is removed, and RemoveAt is followed at once by Exit For.
                Dim index As Integer = 0
                For Each taskInfoInModel As TaskInfo In Me.WebSiteModel.WebPage.TaskInfos
                    If (String.Compare(taskInfoInModel.Name, selectedTaskInfo.Name) = 0 AndAlso String.Compare(taskInfoInModel.Path, selectedTaskInfo.Path) = 0 AndAlso String.Compare(taskInfoInModel.Title, selectedTaskInfo.Title) = 0) _
                    AndAlso (String.Compare(taskInfoInModel.Type, selectedTaskInfo.Type) = 0) Then
                        Me.WebSiteModel.WebPage.TaskInfos.RemoveAt(index)
                        Exit For
                    End If
                    index = index + 1
                Next
            End If


            ' Check to see if the Task control being deleted by the user is in use by other tasks as well
            ' or is a built-in control. If not - delete it.
            If (String.IsNullOrEmpty(selectedTaskInfo.TaskControl) = False) Then
                Dim taskControlPathToDelete As String = selectedTaskInfo.GenerateTaskControlRelativePath(AppSettings.UserControlTasksDestinationPath)
                ' The model entry is removed before this check, so the deleted task does not count
                ' as a user of its own control. An empty path means a built-in control, which is
                ' never deleted.
                If ((String.IsNullOrEmpty(taskControlPathToDelete)) OrElse (Me.WebSiteModel.WebPage.IsTaskControlInUse(taskControlPathToDelete))) Then
                    ' If the task control has some other dependants, don't delete it 
                    ' and if its a built-in control, don't delete it at all.
                Else
                    ' Do deletion
                    Dim deleteAction As TaskControlDirectoryCopyDelete = New TaskControlDirectoryCopyDelete()
                    ' SerDirectoryDelete is spelled as the class defines it.
                    deleteAction.SerDirectoryDelete(taskControlPathToDelete, True)
                    Me.WebSiteModel.Actions.Add(deleteAction, ActionCategory.CodeFiles)
                End If
            End If
        End If


        Dim nodeName As String
        If SelectedTasks.SelectedNode Is Nothing Then
            nodeName = ""
        Else
            nodeName = SelectedTasks.SelectedNode.Text
        End If

        btnDeleteTask.CallbackResults.CopyFrom(SelectedTasks.CallbackResults)
        btnDeleteTask.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("g_tasksNodeCnt = {0};g_selectedNodeName = ""{1}"";", SelectedTasks.Nodes.Count, nodeName)))
        If (SelectedTasks.Nodes.Count = 0) Then
            btnDeleteTask.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showHideNoTasksSelectedMessage(false,{0});{1}", nodeIsTask.ToString.ToLower(), GetEnableDisableReArrangeSelectedTaskButtonsJavascript)))
        Else
            btnDeleteTask.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showHideNoTasksSelectedMessage(true,{0});{1}", nodeIsTask.ToString.ToLower(), GetEnableDisableReArrangeSelectedTaskButtonsJavascript)))

        End If
    End Sub

#End Region

#Region "Services Tab related methods"
    ''' <summary>
    ''' A newly picked service from my resource is added to the server
    ''' </summary>
    ''' <param name="sender">A 'CallbackButton' on this ascx page - cmdSelectOK</param>
    ''' <param name="rsInfo">a Resource Info object to which the information about this resource from the webpage is added </param>
    ''' <param name="resourceName">Name of the resource</param>
    ''' <param name="dsInfo">DataSourceInfo object</param>
    ''' <remarks>
    ''' - This subroutine creates a dataserver object based on the DataSourceInfo object and feeds it to a TreeNode 'NewNode'
    ''' Checks the type of the resource being added to the ArcGIS Server - Geocode or GP Service types are added to their respective resource managers
    ''' </remarks>
    Protected Sub AddServiceToSelectedList(ByVal sender As esriToolkitControls.CompositeControl, ByVal rsInfo As ResourceInfo, ByVal resourceName As String, ByVal dsInfo As DataSourceInfo)

        ' Make sure that the service (ArcGIS Server resource) added is not a duplicate
        If Not IsNodeInCurrentNodes(rsInfo) Then
            Dim resourceDefinition As String = String.Empty
            ' Builds a definer and resource item from the picked service. Nothing is added when
            ' IsNodeInCurrentNodes finds a duplicate.
            Dim newDS As ESRI.ArcGIS.ADF.Web.DataSources.IDataSourceDefiner = ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.CreateDataSourceDefiner(dsInfo.DataSourceType, DataSourceDiscoveryTarget.Services.ToString(), resourceDefinition)

            ' Create a new Resource Item, populated with the properties of the newly added service
            Dim resourcitm As GISResourceItem = ESRI.ArcGIS.ADF.Web.UI.WebControls.DataSourceDiscovery.ToResourceItem(newDS, dsInfo, rsInfo, resourceName)
            Dim initialized As Boolean = True
            Dim message As String = String.Empty
            Dim iconUrl As String = String.Empty
            Dim newNode As TreeViewPlusNode = Nothing
            If rsInfo.Type = ESRI.ArcGIS.ADF.Web.DataSources.ResourceType.Geocode Then
                ' This is a locator service (Geocode service), 
                ' add it to the geocode resource manager and the model
                Dim item As GeocodeResourceItem = TryCast(resourcitm, GeocodeResourceItem)
                ' The item goes into both this page's manager and the model's manager. Removal
                ' later uses one index for both lists, so their orders have to match.
                Me.GeocodeResourceManager.ResourceItems.Add(item)
                Me.GeocodeResourceManager.CreateResource(item)

                WebSiteModel.WebPage.GeocodeResourceManager.ResourceItems.Add(item)

                initialized = item.FailedToInitialize
                If initialized Then
                    message = item.InitializationFailure.Message
                End If

                iconUrl = "../../../Framework/images/ServiceTypes/GeocodeServer.gif"
                newNode = Me.CreateNewNode(resourceName, item, resourcitm.Name, iconUrl)

            Else
                ' A GP service, add it to the geoprocessing resource manager and add it to the 
                ' model
                Dim item As GeoprocessingResourceItem = TryCast(resourcitm, GeoprocessingResourceItem)
                ' Any resource type other than Geocode is handled as geoprocessing.
                ' WireUpDataSourceEvents offers only these two types.
                Me.GeoprocessingResourceManager.ResourceItems.Add(item)
                Me.GeoprocessingResourceManager.CreateResource(item)

                WebSiteModel.WebPage.GeoprocessingResourceManager.ResourceItems.Add(item)

                initialized = item.FailedToInitialize
                If initialized Then
                    message = item.InitializationFailure.Message
                End If

                iconUrl = "../../../Framework/images/ServiceTypes/GPServer.gif"
                newNode = Me.CreateNewNode(resourceName, item, resourcitm.Name, iconUrl)
            End If

            ' Add the new node to the selected services treeview object 
            Me.SelectedServicesTree.Nodes.Add(newNode)
            ' Refresh queues the tree's results, which are copied into the sender so the browser
            ' updates.
            Me.SelectedServicesTree.Refresh()
            'add the callbackresults from the TreeView to this control
            sender.CallbackResults.CopyFrom(Me.SelectedServicesTree.CallbackResults)
            Dim script As String = String.Format("OnServicePicked('{0}','{1}');", If(initialized, "true", "false"), message)

            ' Add the service pick completed callback
            sender.CallbackResults.Add(CallbackResult.CreateJavaScript(script))
        End If
    End Sub

    ''' <summary>
    ''' Removes the same index from the page manager and the model manager. The range is checked
    ''' only against the model's count.
    ''' </summary>
    Private Sub RemoveGeocodeResourceFromModel(ByVal index As Integer)
        If ((index < 0) OrElse (index >= Me.WebSiteModel.WebPage.GeocodeResourceManager.ResourceItems.Count)) Then
            Return
        End If

        Dim geocodeResourceToDelete As GeocodeResourceItem = Me.GeocodeResourceManager.ResourceItems(index)
        ' The resource is disposed before the item leaves either list.
        geocodeResourceToDelete.DisposeResource()
        Me.GeocodeResourceManager.ResourceItems.RemoveAt(index)
        Me.WebSiteModel.WebPage.GeocodeResourceManager.ResourceItems.RemoveAt(index)
    End Sub

    Private Sub RemoveGeoprocessingResourceFromModel(ByVal index As Integer)
        If ((index < 0) OrElse (index >= Me.WebSiteModel.WebPage.GeoprocessingResourceManager.ResourceItems.Count)) Then
            Return
        End If

        Dim geoprocessingResourceToDelete As GeoprocessingResourceItem = Me.GeoprocessingResourceManager.ResourceItems(index)
        geoprocessingResourceToDelete.DisposeResource()
        Me.GeoprocessingResourceManager.ResourceItems.RemoveAt(index)
        Me.WebSiteModel.WebPage.GeoprocessingResourceManager.ResourceItems.RemoveAt(index)
    End Sub

    Protected Sub RemoveSelectedServiceNode(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedNode As TreeViewPlusNode = SelectedServicesTree.SelectedNode
        Dim btnRemoveSelectedService As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)

        If selectedNode Is Nothing Then
            Return
        End If

        Dim selectedNodeIndex As Integer = SelectedServicesTree.Nodes.IndexOf(selectedNode)
        If (selectedNodeIndex < 0) Then
            Return
        End If

        ' IndexOf comes from the same collection, so this only guards the RemoveAt below.
        If (selectedNodeIndex >= SelectedServicesTree.Nodes.Count) Then
            Return
        End If

        SelectedServicesTree.Nodes.RemoveAt(selectedNodeIndex)

        ' update the display
        SelectedServicesTree.Refresh()
        btnRemoveSelectedService.CallbackResults.CopyFrom(SelectedServicesTree.CallbackResults)

        ' invalidate any dependent tasks
        If TypeOf selectedNode.Data Is GeocodeResourceItem Then
            For Each task As TaskInfo In WizardState.Current.ApplicationModel.WebPage.TaskInfos
                ' Tasks without a tag are already unconfigured, so there is nothing to clear.
                If String.IsNullOrEmpty(CStr(task.Tag)) Then
                    Continue For
                End If

                ' A task control is created for each task only to read its dependencies.
                Dim taskToCheck As ITask = task.CreateTaskControl()
                Dim dependentResourceItems As List(Of GISResourceItemDependency) = taskToCheck.GetGISResourceItemDependencies()
                Dim isDependent As Boolean = False
                For Each dependency As GISResourceItemDependency In dependentResourceItems
                    ' A dependency matches when its manager type is the geocode manager and its
                    ' ItemName equals the node text.
                    If dependency.ManagerType.Equals(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.GeocodeResourceManager)) AndAlso _
                       (selectedNode.Text.Equals(dependency.ItemName)) Then
                        isDependent = True
                        Exit For
                    End If
                Next

                If Not isDependent Then
                    Continue For
                End If

                ' The task has been dependent on the geocode resource that was
                ' removed. This means that the task will need to be configured before
                ' it is valid again by the user
                ' Clear the tagged information
                task.Tag = Nothing
            Next

            ' find what deleted item's index is in the geocode resources
            ' The position is looked up in the model's manager, since items that failed to
            ' initialize are in the manager but have no node in the tree.
            Dim resourceItemIndex As Integer = Me.WebSiteModel.WebPage.GeocodeResourceManager.ResourceItems.IndexOf(CType(selectedNode.Data, GeocodeResourceItem))

            ' remove it
            Me.RemoveGeocodeResourceFromModel(resourceItemIndex)

        Else
            ' Remove all selected tasks that depend on this geoprocessing service
            ' We need to invalidate the task and flag it as unconfigured
            ' if it depended on the deleted geoprocessing service

            ' Make sure that it is a geoprocessing resource
            If Not TypeOf selectedNode.Data Is GeoprocessingResourceItem Then
                ' Nodes that hold neither resource type are removed from the tree only.
                Return
            End If

            ' Watch the selected task list
            For Each task As TaskInfo In WizardState.Current.ApplicationModel.WebPage.TaskInfos
                Dim taskToCheck As ITask = task.CreateTaskControl()
                Dim dependentResourceItems As List(Of GISResourceItemDependency) = taskToCheck.GetGISResourceItemDependencies()
                Dim isDependent As Boolean = False
                For Each dependency As GISResourceItemDependency In dependentResourceItems
                    If dependency.ManagerType.Equals(GetType(ESRI.ArcGIS.ADF.Web.UI.WebControls.GeoprocessingResourceManager)) AndAlso _
                       (selectedNode.Text.Equals(dependency.ItemName)) Then
                        isDependent = True
                        Exit For
                    End If
                Next

                If Not isDependent Then
                    Continue For
                End If

                ' The task has been dependent on the geoprocessing resource that was
                ' removed. This means that the task will need to be configured before
                ' it is valid again by the user
                ' Clear the tagged information
                task.Tag = Nothing
            Next

            ' find what deleted item's index is in the geoprocessing resources
            ' Looked up in the model's manager, as for geocode.
            Dim resourceItemIndex As Integer = Me.WebSiteModel.WebPage.GeoprocessingResourceManager.ResourceItems.IndexOf(CType(selectedNode.Data, GeoprocessingResourceItem))

            ' remove it
            Me.RemoveGeoprocessingResourceFromModel(resourceItemIndex)
        End If
    End Sub

    Protected Sub btnConfigure_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' When the configure button is clicked
        ' remove the displayed task from tempsettings
        ' we do this so that different items aren't exposed randomly that live in tempSettings
        ' so we do a client side refresh every time by removing this.
        Me.TempSettings.Remove(Me.displayedTaskKey)
        ' Both keys are removed first, so if loading fails no earlier task is rebuilt on the next
        ' request.
        Me.TempSettings.Remove(Me.displayedTaskIDKey)

        Dim displayedNode As TreeViewPlusNode = SelectedTasks.SelectedNode
        ' Nothing is loaded for a folder, an empty tree or no selection.
        If Not (displayedNode Is Nothing OrElse SelectedTasks.Nodes.Count <= 0 OrElse displayedNode.Value.Equals(_folder)) Then

            ' Load the task control
            Dim nodeName As String = displayedNode.Text
            Dim locChain As String = String.Empty
            Dim tempParent As TreeViewPlusNode = TryCast(displayedNode.Parent, TreeViewPlusNode)
            Do While (Not tempParent Is Nothing)
                If (String.IsNullOrEmpty(locChain)) Then
                    locChain = tempParent.Text
                Else
                    locChain = tempParent.Text & "/" & locChain
                End If

                tempParent = TryCast(tempParent.Parent, TreeViewPlusNode)
            Loop

            ' Find the task to be configured
            ' And get the corresponding task control
            ' Create the task control under the same ID as the failed pre-config task
            Dim thisTaskInfo As TaskInfo = TryCast(displayedNode.Data, TaskInfo)

            If (Not (thisTaskInfo Is Nothing)) Then
                ' Save the task info as a temp setting
                Me.TempSettings(displayedTaskKey) = thisTaskInfo
                Me.TempSettings(displayedTaskIDKey) = thisTaskInfo.ID

                ' Show the task configurator
                Me.TryLoadAndShowTaskConfigurator(thisTaskInfo, True)
            End If
        End If

        ' reset the effect of previous Page.ClientScript.RegisterStartupScript call
        Dim taskBtnDisplayString As String = "true"
        If SelectedTasks.Nodes.Count = 0 Then
            taskBtnDisplayString = "false"
        End If

        ' Uses the same "TasksMsg" key as ShowSelectedTasks. A second registration in the same
        ' request is ignored.
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "TasksMsg", String.Format("showHideNoTasksSelectedMessage({0}, true);", taskBtnDisplayString), True)

    End Sub

    Protected Sub FinishEditNode(ByVal sender As Object, ByVal args As EventArgs)
        Dim btnEditPreviewNodeFinishCallback As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)
        ' The edited text comes from the client as the "editNodeValue" callback argument.
        Dim newValue As String = btnEditPreviewNodeFinishCallback.CallbackArguments("editNodeValue")

        Dim helper As New XmlHelper()
        If Not String.IsNullOrEmpty(newValue) Then
            ' Since & is a special character, a & sent from the browser gets modified to __amp__ for submission.
            ' Convert it back to its right representation here 
            newValue = newValue.Replace("__amp__", "&")

            ' The node Text keeps the encoded form and the tooltip shows the decoded one. An empty
            ' value is stored as is, leaving a blank caption.
            newValue = helper.Encode(newValue)

        End If

        Dim nodeToUpdate As TreeViewPlusNode = SelectedTasks.SelectedNode
        If Not nodeToUpdate Is Nothing Then
            ' The old caption is needed to find the model entry outside InProc, because Title
            ' changes below.
            Dim oldValue As String = nodeToUpdate.Text
            nodeToUpdate.Text = newValue
            nodeToUpdate.ToolTip = helper.Decode(newValue)

            ' update model as well
            Dim task As TaskInfo = TryCast(nodeToUpdate.Data, TaskInfo)
            If task Is Nothing Then

                ' A node without a TaskInfo is a folder. Its text is part of every task path under
                ' it, so the whole task list is rebuilt from the tree.
                Me.SaveTaskChangesToModel()
            Else
                ' Outside InProc, update the model
                If (Session.Mode <> SessionStateMode.InProc) Then
                    For Each taskInfoInModel As TaskInfo In Me.WebSiteModel.WebPage.TaskInfos
                        ' The match uses the old title, since the model still holds it.
                        If (String.Compare(taskInfoInModel.Name, task.Name) = 0 AndAlso String.Compare(taskInfoInModel.Path, task.Path) = 0 AndAlso String.Compare(taskInfoInModel.Title, oldValue) = 0) _
                        AndAlso (String.Compare(taskInfoInModel.Type, task.Type) = 0) Then
                            taskInfoInModel.Title = newValue
                            Exit For
                        End If
                    Next
                End If

                ' Update the StateManged model
                task.Title = newValue
            End If

            nodeToUpdate.Refresh()

            btnEditPreviewNodeFinishCallback.CallbackResults.CopyFrom(SelectedTasks.CallbackResults)
            btnEditPreviewNodeFinishCallback.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("g_selectedNodeName = ""{0}"";", newValue)))
        End If
    End Sub
    ''' <summary>
    ''' Safe to call with Nothing. Otherwise the node's Value must not be Nothing.
    ''' </summary>
    Private Function isFolderNode(ByVal node As TreeViewPlusNode) As Boolean
        Return (Not node Is Nothing) AndAlso (node.Value.CompareTo(_folder) = 0)
    End Function

    Private Function CreateNewNode(ByVal text As String, ByVal data As Object, ByVal dataSourceInfo As String, ByVal iconUrl As String) As TreeViewPlusNode
        ' Service nodes keep the resource item in Data and the resource name in Value.
        Dim newNode As New TreeViewPlusNode(text)
        newNode.ClickBehavior = TreeViewPlusNodeClickBehavior.Select
        newNode.ShowCheckBox = False
        'store resource info, in order to delete resources ( don't store a ResourceManager since it may not exist )
        newNode.Data = data
        'for node tool tip
        newNode.ToolTip = text
        newNode.Value = dataSourceInfo
        newNode.LegendExpandedImage = iconUrl
        newNode.LegendCollapsedImage = iconUrl
        Return newNode
    End Function

    Private Function IsNodeInCurrentNodes(ByVal newNodeInfo As ResourceInfo) As Boolean
        Dim nodeResourceItem As GISResourceItem
        For Each tempNode As TreeViewPlusNode In SelectedServicesTree.Nodes
            nodeResourceItem = TryCast(tempNode.Data, GISResourceItem)
            If Not nodeResourceItem Is Nothing AndAlso Not nodeResourceItem.Definition Is Nothing Then
                'make sure comparing same types
                If (newNodeInfo.Type = ESRI.ArcGIS.ADF.Web.DataSources.ResourceType.Geocode) = (TypeOf nodeResourceItem Is GeocodeResourceItem) Then
                    ''services need to be unique only under current node's directory
                    If String.Equals(newNodeInfo.ResourceDefinition, nodeResourceItem.Definition.ResourceDefinition) Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    Private Function GetIndexOfNode(ByVal node As TreeViewPlusNode) As Integer
        Dim nodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(node)
        Return FindNodeIndexInNodeCollection(node, nodeCollection)
    End Function

    Private Function FindNodeIndexInNodeCollection(ByVal node As TreeViewPlusNode, ByVal parentNodes As TreeViewPlusNodeCollection) As Integer
        Dim size As Integer = parentNodes.Count
        Dim i As Integer = 0
        Do While i < size
            Dim testNode As TreeViewPlusNode = parentNodes(i)
            ' Compares by reference and returns -1 when the node is not in the collection.
            If node Is testNode Then
                Return i
            End If
            i = i + 1
        Loop
        ' Did not find the node in the current node collection
        Return -1
    End Function

    Private Function GetParentNodeCollection(ByVal node As TreeViewPlusNode) As TreeViewPlusNodeCollection
        ' Nothing and root-level nodes both map to the tree's root collection.
        If node Is Nothing Then
            Return Me.SelectedTasks.Nodes
        End If

        Dim parentNode As TreeViewPlusNode = TryCast(node.Parent, TreeViewPlusNode)
        If parentNode Is Nothing Then
            Return Me.SelectedTasks.Nodes
        Else
            Return parentNode.Nodes()
        End If
    End Function

    ''' <summary>
    ''' Method to close the task configurator. This method is called when the config task modal popup panel is refreshed.
    ''' </summary>
    Private Sub ClearDisplayedTask()
        TempSettings.Remove(displayedTaskKey)
        TempSettings.Remove(displayedTaskIDKey)
        Me.visibleDialog.Value = "none"
        Dim taskName As String = If(SelectedTasks.SelectedNode Is Nothing, "", SelectedTasks.SelectedNode.Text)
        ' Registered through ScriptManager so it also runs after async postbacks. It also
        ' refreshes the folder IDs and the button state.
        ScriptManager.RegisterStartupScript(Me.Page, Me.Page.GetType(), "HideTaskConfigurator", String.Format("g_selectedNodeName = ""{0}"";{1};{2};HideTaskConfigurator();", taskName, Me.getJavaScriptToInitializeFolderIds(), Me.GetEnableDisableReArrangeSelectedTaskButtonsJavascript()), True)
    End Sub

    ''' <summary>
    ''' Rebuilds the selected tasks of the WebSiteModel from the 'Selected Tasks' tree (titles, folder paths and tagged information)
    ''' </summary>
    Private Sub SaveTaskChangesToModel()
        ' The model's task list is replaced by TaskInfos taken from node Data, in tree order.
        ' Empty folders are not kept.
        Dim tasks As New List(Of TaskInfo)
        ' Rebuild the selected tasks collection from the nodes in the selected tasks tree
        UpdateTasksFromTreeNodes(tasks, SelectedTasks.Nodes, String.Empty)
        WizardState.Current.ApplicationModel.WebPage.TaskInfos = tasks
    End Sub

    Private Function getDataSourceInfo(ByVal resourceNode As TreeViewPlusNode) As DataSourceInfo
        Dim parentNode As TreeViewPlusNode = TryCast(resourceNode.Parent, TreeViewPlusNode)
        If Not ((parentNode Is Nothing) OrElse (Not (TypeOf parentNode.Data Is DataSourceInfo))) Then
            Return TryCast(parentNode.Data, DataSourceInfo)
        Else
            Return getDataSourceInfo(parentNode)
        End If
    End Function

    ''' <summary>
    ''' Wires up the data source discovery events and sets the resource types it offers.
    ''' </summary>
    Private Sub WireUpDataSourceEvents()
        AddHandler Me.dataSourceDiscovery.DataSourceAdd, New Manager_Framework_DataSourceDiscovery.DataSource_OnAdd(AddressOf Me.dataSourceDiscovery_DataSourceAdd)
        AddHandler Me.dataSourceDiscovery.DataSourceRemove, New Manager_Framework_DataSourceDiscovery.DataSource_OnRemove(AddressOf Me.dataSourceDiscovery_DataSourceRemove)
        AddHandler Me.dataSourceDiscovery.ServicePicked, New Manager_Framework_DataSourceDiscovery.DataSource_OnServicePicked(AddressOf Me.dataSourceDiscovery_ServicePicked)
        AddHandler Me.dataSourceDiscovery.ServicePickCancelled, New Manager_Framework_DataSourceDiscovery.DataSource_OnServicePickCancelled(AddressOf Me.dataSourceDiscovery_ServicePickCancelled)
        ' Only geocode and geoprocessing services are offered, which matches the two branches in
        ' AddServiceToSelectedList.
        Me.dataSourceDiscovery.ResourceTypes = New ESRI.ArcGIS.ADF.Web.DataSources.ResourceType() {ESRI.ArcGIS.ADF.Web.DataSources.ResourceType.Geocode, ESRI.ArcGIS.ADF.Web.DataSources.ResourceType.Geoprocessing}

    End Sub

    Private Function GetADFControlsCollectionFromModel() As ControlCollection
        Dim adfPage As ADFWebPage = WizardState.Current.ApplicationModel.WebPage
        Return adfPage.GetADFControlsCollection()
    End Function

    Protected Sub ValidateTaskConfigurations(ByVal sender As Object, ByVal e As EventArgs)
        Dim btnValidateTaskConfigurations As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)
        Dim validationMessage As String = Nothing
        Dim validationResult As CallbackResult = Nothing

        If WebSiteModel.AreTaskConfigurationsValid(validationMessage) Then
            validationResult = CallbackResult.CreateJavaScript("TaskValidator.OnValidationSuccess();")
        Else
            ' The message is made safe before it is placed inside single quotes in the script.
            validationMessage = Utility.MakeStringJavascriptSafe(validationMessage)
            validationResult = CallbackResult.CreateJavaScript(String.Format("TaskValidator.OnValidationFailure(document, '{0}');", validationMessage))
        End If

        btnValidateTaskConfigurations.CallbackResults.Add(validationResult)
    End Sub

#End Region

#Region "Rearrange folder and task nodes"
    Private Sub MoveNodeUp(ByVal selectedNode As TreeViewPlusNode)
        If selectedNode Is Nothing Then
            Return
        End If

        Dim indexOfNode As Integer = GetIndexOfNode(selectedNode)
        ' The first node, or a node not found, stays where it is.
        If indexOfNode <= 0 Then
            Return
        End If

        Dim nodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(selectedNode)
        ' Remove and insert, then reselect, so the moved node stays selected.
        nodeCollection.RemoveAt(indexOfNode)
        nodeCollection.Insert(indexOfNode - 1, selectedNode)
        SelectedTasks.SelectedNode = selectedNode
    End Sub

    Private Sub MoveNodeDown(ByVal selectedNode As TreeViewPlusNode)
        If selectedNode Is Nothing Then
            Return
        End If

        Dim indexOfNode As Integer = GetIndexOfNode(selectedNode)
        Dim nodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(selectedNode)
        ' The last node, or a node not found, stays where it is.
        If indexOfNode <= -1 OrElse indexOfNode >= nodeCollection.Count - 1 Then
            Return
        End If

        nodeCollection.RemoveAt(indexOfNode)
        nodeCollection.Insert(indexOfNode + 1, selectedNode)
        SelectedTasks.SelectedNode = selectedNode
    End Sub

    ''' <summary>
    ''' Takes the node out of its folder and places it right after its nearest folder ancestor. Root
    ''' [F[a,b], c] with b moved left becomes [F[a], b, c].
    ''' </summary>
    Private Sub MoveNodeLeft(ByVal selectedNode As TreeViewPlusNode)
        If selectedNode Is Nothing Then
            Return
        End If

        Dim closestParentFolder As TreeViewPlusNode = FindNearestParentFolder(selectedNode, False)
        If closestParentFolder Is Nothing Then
            Return
        End If

        Dim indexOfNode As Integer = GetIndexOfNode(selectedNode)
        Dim nodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(selectedNode)
        Dim closestParentFolderIndex As Integer = GetIndexOfNode(closestParentFolder)
        Dim closestParentFolderNodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(closestParentFolder)

        nodeCollection.Remove(selectedNode)
        If closestParentFolderNodeCollection.Count = closestParentFolderIndex Then
            closestParentFolderNodeCollection.Add(selectedNode)
        Else
            closestParentFolderNodeCollection.Insert(closestParentFolderIndex + 1, selectedNode)
        End If

        SelectedTasks.SelectedNode = selectedNode
    End Sub

    ''' <summary>
    ''' Appends the node at the end of the next folder among its later siblings, skipping tasks in
    ''' between. [a, b, F[x]] with a moved right becomes [b, F[x, a]].
    ''' </summary>
    Private Sub MoveNodeRight(ByVal selectedNode As TreeViewPlusNode)
        If selectedNode Is Nothing Then
            Return
        End If

        Dim closestFolderSibling As TreeViewPlusNode = FindNearestFolderSiblingAfter(selectedNode)
        If closestFolderSibling Is Nothing Then
            Return
        End If

        Dim nodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(selectedNode)
        nodeCollection.Remove(selectedNode)
        closestFolderSibling.Nodes.Add(selectedNode)
        closestFolderSibling.Expanded = True
        SelectedTasks.SelectedNode = selectedNode
    End Sub

    ''' <summary>
    ''' Only later siblings are searched, so earlier folders are never targets.
    ''' </summary>
    Private Function FindNearestFolderSiblingAfter(ByVal selectedNode As TreeViewPlusNode) As TreeViewPlusNode
        Dim indexOfNode As Integer = GetIndexOfNode(selectedNode)
        Dim parentNodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(selectedNode)
        Dim index As Integer = indexOfNode + 1

        Do While index < parentNodeCollection.Count
            If isFolderNode(parentNodeCollection(index)) Then
                Return parentNodeCollection(index)
            End If
            index = index + 1
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' A selected folder gets the new folder as its last child. Otherwise the new folder is added
    ''' after the nearest ancestor folder, in that folder's collection, or at the root when there is
    ''' none. A task inside root folder F yields a new root folder after F. A Nothing selection also
    ''' adds at the root.
    ''' </summary>
    Private Sub AddFolder(ByVal selectedNode As TreeViewPlusNode)
        Dim nodeCollection As TreeViewPlusNodeCollection = Nothing
        Dim parentFolderNode As TreeViewPlusNode = Nothing
        ' The caption comes from a resource, so repeated adds give sibling folders with the same
        ' text. These merge when the tree is rebuilt from task paths.
        Dim folderNode As TreeViewPlusNode = CreateFolderNode(Resources.ManagerResources.NewFolder)
        folderNode.Expanded = False
        If isFolderNode(selectedNode) Then
            parentFolderNode = selectedNode
            parentFolderNode.Nodes.Add(folderNode)
            parentFolderNode.Expanded = True
        Else
            parentFolderNode = FindNearestParentFolder(selectedNode, False)
            nodeCollection = GetParentNodeCollection(parentFolderNode)
            nodeCollection.Add(folderNode)
        End If

        SelectedTasks.SelectedNode = folderNode
    End Sub

    ''' <summary>
    ''' The folder is removed with all its contents. SaveTaskChangesToModel, run after every
    ''' rearrangement, then drops those tasks from the model.
    ''' </summary>
    Private Sub DeleteFolder(ByVal selectedNode As TreeViewPlusNode)
        If selectedNode Is Nothing OrElse Not isFolderNode(selectedNode) Then
            Return
        End If

        Dim nodeCollection As TreeViewPlusNodeCollection = GetParentNodeCollection(selectedNode)
        Dim indexOfNode As Integer = GetIndexOfNode(selectedNode)
        Dim parentOfNode As TreeViewPlusNode = TryCast(selectedNode.Parent, TreeViewPlusNode)
        nodeCollection.Remove(selectedNode)
        ' Selection moves to the previous sibling, or to the first remaining node in the same
        ' collection, or else to the parent folder.
        If indexOfNode > 0 Then ' Node was not the first one - set the new selected node to the 
            'node one up the list
            SelectedTasks.SelectedNode = nodeCollection(indexOfNode - 1)
        ElseIf indexOfNode = 0 AndAlso nodeCollection.Count > 0 Then ' Node was the first child of the root, try to set the new selected node to be the
            'new first child of the root
            SelectedTasks.SelectedNode = nodeCollection(0)
        ElseIf SelectedTasks.Nodes.Count = 0 Then
            SelectedTasks.SelectedNode = Nothing
        Else
            SelectedTasks.SelectedNode = parentOfNode
        End If
    End Sub

    Protected Sub ReArrangeSelectedTask(ByVal sender As Object, ByVal e As EventArgs)
        ' An empty tree still allows "addFolder" with no selection. Every other action needs a
        ' selected node.
        Dim empty As Boolean = IsTreeEmpty()
        Dim selectedNode As TreeViewPlusNode = If(empty, Nothing, SelectedTasks.SelectedNode)
        If selectedNode Is Nothing AndAlso Not empty Then
            Return
        End If

        Dim btnReArrangeSelectedTasks As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)
        Dim reArrangeSelectedTaskType As String = btnReArrangeSelectedTasks.CallbackArguments("reArrangeSelectedTaskType")

        Select Case reArrangeSelectedTaskType
            Case "moveUp"
                MoveNodeUp(SelectedTasks.SelectedNode)
            Case "moveDown"
                MoveNodeDown(SelectedTasks.SelectedNode)
            Case "moveLeft"
                MoveNodeLeft(SelectedTasks.SelectedNode)
            Case "moveRight"
                MoveNodeRight(SelectedTasks.SelectedNode)
            Case "addFolder"
                AddFolder(selectedNode)
                ' The new folder's NodeID is sent so the client can add it to its folder list.
                btnReArrangeSelectedTasks.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("folderNodeAdded('{0}');", SelectedTasks.SelectedNode.NodeID)))
            Case "deleteFolder"
                ' The NodeID is read before DeleteFolder changes the selection.
                btnReArrangeSelectedTasks.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("folderNodeRemoved('{0}');", SelectedTasks.SelectedNode.NodeID)))
                DeleteFolder(SelectedTasks.SelectedNode)
        End Select

        SelectedTasks.Refresh()
        ' Every rearrangement rewrites the model's task list from the tree, so task order and
        ' paths follow the new positions.
        SaveTaskChangesToModel()
        btnReArrangeSelectedTasks.CallbackResults.CopyFrom(SelectedTasks.CallbackResults)

        Dim hasTask As String = "true"
        If SelectedTasks.Nodes.Count = 0 Then
            hasTask = "false"
        End If

        Dim selectedNodeIsTask As Boolean = SelectedTasks.SelectedNode IsNot Nothing AndAlso Not isFolderNode(SelectedTasks.SelectedNode)
        Dim selectedNodeName As String = If(SelectedTasks.SelectedNode Is Nothing, "", SelectedTasks.SelectedNode.Text)

        btnReArrangeSelectedTasks.CallbackResults.Add(CallbackResult.CreateJavaScript( _
            String.Format("g_selectedNodeName = ""{0}"";showHideNoTasksSelectedMessage({1}, {2});{3};", selectedNodeName, hasTask, selectedNodeIsTask.ToString().ToLower(), GetEnableDisableReArrangeSelectedTaskButtonsJavascript())))
    End Sub

    ''' <summary>
    ''' Returns True only when the model has no tasks and no root folder has children. A root
    ''' holding a single empty folder and no tasks counts as empty.
    ''' </summary>
    Private Function IsTreeEmpty() As Boolean
        Dim result As Boolean = True
        For Each node As TreeViewPlusNode In SelectedTasks.Nodes
            If isFolderNode(node) AndAlso (node.Nodes.Count > 0) Then
                result = False
                Exit For
            End If
        Next

        Return If(WebSiteModel.WebPage.TaskInfos.Count = 0, result, False)
    End Function
#End Region

    Private ReadOnly Property btnEditDoubleClick() As String
        Get
            ' The ClientID is placed inside single quotes as the second argument of StartEdit.
            Return String.Format("StartEdit(this,'{0}');", btnEditPreviewNodeFinishCallback.ClientID)

        End Get
    End Property

    Private ReadOnly Property btnSelectCallbackString() As String
        Get
            ' Fires btnAddTask's client onclick, which starts the add-task callback.
            Return String.Format("document.getElementById('{0}').onclick();", btnAddTask.ClientID)
        End Get
    End Property

    Private ReadOnly Property WebSiteModel() As ADFWebApplication
        Get
            Return WizardState.Current.ApplicationModel
        End Get
    End Property

#Region "ApplicationBuilderWizardStepBase overrides"
    'this property provides a unique identifier for this Class that inherits from ApplicationBuilderWizardStepBase.apps
    Public Overrides ReadOnly Property WizardStepID() As String
        Get
            ' This value identifies the step within the wizard.
            Return "SelectTasksStep"
        End Get
    End Property

    ''' <summary>
    ''' Prepare screen for user. 
    ''' </summary>
    ''' <param name="model">The original .ascx file does perform validations and modifications based on the information gathered 
    '''  in previous ascx pages. For example, Logos present in older version is NOT present in newer version. Extent information
    '''  is different on different pages, LayerGroup information is not read in again. In case of Identify ascx file, the clickBuffer value</param> 
    ''' <remarks>Model is populated from the selections recorded on this page and the code reads those selections into variables which
    ''' are then physically RE-assigned to where they should go in the website when and  object is created </remarks>
    Public Overrides Sub LoadFromModel(ByVal model As ADFWebApplication)
        ' Display the current list of available and selected tasks
        Me.ShowAvailableTasks()
        Me.ShowSelectedTasks()
        ' Edit mode initializes the map resources. Each failure is logged, and the other items
        ' still load.
        If WizardState.Current.WizardMode = WizardMode.EditSite Then ' reset view     
            ' Parse through the tasks and initialize their resource managers
            For Each mapResourceManager As MapResourceManager In model.WebPage.MapResourceManagers
                If (Not mapResourceManager Is Nothing) Then
                    For Each item As MapResourceItem In mapResourceManager.ResourceItems
                        Try
                            item.InitializeResource()
                            If item.FailedToInitialize = False Then
                            Else
                                Dim failureMsg As String = "MapResource failed to initialize" & vbCrLf & item.InitializationFailure.Message & vbCrLf & item.InitializationFailure.StackTrace
                                System.Console.WriteLine(failureMsg)
                                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", failureMsg)

                            End If
                        Catch ex As Exception
                            Dim failureMsg As String = "MapResource failed to initialize" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace
                            System.Console.WriteLine(failureMsg)
                            System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", failureMsg)
                        End Try
                    Next
                End If

            Next
        End If
        ' The Geocode Resources have alrready been initialized, but it is necessary to create resource objects
        ' at this point for the view to settup properly
        Dim locatorCount As Integer = model.WebPage.GeocodeResourceManager.ResourceItems.Count
        Dim gpCount As Integer = model.WebPage.GeoprocessingResourceManager.ResourceItems.Count

        ' The service tree and this page's managers are rebuilt from the model on every load.
        SelectedServicesTree.Nodes.Clear()
        ' Parse all GeocodeResources added and create node for them
        GeocodeResourceManager.ResourceItems.Clear()
        For locCnt As Integer = 0 To locatorCount - 1
            Dim resourceToAdd As GeocodeResourceItem = model.WebPage.GeocodeResourceManager.ResourceItems(locCnt)
            Try
                GeocodeResourceManager.ResourceItems.Add(resourceToAdd)
                GeocodeResourceManager.CreateResource(resourceToAdd)
                resourceToAdd.InitializeResource()
                ' An item that fails to initialize stays in the page manager but gets no tree
                ' node.
                If resourceToAdd.FailedToInitialize = False Then
                    'invokes the DataSourceDiscovery's InitializeResource code

                    ' BUGBUG - This is a temporary hack to prevent Bing Maps from interfering by
                    '          renaming to Virtual Earth.  When Bing Maps ships as the name change, remain 
                    '          back as the standard Bing Maps

                    Dim nodeName As String = resourceToAdd.Name
                    ' Only the caption changes. The node Value and the item keep the original
                    ' name.
                    If nodeName.Contains(MicrosoftVirtualEarth) Then
                        nodeName = nodeName.Replace(MicrosoftVirtualEarth, MicrosoftBingMaps)
                    End If

                    'passing the resource item's Name as datasourceinfo to node.
                    Dim newNode As TreeViewPlusNode = CreateNewNode(nodeName, resourceToAdd, resourceToAdd.Name, "../../../Framework/images/ServiceTypes/GeocodeServer.gif")
                    SelectedServicesTree.Nodes.Add(newNode)
                Else
                    System.Console.WriteLine("Geocode Resource failed to init" + resourceToAdd.Name)
                    System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", "Geocode Resource failed to init")
                End If

            Catch ex As Exception
                System.Console.WriteLine("Geocode Resource failed to init" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", "Failed to init resource" & ex.Message & vbCrLf & ex.StackTrace, System.Diagnostics.EventLogEntryType.Warning)
            End Try
        Next


        ' Parse all GeoprocessingResources added and create node for them
        GeoprocessingResourceManager.ResourceItems.Clear()
        For gpCnt As Integer = 0 To gpCount - 1
            Dim resourceToAdd As GeoprocessingResourceItem = model.WebPage.GeoprocessingResourceManager.ResourceItems(gpCnt)
            Try
                GeoprocessingResourceManager.ResourceItems.Add(resourceToAdd)
                GeoprocessingResourceManager.CreateResource(resourceToAdd)
                resourceToAdd.InitializeResource()
                If resourceToAdd.FailedToInitialize = False Then
                    'invokes the DataSourceDiscovery's InitializeResource code

                    'passing the resource item's Name as datasourceinfo to node.
                    Dim nodeName As String = resourceToAdd.Name
                    Dim newNode As TreeViewPlusNode = CreateNewNode(nodeName, resourceToAdd, resourceToAdd.Name, "../../../Framework/images/ServiceTypes/GPServer.gif")
                    SelectedServicesTree.Nodes.Add(newNode)
                Else
                    System.Console.WriteLine("GP Resource failed to init" + resourceToAdd.Name)
                    System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", "GP Resource failed to init")
                End If
            Catch ex As Exception
                System.Console.WriteLine("GP Resource failed to init" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", "Failed to init resource" & ex.Message & vbCrLf & ex.StackTrace, System.Diagnostics.EventLogEntryType.Warning)
            End Try
        Next
    End Sub
    Protected Sub SupportingServiceSelected(ByVal sender As Object, ByVal args As ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlusNodeEventArgs)
        Dim tree As TreeViewPlus = TryCast(sender, TreeViewPlus)
        If tree Is Nothing Then
            Return
        End If
        Dim node As TreeViewPlusNode = tree.SelectedNode

        If node Is Nothing Then
            Return
        End If

        If Not TypeOf node.Data Is GeocodeResourceItem Then
            tree.CallbackResults.Add(CallbackResult.CreateJavaScript("HideGeocodeServiceDetails();"))
            Return
        End If

        Dim geocodeItem As GeocodeResourceItem = CType(node.Data, GeocodeResourceItem)
        Dim usesDefaultSetting As Boolean = False
        ' Default settings are stored as both scores negative and ShowAllCandidates False.
        If (geocodeItem.MinCandidateScore < 0 AndAlso geocodeItem.MinMatchScore < 0) _
            AndAlso Not geocodeItem.ShowAllCandidates Then
            usesDefaultSetting = True
        End If

        Dim useDefaultCharValue As String = If(usesDefaultSetting = True, "true", "false")
        Dim showAllCharValue As String = If(geocodeItem.ShowAllCandidates = True, "true", "false")
        ' A negative score is sent as an empty string. MinCandidateScore -1 with MinMatchScore 80
        ' gives "ShowGeocodeServiceDetails(false, '', '80', false);".
        Dim minCandidateScore As String = If(geocodeItem.MinCandidateScore >= 0, geocodeItem.MinCandidateScore.ToString(), "")
        Dim minMatchScore As String = If(geocodeItem.MinMatchScore >= 0, geocodeItem.MinMatchScore.ToString(), "")

        Dim script As String = String.Format("ShowGeocodeServiceDetails({0}, '{1}', '{2}', {3});", useDefaultCharValue, minCandidateScore, minMatchScore, showAllCharValue)
        tree.CallbackResults.Add(CallbackResult.CreateJavaScript(script))
    End Sub

    ''' <summary>
    ''' ASP.NET AJAX page methods must be Public Shared. The parameter is not read.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function HasLocalArcGISConnections(ByVal randomNumber As String) As Boolean
        Return WizardState.Current.HasArcGISLocalDatasources()
    End Function

#End Region

#Region "Geocode Resource Settings"

    Protected Sub SetGeocodeServiceMinCandidateScore(ByVal sender As Object, ByVal e As EventArgs)
        Dim btnSetGeocodeServiceMinCandidateScore As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)
        Dim minCandidateScore As String = btnSetGeocodeServiceMinCandidateScore.CallbackArguments("minCandidateScore")
        Dim numericMinCandidateScore As Integer = -1

        ' Non-numeric or empty input raises an alert. Values 0 to 100 inclusive are accepted, so
        ' "100" is saved and "101" or "-5" is rejected.
        If (String.IsNullOrEmpty(minCandidateScore) OrElse (Not Integer.TryParse(minCandidateScore, numericMinCandidateScore))) Then
            btnSetGeocodeServiceMinCandidateScore.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceMinCandidateScoreInvalidInput)))
        ElseIf (numericMinCandidateScore < 0 OrElse numericMinCandidateScore > 100) Then
            btnSetGeocodeServiceMinCandidateScore.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceMinMatchScoreOutOfRange & ": " & Resources.ManagerResources.GeocodeServiceMinCandidateScoreRange)))
        Else
            Dim errorMsg As String = Nothing
            ' Only the candidate score is passed. The Nothing values leave the other settings as
            ' they are. No alert appears when no geocode node is selected, because errorMsg stays
            ' empty.
            If (Me.SetGeocodeServiceProperties(minCandidateScore, Nothing, Nothing, False, errorMsg) = False) Then
                If (Not String.IsNullOrEmpty(errorMsg)) Then
                    btnSetGeocodeServiceMinCandidateScore.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceMinCandidateSaveFailed)))
                End If
            End If
        End If

    End Sub

    Protected Sub SetGeocodeServiceMinMatchScore(ByVal sender As Object, ByVal e As EventArgs)
        Dim btnSetGeocodeServiceMinMatchScore As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)
        Dim minMatchScore As String = btnSetGeocodeServiceMinMatchScore.CallbackArguments("minMatchScore")
        Dim numericMinMatchScore As Integer = -1

        If (String.IsNullOrEmpty(minMatchScore) OrElse (Not Integer.TryParse(minMatchScore, numericMinMatchScore))) Then
            btnSetGeocodeServiceMinMatchScore.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceMinMatchScoreInvalidInput)))
        ElseIf (numericMinMatchScore < 0 OrElse numericMinMatchScore > 100) Then
            btnSetGeocodeServiceMinMatchScore.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceMinMatchScoreOutOfRange & ": " & Resources.ManagerResources.GeocodeServiceMinMatchScoreRange)))
        Else
            Dim errorMsg As String = Nothing
            If (Me.SetGeocodeServiceProperties(Nothing, minMatchScore, Nothing, False, errorMsg) = False) Then
                If (Not String.IsNullOrEmpty(errorMsg)) Then
                    btnSetGeocodeServiceMinMatchScore.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceMinMatchScoreSaveFailed)))
                End If
            End If
        End If
    End Sub

    Protected Sub SetGeocodeServiceShowAllCandidates(ByVal sender As Object, ByVal e As EventArgs)
        Dim btnSetGeocodeServiceShowAllCandidates As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)
        Dim showAllCandidates As String = btnSetGeocodeServiceShowAllCandidates.CallbackArguments("showAllCandidates")

        If (String.IsNullOrEmpty(showAllCandidates)) Then
            btnSetGeocodeServiceShowAllCandidates.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceShowAllCandidatesInvalidInput)))
        Else
            Dim showAllCandidatesBoolean As Boolean = False
            ' Boolean.TryParse accepts "true" and "false" in any letter case.
            If (Not Boolean.TryParse(showAllCandidates, showAllCandidatesBoolean)) Then
                btnSetGeocodeServiceShowAllCandidates.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceShowAllCandidatesOutOfRange)))
            Else
                Dim errorMsg As String = Nothing
                If (Me.SetGeocodeServiceProperties(Nothing, Nothing, showAllCandidates, False, errorMsg) = False) Then
                    If (Not String.IsNullOrEmpty(errorMsg)) Then
                        btnSetGeocodeServiceShowAllCandidates.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceShowAllCandidatesSaveFailed)))
                    End If
                End If
            End If
        End If
    End Sub

    Protected Sub ResetGeocodeServiceProperties(ByVal sender As Object, ByVal e As EventArgs)
        Dim btnResetGeocodeServiceSettings As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)

        Dim errorMsg As String = Nothing
        If (Me.SetGeocodeServiceProperties(Nothing, Nothing, Nothing, True, errorMsg) = False) Then
            If (Not String.IsNullOrEmpty(errorMsg)) Then
                btnResetGeocodeServiceSettings.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("alert('{0}');", Resources.ManagerResources.GeocodeServiceSettingsResetFailed)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Arguments that are Nothing or empty leave their setting unchanged. reset sets -1, -1 and
    ''' False, which SupportingServiceSelected reads as default settings. Returns False with an
    ''' empty errorMsg when nothing applies, so callers show no alert.
    ''' </summary>
    Private Function SetGeocodeServiceProperties(ByVal minCandidateScore As String, _
                                                 ByVal minMatchScore As String, _
                                                 ByVal showAllCandidates As String, _
                                                 ByVal reset As Boolean, _
                                                 ByRef errorMsg As String) As Boolean


        Try
            errorMsg = String.Empty

            Dim selectedNode As TreeViewPlusNode = Me.SelectedServicesTree.SelectedNode
            Dim geocodeResourceInSelectedNode As Integer = -1
            If (selectedNode Is Nothing OrElse (Not TypeOf selectedNode.Data Is GeocodeResourceItem)) Then
                Return False            'geocode service is not selected
            End If

            Dim geocodeResource As GeocodeResourceItem = CType(selectedNode.Data, GeocodeResourceItem)
            ' The index is taken from the model's manager and used for both managers, so they must
            ' hold the item at the same position.
            geocodeResourceInSelectedNode = Me.WebSiteModel.WebPage.GeocodeResourceManager.ResourceItems.IndexOf(geocodeResource)
            If (geocodeResourceInSelectedNode < 0 OrElse (geocodeResourceInSelectedNode >= Me.GeocodeResourceManager.ResourceItems.Count)) Then
                Return False
            End If

            If reset Then
                geocodeResource.MinCandidateScore = -1
                geocodeResource.MinMatchScore = -1
                geocodeResource.ShowAllCandidates = False
            Else
                If Not String.IsNullOrEmpty(minCandidateScore) Then
                    ' The string was already checked by the caller. Any parse exception is caught
                    ' below and returned as errorMsg.
                    geocodeResource.MinCandidateScore = Integer.Parse(minCandidateScore)
                End If

                If Not String.IsNullOrEmpty(minMatchScore) Then
                    geocodeResource.MinMatchScore = Integer.Parse(minMatchScore)
                End If

                If Not String.IsNullOrEmpty(showAllCandidates) Then
                    geocodeResource.ShowAllCandidates = Boolean.Parse(showAllCandidates)
                End If
            End If
            ' The item is written back at the same index in both managers.
            Me.GeocodeResourceManager.ResourceItems(geocodeResourceInSelectedNode) = geocodeResource
            Me.WebSiteModel.WebPage.GeocodeResourceManager.ResourceItems(geocodeResourceInSelectedNode) = geocodeResource

            Return True
        Catch ex As Exception
            errorMsg = ex.Message
        End Try

        Return False
    End Function

#End Region


End Class
