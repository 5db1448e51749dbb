Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF.ArcIMS
Imports System.Web.Script.Serialization
Imports ESRI.ArcGIS.ADF.Connection.AGS.Discovery
Imports ESRI.ArcGIS.Server.WebControls
Imports ESRI.ArcGIS.Manager.FrameworkUtility
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls
Imports ESRI.ArcGIS.Manager.FrameworkServices
Imports ESRI.ArcGIS.Manager.ManagerFramework
Imports ESRI.ArcGIS.Manager.FrameworkControls
Partial Class [Default]
    Inherits System.Web.UI.Page

#Region "Page Level Declarations"

    ''' <summary>
    ''' Index of the accordion pane to select.
    ''' </summary>
    ''' <remarks></remarks>
    Private _accordionIndex As Integer = 0

    ''' <summary>
    ''' Holds the location of the image for the logo icon.
    ''' </summary>
    ''' <remarks></remarks>
    Private _LogoImageUrl As String

#End Region

#Region "Properties"
    ''' <summary>
    '''  Contains the application help topics serialized in JSON format.
    ''' </summary>
    ''' <value>JSON serialized string</value>
    ''' <remarks></remarks>
    Protected ApplicationHelpTopicsSerializedAsJSONString As String

    ''' <summary>
    ''' Contains the modules visible to the
    ''' loggedin user serialized in JSON format.
    '''  </summary>
    '''  <remarks></remarks>
    Protected ModulesSerializedAsJSONString As String

    ''' <summary>
    ''' Represents the location of the help file.
    ''' </summary>
    ''' <value> string </value>
    ''' <remarks>This property is accssed using Java Script </remarks>
    Protected ReadOnly Property HelpFileLocation() As String
        Get
            Return Utility.GetHelpFileLocation()
        End Get
    End Property

    ''' <summary>
    ''' Holds the location of the image chosen by the user for the logo icon.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Property LogoImageUrl() As String
        Get
            Return _LogoImageUrl
        End Get
        Set(ByVal Value As String)
            _LogoImageUrl = Value
        End Set
    End Property

    ''' <summary>
    ''' Represents the id of the current selected module.
    ''' </summary>
    ''' <value>string</value>
    ''' <remarks>This property is accssed using Java Script </remarks>
    Protected ReadOnly Property SelectedModuleId() As String
        Get
            ' The page value has the form "moduleId:rest". For example, "Services:List" yields
            ' "Services". Without a colon, or with no value, the result is "Home".
            ' SetSelectedAccordionPane parses the same value the same way, so keep the two in
            ' step.
            Dim currPage As String = TryCast(Session("CurrentPageBeingViewed"), String)
            'Default to the application Home topic
            Dim moduleId As String = "Home"

            If Not String.IsNullOrEmpty(currPage) Then
                Dim colonIndex As Integer = currPage.IndexOf(":"c)
                If colonIndex > -1 Then
                    moduleId = currPage.Substring(0, colonIndex)
                End If
            End If
            Return moduleId
        End Get
    End Property

    Private Property SelectedAcordionIndex As Integer
        Get
            Return _accordionIndex
        End Get
        Set(ByVal value As Integer)
            _accordionIndex = value
        End Set
    End Property
#End Region

#Region "Page Event Handlers"
    ''' <summary>
    ''' Handles the event where the page is loaded.
    ''' </summary>
    ''' <param name="sender">caller of the method</param>
    ''' <param name="e">arguments to the method</param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Everything here runs only on the first full GET. Postbacks, callbacks and partial async
        ' postbacks skip it, so panes, help menus and startup scripts are built once per initial
        ' request.
        If IsPostBack = False AndAlso Page.IsCallback = False _
            AndAlso ScriptManager1.IsInAsyncPostBack = False Then

            'check whether we need to run any version migrations.
            Dim currentMigrationStatus As MigrationStatus = MigrationManager.GetMigrationStatus()

            ' The migration runs before any module or help data is read.
            If currentMigrationStatus = MigrationStatus.NotCompleted Then
                MigrationManager.PerformMigration()
            End If

            'get the modules available for the user's current role.
            Dim userModules As List(Of IManagerModule) = ManagerApplication.GetModulesForUser()

            'get the application level help topics.
            Dim applHelpTopics As List(Of IHelpTopic) = ManagerApplication.GetManagerApplicationHelpTopics()
            ' The index computed here assumes the panes are added below in the same order as
            ' userModules, one pane per module.
            SetSelectedAccordionPane(userModules)

            'iterate through the modules and add the pane based on the 
            'manager module object
            For Each managerModule As IManagerModule In userModules
                AddManagerModuleInAccordionPane(managerModule)
            Next

            SerializeModuleInformationAsJSONString(userModules)

            SerializeApplicationHelpTopicsAsJSONString(applHelpTopics)

            'add the startup script to the page
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "CallPngFix", String.Format("pngFix(""{0}"");ManagerApplication.BaseURL='{1}';", Page.ResolveUrl("~/Framework/images/blank.gif"), Request.ApplicationPath), True)

            LoadHelpTopicsSection(userModules, applHelpTopics)

            'add the webcontrol to display the server online/offline status
            ' as well as the socket connection status.
            AddServerStatusControl()

            LogoImageUrl = AppSettings.LogoImageUrl

            ' This shows the server's clock in the full date, short time pattern of the current
            ' culture.
            lblDateTime.Text = DateTime.Now.ToString("f")
            AboutHelpLink.Text = String.Format("{0} {1}", If(AppSettings.IsArcIMSWebManager, Resources.ManagerResources.ArcIMSVersion, Resources.ManagerResources.ServerVersion), Utility.GetADFVersion())
            'set the links for the about dialog.
            ResourceCenterLink.Text = If(AppSettings.IsArcIMSWebManager, Resources.ManagerResources.ArcIMSResourceCenter, Resources.ManagerResources.ServerResourceCenter)
            ResourceCenterLink.NavigateUrl = AppSettings.ResourceCenterUrl
            ContactLink.NavigateUrl = AppSettings.ContactUsLink

            ' This must run after the JSON serialization and after LogoImageUrl is set, because
            ' the startup script reads those fields when it is built.
            WriteOutStartupScript()

            ' Make sure we have initialized the status. Checking the frequently checked
            ' values of SOM Status which are retrieved from the session for SOM 'is online' status and 
            ' using GetServer Info for 'is offline'  status.This function checks for GetServerInfo
            ' while GetSOMStatus checks the socket.
            Dim somServerStatus As ISOMServerStatus = SOMStatusProviderFactory.GetSOMStatus()
            ' StoreServerInfoForDisconnectedSOM runs for every status except Disconnected. It is
            ' skipped when there is no status at all.
            If somServerStatus IsNot Nothing AndAlso somServerStatus.Status <> SOMServerStatusEnum.Disconnected Then
                SOMStatusProviderFactory.StoreServerInfoForDisconnectedSOM()
            End If
        End If
    End Sub

    Private Sub WriteOutStartupScript()
        Dim appTitle As String = TryCast(HttpContext.GetGlobalResourceObject("ManagerResources", AppSettings.ApplicationTitleResourceID), String)
        ' The two JSON strings go in unquoted as script literals. The help file location, module
        ' id and logo URL go in as single-quoted strings.
        Dim startupScript As String = String.Format( _
                    "ManagerApplication.LoadConfiguration({1}, {2}, '{3}', '{4}', '{5}');" & _
                    "Sys.Application.add_init(ManagerApplication.OnPageLoad);", _
                    appTitle, ModulesSerializedAsJSONString, ApplicationHelpTopicsSerializedAsJSONString, HelpFileLocation, SelectedModuleId, LogoImageUrl)
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "startup", startupScript, True)
        ' The title is set through Head1, as Mono puts the theme's stylesheet link before the
        ' title control.
        Head1.Title = appTitle
    End Sub

    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()
        ' The message display is appended after the base child controls, so it sits last in the
        ' page's control collection.
        Controls.Add(New ClientSideMessageDisplay())
    End Sub

    ''' <summary>
    ''' Add the SOM status indicator and socket connection status 
    '''   Include a javascript function to poll the server
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddServerStatusControl()
        ' This control is not supposed to be displayed for 
        ' ArcIMS so do not display it and return.
        If AppSettings.IsArcIMSWebManager Then
            ' For ArcIMS the panel is hidden and no status or polling script is registered, so
            ' those client variables are never set.
            ServerStatusPanel.Visible = False
            Return
        End If

        ' Set ARcGIS server name label
        Dim ArcGISServerName As String = TryCast(Session("ArcGISServer"), String)
        ' When no server name is in the session, the label keeps its markup text.
        If Not String.IsNullOrEmpty(ArcGISServerName) Then
            lblServer.Text = ArcGISServerName.ToLower
        End If

        ' Make sure we have initialized the status. Checking the frequently checked
        ' values of SOM Status which are retrieved from the session for SOM 'is online' status and 
        ' using GetServer Info for 'is offline'  status.
        Dim somServerStatus As ISOMServerStatus = SOMStatusProviderFactory.GetSOMStatus()
        ' Only Connected counts as online here. The poll callback treats every status except
        ' Disconnected as online.
        Dim SOMIsOnline As Boolean = somServerStatus IsNot Nothing AndAlso somServerStatus.Status = SOMServerStatusEnum.Connected
        Dim isOnlineAsString As String = "false"
        Dim startTime As String = String.Empty 'javascript function has a check for online/offline/starttime
        Dim serverStatusText As String = Resources.ManagerResources.Offline


        If Not SOMIsOnline Then
            'Set to be offline and blank for the starttime
        Else
            ' Both parts are formatted with the current culture.
            startTime = String.Format("{0} {1}", _
            somServerStatus.StartTime.ToString("d"), _
            somServerStatus.StartTime.ToString("t"))
            serverStatusText = Resources.ManagerResources.Online
            isOnlineAsString = "true"
        End If

        ' Set Polling parameters including enable/disable and polling interval.
        ' Only enable polling if somStatusPollInterval is >= 0
        Dim somStatusPollInterval As Integer = AppSettings.SOMStatusPollInterval
        ' A negative interval disables polling. Zero or more enables it. The interval is written
        ' to the client either way, so -1 gives "false" and -1.
        Dim isSOMStatusPollingEnabled As String = If(somStatusPollInterval < 0, "false", "true")
        Dim SOMStatusPollScript As String = String.Format( _
            "            " & vbCr & vbLf & _
            "                            ManagerApplication.IsSOMStatusPollingEnabled = {0};                            " & vbCr & vbLf & _
            "                            ManagerApplication.SOMStatusPollInterval = {1};", _
            isSOMStatusPollingEnabled, somStatusPollInterval)
        ' ScriptManager keeps only the first script registered under a given type and key, so each
        ' key here must stay distinct.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SOMStatusPollerScript", SOMStatusPollScript, True)

        'Initalize the labels for SOM Online/Offline and startTime
        Dim SOMStatusStartupScript As String = String.Format(vbCr & vbLf & _
            "                            ManagerApplication.SetSOMServerStatus('{0}');" & vbCr & vbLf & _
            "                            ManagerApplication.SetSOMStartTime('{1}');" & vbCr & vbLf & _
            "                            ManagerApplication.IsSOMOnline = {2};                               " & vbCr & vbLf & _
            "                                                    ", _
            serverStatusText, startTime, isOnlineAsString)
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "SOMStatusStartupScript", SOMStatusStartupScript, True)

    End Sub

    ''' <summary>
    ''' Adds the modules to the accordion control as accordion panes.
    ''' </summary>
    ''' <param name="module"></param>
    ''' <remarks></remarks>
    Private Sub AddManagerModuleInAccordionPane(ByVal [module] As IManagerModule)
        Dim accordionPane As New AjaxControlToolkit.AccordionPane
        ' The pane takes the module ID as its control ID, so module IDs must be unique within the
        ' accordion.
        accordionPane.ID = [module].ID
        accordionPane.Header = New AccordionPaneHeaderTemplate([module])
        accordionPane.Content = New AccordionPaneContentTemplate([module])
        MenuAccordion.Panes.Add(accordionPane)
    End Sub

    ''' <summary>
    ''' Selects the accordion pane of the module of the page currently being viewed.
    ''' </summary>
    ''' <param name="userModules">modules visible to the loggedin user</param>
    ''' <remarks></remarks>
    Private Sub SetSelectedAccordionPane(ByVal userModules As List(Of IManagerModule))
        Dim currPage As String = TryCast(Session("CurrentPageBeingViewed"), String)

        If Not String.IsNullOrEmpty(currPage) Then
            Dim colonIndex As Integer = currPage.IndexOf(":"c)
            If colonIndex > -1 Then
                Dim moduleId As String = currPage.Substring(0, colonIndex)
                ' Counting starts at 1, so the first module maps to pane index 1 and index 0 is
                ' left for a pane not built from userModules. For example, with modules A, B and C
                ' and a current page of "B:List", the index ends at 2. If no module ID matches,
                ' the loop runs out and the index becomes userModules.Count + 1. With no page
                ' recorded, or no colon in it, the index stays 0.
                SelectedAcordionIndex = 1
                For Each userModule As IManagerModule In userModules
                    ' This comparison is case-sensitive, so the module ID in the page value must
                    ' match the module's ID exactly.
                    If String.Compare(userModule.ID, moduleId) = 0 Then
                        Exit For
                    End If
                    SelectedAcordionIndex += 1
                Next
            End If
        End If
        MenuAccordion.SelectedIndex = SelectedAcordionIndex
    End Sub

#End Region

#Region "GenerateHelpText for a given module"

    Private Sub SerializeApplicationHelpTopicsAsJSONString(ByVal helpTopics As List(Of IHelpTopic))
        Dim jss As New JavaScriptSerializer()
        ApplicationHelpTopicsSerializedAsJSONString = jss.Serialize(helpTopics)
    End Sub


    ''' <summary>
    ''' Serialize the module information in JSON format which is later used
    ''' by the client side script.
    ''' </summary>
    ''' <param name="ManagerModules">collection of objects of type 
    ''' <see cref="IManagerModule">IManagerModule</see></param>
    ''' <remarks></remarks>
    Private Sub SerializeModuleInformationAsJSONString(ByVal ManagerModules As List(Of IManagerModule))
        Dim jss As New JavaScriptSerializer()
        ModulesSerializedAsJSONString = jss.Serialize(ManagerModules)
    End Sub

    ''' <summary>
    ''' Generates a collection of div elements, each containing a list of
    ''' links to the help topics for  a given module. The div elements are
    ''' added as children to the HelpTopicsSection control.
    ''' </summary>
    ''' <param name="moduleId">string representing the module id for which
    ''' help topics are being processed</param>
    ''' <param name="helpTopics">List of Help Topics<see cref="IHelpTopic">IHelpTopic</see> for a given module.</param>
    ''' <remarks></remarks>
    Private Function GenerateHelpTopicsForModule(ByVal moduleId As String, ByVal helpTopics As List(Of IHelpTopic)) As HtmlGenericControl
        Dim navMenuContainer As New HtmlGenericControl("div")
        ' The application menu uses "Home", giving "HelpTopics_Module_Home". A module whose ID is
        ' "Home" would produce the same element ID.
        navMenuContainer.ID = String.Format("HelpTopics_Module_{0}", moduleId)
        Dim navMenu As New HtmlTable()
        navMenu.CellPadding = 3
        navMenu.CellSpacing = 3
        navMenuContainer.Controls.Add(navMenu)

        For Each helpTopic As IHelpTopic In helpTopics

            ' Hidden topics get no row. The contents link below is always added, so a module whose
            ' topics are all hidden still gets a container with just that link.
            If (helpTopic.Visible = False) Then
                Continue For
            End If

            Dim row As New HtmlTableRow()
            navMenu.Rows.Add(row)

            Dim cell As New HtmlTableCell()
            row.Cells.Add(cell)

            ' The onclick handler set below shows the topic, closes the help and returns false, so
            ' the link itself does not navigate.
            Dim topicLink As New HyperLink()

            With topicLink
                Dim helpTooltip As String
                helpTooltip = helpTopic.DisplayText
                .ToolTip = helpTooltip
                .Text = helpTooltip
            End With

            ''hide the help when the help link is clicked
            topicLink.Attributes("onclick") = String.Format("ManagerApplication._showHelpTopic('{0}');ManagerApplication.HideHelp();return false;", helpTopic.HelpLinkUrl)
            cell.Controls.Add(topicLink)
        Next

        'generate the help table of contents link, show help table of contents on clicking.
        Dim rowToc As New HtmlTableRow()
        navMenu.Rows.Add(rowToc)

        Dim cellToc As New HtmlTableCell()
        rowToc.Cells.Add(cellToc)

        Dim linkToC As New HyperLink()

        With linkToC
            Dim tooltip As String
            tooltip = Resources.ManagerResources.HelpContents
            .ToolTip = tooltip
            .Text = tooltip
        End With

        ' Calling _showHelpTopic with no topic is used to open the help table of contents.
        linkToC.Attributes("onclick") = "ManagerApplication._showHelpTopic();"
        cellToc.Controls.Add(linkToC)

        Return navMenuContainer
    End Function

    Private Sub LoadHelpTopicsSection(ByVal modules As List(Of IManagerModule), ByVal applHelpTopics As List(Of IHelpTopic))
        Dim navMenuContainer As HtmlGenericControl = GenerateHelpTopicsForModule("Home", applHelpTopics)
        HelpTopicsSection.Controls.Add(navMenuContainer)
        For Each item As IManagerModule In modules
            ' Modules with no help topic list, or an empty one, get no help container.
            If item.HelpTopics Is Nothing OrElse item.HelpTopics.Count <= 0 Then
                Continue For
            End If
            navMenuContainer = GenerateHelpTopicsForModule(item.ID, item.HelpTopics)
            HelpTopicsSection.Controls.Add(navMenuContainer)
        Next
    End Sub
#End Region

#Region "SOM Status Polling Call Back"
    ''' <summary>
    ''' SOM Status Polling Call back function
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' If the socket does not exist, then good chance that the server is ' offline'.
    ''' 
    ''' </remarks>
    Protected Sub PollSOMForStatus(ByVal sender As Object, ByVal e As EventArgs)
        Dim ssRunning As ISOMServerStatus = Nothing
        Try
            ssRunning = SOMStatusProviderFactory.GetSOMStatus()
        Catch
            'do nothing status will be set to offline
        End Try

        Dim somServerStatusValue, somServerStatusText, somStartTime As String
        somServerStatusValue = String.Empty
        somServerStatusText = String.Empty
        somStartTime = String.Empty
        ' A Nothing status covers both an exception swallowed above and a provider that returned
        ' no status. Both are reported as offline with a blank start time.
        If ssRunning Is Nothing OrElse ssRunning.Status = SOMServerStatusEnum.Disconnected Then
            somServerStatusValue = "false"
            somServerStatusText = Resources.ManagerResources.Offline
            somStartTime = String.Empty

        Else
            somServerStatusValue = "true"
            somServerStatusText = Resources.ManagerResources.Online
            ' This uses the default DateTime format, while the initial page load uses the short
            ' date followed by the short time.
            somStartTime = ssRunning.StartTime.ToString()
        End If

        Dim callBackScript As String = String.Format("ManagerApplication.On_SOMStatusMessageRecieved({0},'{1}','{2}');", somServerStatusValue, somServerStatusText, somStartTime)
        ' The sender must be a CallbackButton. Any other sender makes TryCast return Nothing, and
        ' the Add call throws.
        TryCast(sender, CallbackButton).CallbackResults.Add(New CallbackResult(Nothing, Nothing, "javascript", callBackScript))
    End Sub
#End Region

End Class
