Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
Public Class modules_applications_webapplicationwizard_aspx
    Inherits Global.Applications_WebApplicationWizard
    Implements System.Web.IHttpHandler

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Modules/Applications/WebApplicationWizard.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Modules/Applications/WebApplicationWizard.aspx"
            dependencies(1) = "~/Modules/Applications/WebApplicationWizard.aspx.cs"
            __fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlTitle
        Dim ctrl As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Web Application Wizard"))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlHead1() As System.Web.UI.HtmlControls.HtmlHead
        Dim ctrl As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
        Head1 = ctrl
        ctrl.ID = "Head1"
        Dim title As System.Web.UI.HtmlControls.HtmlTitle = __BuildControl__control2()
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(title)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    <script language=""javascript"" src=""javascript/ApplicationBuilderWizard.js"" type=""text/javascript""></script>                    " & vbCrLf))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control4() As System.Web.UI.ScriptReference
        Dim ctrl As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
        ctrl.Path = "~/Modules/Applications/javascript/ApplicationBuilderWizard.js"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As System.Web.UI.ScriptReference
        Dim ctrl As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
        ctrl.Path = "~/Modules/Applications/javascript/json.js"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control3(ByVal __ctrl As System.Web.UI.ScriptReferenceCollection)
        Dim wizardScript As System.Web.UI.ScriptReference = __BuildControl__control4()
        __ctrl.Add(wizardScript)
        Dim jsonScript As System.Web.UI.ScriptReference = __BuildControl__control5()
        __ctrl.Add(jsonScript)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlScriptManager1() As System.Web.UI.ScriptManager
        Dim ctrl As System.Web.UI.ScriptManager = New System.Web.UI.ScriptManager()
        ScriptManager1 = ctrl
        ctrl.ID = "ScriptManager1"
        ctrl.EnablePageMethods = True
        __BuildControl__control3(ctrl.Scripts)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnFinishWizardCallbackButton() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnFinishWizardCallbackButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnFinishWizardCallbackButton"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none")
        ctrl.CallbackArgumentsJavaScript = "'opensite='+ApplicationBuilderWizard.LaunchApplicationInNewWindow+'&website='+ApplicationBuilderWizard.WebSite.toJSONString()+'&templateDir='+ApplicationBuilderWizard.TemplateDirectoryPath"
        AddHandler ctrl.Clicked, AddressOf Me.FinishWizard
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnCancelWizardCallbackButton() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnCancelWizardCallbackButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnCancelWizardCallbackButton"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf Me.CancelWizard
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblNewWebSiteHeader() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        lblNewWebSiteHeader = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblNewWebSiteHeader"
        ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WizardStepApplicationCaption"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        Dim headerLabel As System.Web.UI.WebControls.Label = __BuildControllblNewWebSiteHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlNewWebSiteTabPanel() As AjaxControlToolkit.TabPanel
        Dim ctrl As AjaxControlToolkit.TabPanel = New AjaxControlToolkit.TabPanel()
        NewWebSiteTabPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.HeaderTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control6))
        ctrl.ID = "NewWebSiteTabPanel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblLayersHeader() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        lblLayersHeader = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblLayersHeader"
        ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WizardStepLayersCaption"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control7(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        Dim headerLabel As System.Web.UI.WebControls.Label = __BuildControllblLayersHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlLayersTabPanel() As AjaxControlToolkit.TabPanel
        Dim ctrl As AjaxControlToolkit.TabPanel = New AjaxControlToolkit.TabPanel()
        LayersTabPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.HeaderTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control7))
        ctrl.ID = "LayersTabPanel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblTasksHeader() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        lblTasksHeader = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblTasksHeader"
        ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WizardStepTasksCaption"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        Dim headerLabel As System.Web.UI.WebControls.Label = __BuildControllblTasksHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksTabPanel() As AjaxControlToolkit.TabPanel
        Dim ctrl As AjaxControlToolkit.TabPanel = New AjaxControlToolkit.TabPanel()
        TasksTabPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.HeaderTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control8))
        ctrl.ID = "TasksTabPanel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblMapElementsHeader() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        lblMapElementsHeader = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblMapElementsHeader"
        ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WizardStepMapElementsCaption"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control9(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        Dim headerLabel As System.Web.UI.WebControls.Label = __BuildControllblMapElementsHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlMapElementsTabPanel() As AjaxControlToolkit.TabPanel
        Dim ctrl As AjaxControlToolkit.TabPanel = New AjaxControlToolkit.TabPanel()
        MapElementsTabPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.HeaderTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control9))
        ctrl.ID = "MapElementsTabPanel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblPagePropertiesHeader() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        lblPagePropertiesHeader = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPagePropertiesHeader"
        ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WizardStepPagePropertiesCaption"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        Dim headerLabel As System.Web.UI.WebControls.Label = __BuildControllblPagePropertiesHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlPagePropertiesTabPanel() As AjaxControlToolkit.TabPanel
        Dim ctrl As AjaxControlToolkit.TabPanel = New AjaxControlToolkit.TabPanel()
        PagePropertiesTabPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.HeaderTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control10))
        ctrl.ID = "PagePropertiesTabPanel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblLocalServersHeader() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        lblLocalServersHeader = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblLocalServersHeader"
        ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WizardStepLocalServersCaption"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        Dim headerLabel As System.Web.UI.WebControls.Label = __BuildControllblLocalServersHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlLocalServersTabPanel() As AjaxControlToolkit.TabPanel
        Dim ctrl As AjaxControlToolkit.TabPanel = New AjaxControlToolkit.TabPanel()
        LocalServersTabPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.HeaderTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control11))
        ctrl.ID = "LocalServersTabPanel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblSummaryHeader() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        lblSummaryHeader = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblSummaryHeader"
        ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WizardStepSummaryCaption"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control12(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
        Dim headerLabel As System.Web.UI.WebControls.Label = __BuildControllblSummaryHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSummaryTabPanel() As AjaxControlToolkit.TabPanel
        Dim ctrl As AjaxControlToolkit.TabPanel = New AjaxControlToolkit.TabPanel()
        SummaryTabPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.HeaderTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control12))
        ctrl.ID = "SummaryTabPanel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTabContainer() As AjaxControlToolkit.TabContainer
        Dim ctrl As AjaxControlToolkit.TabContainer = New AjaxControlToolkit.TabContainer()
        TabContainer = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "TabContainer"
        ctrl.CssClass = "wizardtab_xp"
        ctrl.OnClientActiveTabChanged = "ApplicationBuilderWizard.OnTabClick"
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("                    " & vbCrLf & "            "))
        Dim newWebSitePanel As AjaxControlToolkit.TabPanel = __BuildControlNewWebSiteTabPanel()
        parser.AddParsedSubObject(newWebSitePanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            "))
        Dim layersPanel As AjaxControlToolkit.TabPanel = __BuildControlLayersTabPanel()
        parser.AddParsedSubObject(layersPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            "))
        Dim tasksPanel As AjaxControlToolkit.TabPanel = __BuildControlTasksTabPanel()
        parser.AddParsedSubObject(tasksPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            "))
        Dim mapElementsPanel As AjaxControlToolkit.TabPanel = __BuildControlMapElementsTabPanel()
        parser.AddParsedSubObject(mapElementsPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            "))
        Dim pagePropertiesPanel As AjaxControlToolkit.TabPanel = __BuildControlPagePropertiesTabPanel()
        parser.AddParsedSubObject(pagePropertiesPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("            " & vbCrLf & "            "))
        Dim localServersPanel As AjaxControlToolkit.TabPanel = __BuildControlLocalServersTabPanel()
        parser.AddParsedSubObject(localServersPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("              " & vbCrLf & "            "))
        Dim summaryPanel As AjaxControlToolkit.TabPanel = __BuildControlSummaryTabPanel()
        parser.AddParsedSubObject(summaryPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
        Dim ctrl As System.Web.UI.HtmlControls.HtmlForm = New System.Web.UI.HtmlControls.HtmlForm()
        form1 = ctrl
        ctrl.ID = "form1"
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("     " & vbCrLf & "    "))
        Dim scriptManager As System.Web.UI.ScriptManager = __BuildControlScriptManager1()
        parser.AddParsedSubObject(scriptManager)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("    " & vbCrLf & "    "))
        Dim finishButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnFinishWizardCallbackButton()
        parser.AddParsedSubObject(finishButton)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    "))
        Dim cancelButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnCancelWizardCallbackButton()
        parser.AddParsedSubObject(cancelButton)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("     " & vbCrLf & "    <div id=""TabsPanel"" style=""padding-left:15px; padding-right: 10px"">" & vbCrLf & "        "))
        Dim tabs As AjaxControlToolkit.TabContainer = __BuildControlTabContainer()
        parser.AddParsedSubObject(tabs)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(17640, 1018, True))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As modules_applications_webapplicationwizard_aspx)
        __ctrl.EnableEventValidation = False
        __ctrl.Theme = "SiteBuilder"
        Me.InitializeCulture()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        Dim head As System.Web.UI.HtmlControls.HtmlHead = __BuildControlHead1()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body onload=""OnWizardLoad()"">" & vbCrLf & "    "))
        Dim form As System.Web.UI.HtmlControls.HtmlForm = __BuildControlform1()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        MyBase.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        MyBase.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1616737105
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
