' Hosts a ServicesBrowser inside a dialog panel and passes its events on to the page, so callers
' deal with one user control. CreateChildControls builds the browser from the stored data source
' list and copies this control's filter properties onto it, so those properties must be set before
' child controls are created. The add and remove handlers write the change to the server
' connection configuration under impersonation, and only then raise the event again. The list
' reset handler returns the stored list. On full postbacks OnPreRender emits a startup script that
' gives client code the modal extender and browser client IDs.
Imports ESRI.ArcGIS.ADF.Web.DataSources
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF.Connection.Web
Imports ESRI.ArcGIS.ADF.Connection
Imports ESRI.ArcGIS.ADF.Web
Imports ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer

Public Class Manager_Framework_DataSourceDiscovery
    Inherits System.Web.UI.UserControl

    Protected ScriptManagerProxy1 As System.Web.UI.ScriptManagerProxy
    Protected DataSourceDiscoveryDialog As System.Web.UI.WebControls.Panel
    Protected btnLaunchDatasourceModalPopup As System.Web.UI.WebControls.Button
    Protected LaunchDatasourceModalPopupExtender As AjaxControlToolkit.ModalPopupExtender

    ''' <summary>
    ''' A new browser is created on every CreateChildControls call. OnPreRender reads its ClientID,
    ''' so child controls must exist before prerender.
    ''' </summary>
    Private sb As ServicesBrowser = Nothing
#Region "Events"
    Public Delegate Sub DataSource_OnAdd(ByVal sender As CompositeControl, ByVal dsi As DataSourceInfo)
    Public Delegate Sub DataSource_OnRemove(ByVal sender As CompositeControl, ByVal dsi As DataSourceInfo)
    Public Delegate Sub DataSource_OnServicePicked(ByVal sender As CompositeControl, ByVal resourceInfo As ResourceInfo, ByVal resourceName As String, ByVal dataSourceInfo As DataSourceInfo)
    Public Delegate Sub DataSource_OnServicePickCancelled(ByVal sender As CompositeControl, ByVal args As EventArgs)
    Public Delegate Sub DataSource_OnFilterServices(ByVal sender As CompositeControl, ByRef root As TreeViewPlusNode)
#End Region

#Region "Event Declarations"
    Public Event DataSourceAdd As DataSource_OnAdd
    Public Event DataSourceRemove As DataSource_OnRemove
    Public Event ServicePicked As DataSource_OnServicePicked
    Public Event ServicePickCancelled As DataSource_OnServicePickCancelled
    Public Event FilterServices As DataSource_OnFilterServices
#End Region

#Region "Properties"
    Private _ArcGISServerOnly As Boolean = False
    Private _ArcGISServerInternetOnly As Boolean = False
    Private _Include_OGC_WMS_DataSources As Boolean = True
    ''' <summary>
    ''' These are the default resource types handed to the browser. A caller can replace the whole
    ''' array through ResourceTypes.
    ''' </summary>
    Private _ResourceTypes() As ResourceType = {CType(0, ResourceType), CType(1, ResourceType), CType(2, ResourceType)}
    ''' <summary>
    ''' The default dialog title comes from the manager resource strings and can be overridden
    ''' through TitleText.
    ''' </summary>
    Private _titleText As String = Resources.ManagerResources.AvailableServicesPrompt

    ''' <summary>
    ''' Indicates whether only services from ArcGIS server is allowed or others(such as arcims) likes this. 
    ''' </summary>
    Public Property ArcGISServerOnly() As Boolean
        Get
            Return _ArcGISServerOnly
        End Get
        Set(ByVal value As Boolean)
            _ArcGISServerOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether only ArcGIS.com services are allowed.
    ''' </summary>
    Public Property ArcGISServerInternetOnly() As Boolean
        Get
            Return _ArcGISServerInternetOnly
        End Get
        Set(ByVal value As Boolean)
            _ArcGISServerInternetOnly = value
        End Set
    End Property

    Public Property Include_OGC_WMS_DataSources() As Boolean
        Get
            Return _Include_OGC_WMS_DataSources
        End Get
        Set(ByVal value As Boolean)
            _Include_OGC_WMS_DataSources = value
        End Set
    End Property

    ''' <summary>
    ''' Describes what resource types are allowed to be selected.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property ResourceTypes() As ResourceType()
        Get
            Return _ResourceTypes
        End Get
        Set(ByVal value As ResourceType())
            _ResourceTypes = value
        End Set
    End Property

    Public Property TitleText() As String
        Get
            Return _titleText
        End Get
        Set(ByVal value As String)
            _titleText = value
        End Set
    End Property
#End Region

    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()

        ' Clearing first stops a repeated CreateChildControls call from leaving a second browser
        ' with the same ID in the panel.
        DataSourceDiscoveryDialog.Controls.Clear()

        sb = New ServicesBrowser

        ' The browser starts from the persisted list, the same list that the add, remove and reset
        ' handlers write or read.
        sb.DataSources = ServerConnectionInfoConfiguration.GetDataSources()

        sb.ArcGISServerOnly = ArcGISServerOnly
        sb.ArcGISServerInternetOnly = ArcGISServerInternetOnly
        sb.Include_OGC_WMS_DataSources = Include_OGC_WMS_DataSources
        sb.ResourceTypes = ResourceTypes
        sb.TitleText = TitleText

        ' A fixed ID keeps the browser's ClientID stable across requests, and the startup script
        ' depends on that ID.
        sb.ID = "ServicesBrowser"

        ' Hook up to control's events.
        AddHandler sb.DataSourceAdd, AddressOf OnControlDataSourceAdd
        AddHandler sb.DataSourceRemove, AddressOf OnControlDataSourceRemove
        AddHandler sb.ServicePickCancelled, AddressOf OnControlServicePickCancelled
        AddHandler sb.ServicePicked, AddressOf OnControlServicePicked
        AddHandler sb.FilterServices, AddressOf OnFilterServices
        AddHandler sb.DataSourceListReset, AddressOf OnDataSourceListReset

        DataSourceDiscoveryDialog.Controls.Add(sb)
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        MyBase.OnPreRender(e)

        ' The script is registered only outside asynchronous postbacks, so the client variables
        ' are set on a full page load and are not reassigned by each partial update.
        If Not System.Web.UI.ScriptManager.GetCurrent(Page).IsInAsyncPostBack Then
            Dim startUp As String = _
                String.Format("ModalExtenderID = '{0}';" & _
                                    vbCrLf & _
                                        "                                        ServicesBrowserID = '{1}';", LaunchDatasourceModalPopupExtender.ClientID, _
                                            sb.ClientID)
            System.Web.UI.ScriptManager.RegisterStartupScript(Me, _
                                                              Me.GetType(), "_startup", startUp, True)
        End If

    End Sub

    Private Sub OnFilterServices(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByRef root As ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlusNode)
        ' Because root is passed ByRef, a page handler may replace the tree root, and the browser
        ' then receives that replacement.
        RaiseEvent FilterServices(sender, root)
    End Sub

    Private Sub OnControlServicePicked(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal resourceInfo As ESRI.ArcGIS.ADF.Web.DataSources.ResourceInfo, ByVal resourceName As String, ByVal dataSourceInfo As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo)
        RaiseEvent ServicePicked(sender, resourceInfo, resourceName, dataSourceInfo)
    End Sub

    Private Sub OnControlServicePickCancelled(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal args As System.EventArgs)
        ' The incoming args are dropped, and subscribers always receive EventArgs.Empty.
        RaiseEvent ServicePickCancelled(sender, EventArgs.Empty)
    End Sub

    Private Sub OnControlDataSourceRemove(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal dsi As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo)
        ' RemoveDataSource runs under impersonation. The Finally block undoes it even if the call
        ' throws, and in that case DataSourceRemove is not raised.
        Dim wvi As WindowsVistaImpersonation = New WindowsVistaImpersonation()

        wvi.Impersonate()

        Try
            ServerConnectionInfoConfiguration.RemoveDataSource(dsi)
        Finally
            wvi.UndoImpersonation()
        End Try

        ' This is raised only after the stored list has changed, so subscribers that read the
        ' configuration again see the removal.
        RaiseEvent DataSourceRemove(sender, dsi)
    End Sub

    Private Sub OnControlDataSourceAdd(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, ByVal dsi As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfo)
        ' This uses the same impersonation pattern as the remove handler. If AddNewDataSource
        ' throws, DataSourceAdd is not raised.
        Dim wvi As WindowsVistaImpersonation = New WindowsVistaImpersonation()

        wvi.Impersonate()

        Try
            ServerConnectionInfoConfiguration.AddNewDataSource(dsi)
        Finally
            wvi.UndoImpersonation()
        End Try

        ' Subscribers are notified only after the new data source has been persisted.
        RaiseEvent DataSourceAdd(sender, dsi)
    End Sub

    Private Sub OnDataSourceListReset(ByVal sender As ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, <System.Runtime.InteropServices.OutAttribute()> ByRef args As ESRI.ArcGIS.ADF.Web.DataSources.DataSourceInfoCollection)
        ' Returns the list of stored datasources.
        ' This event is raised when an operation
        ' changes the stored list and the control
        ' wants to reset its local state.
        args = ServerConnectionInfoConfiguration.GetDataSources()
    End Sub

End Class
