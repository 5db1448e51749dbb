Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    Public Class modules_applications_wizard_selecttasksstep_aspx
        Inherits Global.Modules_Applications_Wizard_SelectTasksStep
        Implements System.Web.IHttpHandler

        Private Shared __initialized As Boolean

        Private Shared __stringResource As Object

        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Modules/Applications/Wizard/SelectTasksStep.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(3) As String
                dependencies(0) = "~/Modules/Applications/Wizard/SelectTasksStep.aspx"
                dependencies(1) = "~/Modules/Applications/Wizard/SelectTasksStep.aspx.vb"
                dependencies(2) = "~/Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx"
                dependencies(3) = "~/Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx.vb"
                __fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlTitle() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Select Tasks"))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlHead() As HtmlHead
            Dim ctrl As New HtmlHead("head")
            Dim titleCtrl As HtmlTitle = Me.__BuildControlTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(titleCtrl)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    <script type=""text/javascript"" src=""../javascript/SelectTasksStep.js""></script>       " & vbCrLf))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlScriptManager1() As ScriptManager
            Dim ctrl As New ScriptManager()
            Me.ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            ctrl.AsyncPostBackTimeout = 7500
            ctrl.EnablePageMethods = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLaunchTaskPanelPopup() As Button
            Dim ctrl As New Button()
            Me.btnLaunchTaskPanelPopup = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLaunchTaskPanelPopup"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLaunchAvailableTasksPanel() As Button
            Dim ctrl As New Button()
            Me.btnLaunchAvailableTasksPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLaunchAvailableTasksPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLaunchConfirmDelete() As Button
            Dim ctrl As New Button()
            Me.btnLaunchConfirmDelete = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLaunchConfirmDelete"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLaunchConfirmDeleteFolder() As Button
            Dim ctrl As New Button()
            Me.btnLaunchConfirmDeleteFolder = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLaunchConfirmDeleteFolder"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblTaskTitle() As Label
            Dim ctrl As New Label()
            Me.lblTaskTitle = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblTaskTitle"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "TaskConfigurationPrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlpnlTaskConfigurator() As Panel
            Dim ctrl As New Panel()
            Me.pnlTaskConfigurator = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlTaskConfigurator"
            ctrl.BackColor = System.Drawing.Color.White
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltaskConfigurationPanel() As Panel
            Dim ctrl As New Panel()
            Me.taskConfigurationPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "taskConfigurationPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none;background-color: White")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""taskConfigurationLayout"" cellpadding=""10"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow"">" & vbCrLf & "                    "))
            Dim lblTaskTitleCtrl As Label = Me.__BuildControllblTaskTitle()
            parser.AddParsedSubObject(lblTaskTitleCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim pnlTaskConfiguratorCtrl As Panel = Me.__BuildControlpnlTaskConfigurator()
            parser.AddParsedSubObject(pnlTaskConfiguratorCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>                " & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlTaskPanelPopupExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As New AjaxControlToolkit.ModalPopupExtender()
            Me.TaskPanelPopupExtender = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "TaskPanelPopupExtender"
            ctrl.BackgroundCssClass = "modalBackClass"
            CType(ctrl, ExtenderControl).TargetControlID = "btnLaunchTaskPanelPopup"
            ctrl.X = 0
            ctrl.Y = 0
            ctrl.PopupControlID = "taskConfigurationPanel"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldataSourceDiscovery() As framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx
            Dim ctrl As New framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx()
            Me.dataSourceDiscovery = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "dataSourceDiscovery"
            ctrl.Include_OGC_WMS_DataSources = False
            ctrl.ArcGISServerOnly = False
            CType(ctrl, IAttributeAccessor).SetAttribute("ExplorerWidth", "241px")
            CType(ctrl, IAttributeAccessor).SetAttribute("ExplorerHeight", "238px")
            CType(ctrl, IAttributeAccessor).SetAttribute("ServiceDetailsWidth", "350px")
            CType(ctrl, IAttributeAccessor).SetAttribute("ServiceDetailsHeight", "275px")
            CType(ctrl, IAttributeAccessor).SetAttribute("DoubleClickJavascript", "document.getElementById('btnAddSelectedService').onclick();")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblTasksPrompt() As Label
            Dim ctrl As New Label()
            Me.lblTasksPrompt = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblTasksPrompt"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "SelectTasksLabel4"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlAvailableTasks() As ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus()
            Me.AvailableTasks = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "AvailableTasks"
            CType(ctrl, WebControl).BackColor = System.Drawing.Color.White
            Dim font As FontInfo = CType(ctrl, WebControl).Font
            Dim fontNames(0) As String
            fontNames(0) = "Verdana"
            font.Names = fontNames
            CType(ctrl, WebControl).Font.Size = New FontUnit(New Unit(8.0R, UnitType.Point))
            CType(ctrl, WebControl).ForeColor = System.Drawing.Color.Black
            CType(ctrl, WebControl).Height = New Unit(238.0R, UnitType.Pixel)
            CType(ctrl, WebControl).Width = New Unit(241.0R, UnitType.Pixel)
            CType(ctrl, WebControl).BorderColor = System.Drawing.Color.FromArgb(224, 224, 224)
            CType(ctrl, WebControl).BorderStyle = BorderStyle.Solid
            CType(ctrl, WebControl).BorderWidth = New Unit(1.0R, UnitType.Pixel)
            CType(ctrl, Control).EnableViewState = False
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl).UseDefaultWebResources = True
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "overflow: auto")
            AddHandler ctrl.NodeSelected, AddressOf Me.AvailableTasks_NodeSelected
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnAvailableTasksOk() As Button
            Dim ctrl As New Button()
            Me.btnAvailableTasksOk = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnAvailableTasksOk"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Ok"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnAvailableTasksCancel() As Button
            Dim ctrl As New Button()
            Me.btnAvailableTasksCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnAvailableTasksCancel"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Cancel"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlAvailableTasksPanel() As Panel
            Dim ctrl As New Panel()
            Me.AvailableTasksPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "AvailableTasksPanel"
            ctrl.BackColor = System.Drawing.Color.White
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.DefaultButton = "btnAvailableTasksOk"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""AvailableTasksLayout"" cellpadding=""10"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow"">" & vbCrLf & "                    "))
            Dim lblTasksPromptCtrl As Label = Me.__BuildControllblTasksPrompt()
            parser.AddParsedSubObject(lblTasksPromptCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(37940, 366, True))
            Dim availableTasksCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus = Me.__BuildControlAvailableTasks()
            parser.AddParsedSubObject(availableTasksCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(38306, 258, True))
            Dim btnAvailableTasksOkCtrl As Button = Me.__BuildControlbtnAvailableTasksOk()
            parser.AddParsedSubObject(btnAvailableTasksOkCtrl)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                    "))
            Dim btnAvailableTasksCancelCtrl As Button = Me.__BuildControlbtnAvailableTasksCancel()
            parser.AddParsedSubObject(btnAvailableTasksCancelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLaunchAvailableTasksModalPopupExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As New AjaxControlToolkit.ModalPopupExtender()
            Me.LaunchAvailableTasksModalPopupExtender = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "LaunchAvailableTasksModalPopupExtender"
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.CancelControlID = "btnAvailableTasksCancel"
            ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
            ctrl.OkControlID = "btnAvailableTasksOk"
            ctrl.OnOkScript = "AvailableTasks_OnPicked();"
            ctrl.X = 20
            ctrl.Y = 30
            CType(ctrl, ExtenderControl).TargetControlID = "btnLaunchAvailableTasksPanel"
            ctrl.PopupControlID = "AvailableTasksPanel"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblContents() As Label
            Dim ctrl As New Label()
            Me.lblContents = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblContents"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "SelectedServices"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlImage1() As Image
            Dim ctrl As New Image()
            Me.Image1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image1"
            ctrl.ImageUrl = "~/Modules/Applications/images/add-supp-service.gif"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlcmdAddService() As HyperLink
            Dim ctrl As New HyperLink()
            Me.cmdAddService = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cmdAddService"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Add"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlImage9() As Image
            Dim ctrl As New Image()
            Me.Image9 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image9"
            ctrl.ImageUrl = "~/Modules/Applications/images/remove-supp-service.gif"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlcmdDeleteService() As LinkButton
            Dim ctrl As New LinkButton()
            Me.cmdDeleteService = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cmdDeleteService"
            ctrl.OnClientClick = "DeleteSelectedSupportingService();return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Delete"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlSelectedServicesTree() As ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus()
            Me.SelectedServicesTree = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "SelectedServicesTree"
            CType(ctrl, WebControl).BackColor = System.Drawing.Color.White
            Dim font As FontInfo = CType(ctrl, WebControl).Font
            Dim fontNames(0) As String
            fontNames(0) = "Verdana"
            font.Names = fontNames
            CType(ctrl, WebControl).Font.Size = New FontUnit(New Unit(8.0R, UnitType.Point))
            CType(ctrl, WebControl).ForeColor = System.Drawing.Color.Black
            CType(ctrl, WebControl).Height = New Unit(240.0R, UnitType.Pixel)
            CType(ctrl, WebControl).Width = New Unit(99.0R, UnitType.Percentage)
            CType(ctrl, WebControl).BorderStyle = BorderStyle.None
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl).UseDefaultWebResources = True
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "overflow: auto;")
            AddHandler ctrl.NodeSelected, AddressOf Me.SupportingServiceSelected
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlServicesPanel() As Panel
            Dim ctrl As New Panel()
            Me.ServicesPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ServicesPanel"
            ctrl.Height = New Unit(100.0R, UnitType.Percentage)
            ctrl.Width = New Unit(320.0R, UnitType.Pixel)
            ctrl.EnableTheming = False
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin: 5px 5px 5px 5px")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                   <div id=""ServicesList"" style=""margin: 5px 5px 5px 5px;"">" & vbCrLf & "                   "))
            Dim selectedServicesTreeCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus = Me.__BuildControlSelectedServicesTree()
            parser.AddParsedSubObject(selectedServicesTreeCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                   </div>" & vbCrLf & "                "))
            ctrl.GroupingText = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Services"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel8() As Label
            Dim ctrl As New Label()
            Me.Label8 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label8"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "UseGeocodeServiceDefaultSettings"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel9() As Label
            Dim ctrl As New Label()
            Me.Label9 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label9"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "SetGeocodeServiceCustomSettings"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblMinCandidateScore() As Label
            Dim ctrl As New Label()
            Me.lblMinCandidateScore = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMinCandidateScore"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "GeocodeServiceMinCandidateScoreLabelText"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtMinCandidateScore() As TextBox
            Dim ctrl As New TextBox()
            Me.txtMinCandidateScore = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtMinCandidateScore"
            ctrl.Width = New Unit(60.0R, UnitType.Pixel)
            ctrl.CssClass = "disabledTxtBox"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel6() As Label
            Dim ctrl As New Label()
            Me.Label6 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label6"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "GeocodeServiceMinCandidateScoreRange"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblMinMatchScore() As Label
            Dim ctrl As New Label()
            Me.lblMinMatchScore = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMinMatchScore"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "GeocodeServiceMinMatchScoreLabelText"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtMinMatchScore() As TextBox
            Dim ctrl As New TextBox()
            Me.txtMinMatchScore = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtMinMatchScore"
            ctrl.Width = New Unit(60.0R, UnitType.Pixel)
            ctrl.CssClass = "disabledTxtBox"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel7() As Label
            Dim ctrl As New Label()
            Me.Label7 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label7"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "GeocodeServiceMinMatchScoreRange"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblShowAll() As Label
            Dim ctrl As New Label()
            Me.lblShowAll = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblShowAll"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "GeocodeServiceShowAllCandidateLabelText"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlFalseItem() As ListItem
            Dim item As New ListItem()
            item.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "FalseString"), System.Globalization.CultureInfo.CurrentCulture)
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlTrueItem() As ListItem
            Dim item As New ListItem()
            item.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "TrueString"), System.Globalization.CultureInfo.CurrentCulture)
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlShowAllItems(ByVal items As ListItemCollection)
            Dim falseItem As ListItem = Me.__BuildControlFalseItem()
            items.Add(falseItem)
            Dim trueItem As ListItem = Me.__BuildControlTrueItem()
            items.Add(trueItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlddlShowAll() As DropDownList
            Dim ctrl As New DropDownList()
            Me.ddlShowAll = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlShowAll"
            ctrl.Width = New Unit(64.0R, UnitType.Pixel)
            Me.__BuildControlShowAllItems(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel10() As Label
            Dim ctrl As New Label()
            Me.Label10 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label10"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "NoServiceSettings"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlServiceSettingsPanel() As Panel
            Dim ctrl As New Panel()
            Me.ServiceSettingsPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ServiceSettingsPanel"
            ctrl.Height = New Unit(100.0R, UnitType.Percentage)
            ctrl.Width = New Unit(340.0R, UnitType.Pixel)
            ctrl.EnableTheming = False
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(38564, 543, True))
            Dim label8Ctrl As Label = Me.__BuildControlLabel8()
            parser.AddParsedSubObject(label8Ctrl)
            parser.AddParsedSubObject(New LiteralControl("<br>" & vbCrLf & "                                <input type=""radio""  name=""GeocodeSettings"" id=""rbGeocodeCustomSettings"" onclick=""DisableDefaultGeocodeSettings(false);""/>" & vbCrLf & "                                "))
            Dim label9Ctrl As Label = Me.__BuildControlLabel9()
            parser.AddParsedSubObject(label9Ctrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(39107, 340, True))
            Dim lblMinCandidateScoreCtrl As Label = Me.__BuildControllblMinCandidateScore()
            parser.AddParsedSubObject(lblMinCandidateScoreCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim txtMinCandidateScoreCtrl As TextBox = Me.__BuildControltxtMinCandidateScore()
            parser.AddParsedSubObject(txtMinCandidateScoreCtrl)
            parser.AddParsedSubObject(New LiteralControl("                         " & vbCrLf & "                            </td>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim label6Ctrl As Label = Me.__BuildControlLabel6()
            parser.AddParsedSubObject(label6Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                            </tr>   " & vbCrLf & "                            <tr> " & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim lblMinMatchScoreCtrl As Label = Me.__BuildControllblMinMatchScore()
            parser.AddParsedSubObject(lblMinMatchScoreCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim txtMinMatchScoreCtrl As TextBox = Me.__BuildControltxtMinMatchScore()
            parser.AddParsedSubObject(txtMinMatchScoreCtrl)
            parser.AddParsedSubObject(New LiteralControl("                           " & vbCrLf & "                            </td>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim label7Ctrl As Label = Me.__BuildControlLabel7()
            parser.AddParsedSubObject(label7Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                            <td>     " & vbCrLf & "                                "))
            Dim lblShowAllCtrl As Label = Me.__BuildControllblShowAll()
            parser.AddParsedSubObject(lblShowAllCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim ddlShowAllCtrl As DropDownList = Me.__BuildControlddlShowAll()
            parser.AddParsedSubObject(ddlShowAllCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(39447, 288, True))
            Dim label10Ctrl As Label = Me.__BuildControlLabel10()
            parser.AddParsedSubObject(label10Ctrl)
            parser.AddParsedSubObject(New LiteralControl("<br>" & vbCrLf & "                        </div>" & vbCrLf & "                      </div>" & vbCrLf & "                   "))
            ctrl.GroupingText = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ServiceSettings"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSelectedTasksOk() As Button
            Dim ctrl As New Button()
            Me.btnSelectedTasksOk = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectedTasksOk"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Ok"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlSelectedTasksPanel() As Panel
            Dim ctrl As New Panel()
            Me.SelectedTasksPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "SelectedTasksPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none;")
            ctrl.BackColor = System.Drawing.Color.White
            ctrl.DefaultButton = "btnSelectedTasksOk"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("                                                        " & vbCrLf & "        <table id=""SelectedTasksPanelContainer"" width=""720px"" cellpadding=""10"">" & vbCrLf & "            <tr class=""modalDialogHeaderRow"">" & vbCrLf & "                <td colspan=""2"">" & vbCrLf & "                    "))
            Dim lblContentsCtrl As Label = Me.__BuildControllblContents()
            parser.AddParsedSubObject(lblContentsCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(39735, 272, True))
            Dim image1Ctrl As Image = Me.__BuildControlImage1()
            parser.AddParsedSubObject(image1Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim cmdAddServiceCtrl As HyperLink = Me.__BuildControlcmdAddService()
            parser.AddParsedSubObject(cmdAddServiceCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                            <td> | </td>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim image9Ctrl As Image = Me.__BuildControlImage9()
            parser.AddParsedSubObject(image9Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim cmdDeleteServiceCtrl As LinkButton = Me.__BuildControlcmdDeleteService()
            parser.AddParsedSubObject(cmdDeleteServiceCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(40007, 316, True))
            Dim servicesPanelCtrl As Panel = Me.__BuildControlServicesPanel()
            parser.AddParsedSubObject(servicesPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "                <td style=""padding-left:1px"">" & vbCrLf & "                    "))
            Dim serviceSettingsPanelCtrl As Panel = Me.__BuildControlServiceSettingsPanel()
            parser.AddParsedSubObject(serviceSettingsPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>                        " & vbCrLf & "            </tr>        " & vbCrLf & "            <tr>" & vbCrLf & "                <td colspan=""2"" align=""right"" style=""padding-right:20px"">" & vbCrLf & "                    "))
            Dim btnSelectedTasksOkCtrl As Button = Me.__BuildControlbtnSelectedTasksOk()
            parser.AddParsedSubObject(btnSelectedTasksOkCtrl)
            parser.AddParsedSubObject(New LiteralControl("                                        " & vbCrLf & "                </td>" & vbCrLf & "            </tr>               " & vbCrLf & "        </table>              " & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlSelectedServicesModalPopup() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As New AjaxControlToolkit.ModalPopupExtender()
            Me.SelectedServicesModalPopup = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "SelectedServicesModalPopup"
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.OkControlID = "btnSelectedTasksOk"
            ctrl.OnOkScript = "HideSupportingServicesPanel();"
            ctrl.X = 20
            ctrl.Y = 30
            CType(ctrl, ExtenderControl).TargetControlID = "btnShowSelectedServices"
            ctrl.PopupControlID = "SelectedTasksPanel"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblRemoveTaskHeader() As Label
            Dim ctrl As New Label()
            Me.lblRemoveTaskHeader = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblRemoveTaskHeader"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "RemoveTask"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblConfirmDeleteTask() As Label
            Dim ctrl As New Label()
            Me.lblConfirmDeleteTask = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblConfirmDeleteTask"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "RemoveTaskAsk"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRemoveTaskOK() As Button
            Dim ctrl As New Button()
            Me.btnRemoveTaskOK = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnRemoveTaskOK"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Yes"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRemoveTaskCancel() As Button
            Dim ctrl As New Button()
            Me.btnRemoveTaskCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnRemoveTaskCancel"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "No"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlConfirmDeleteTask() As Panel
            Dim ctrl As New Panel()
            Me.ConfirmDeleteTask = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ConfirmDeleteTask"
            ctrl.BackColor = System.Drawing.Color.White
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""ConfirmDeleteTaskLayout"" cellpadding=""10"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow"">" & vbCrLf & "                    "))
            Dim lblRemoveTaskHeaderCtrl As Label = Me.__BuildControllblRemoveTaskHeader()
            parser.AddParsedSubObject(lblRemoveTaskHeaderCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim lblConfirmDeleteTaskCtrl As Label = Me.__BuildControllblConfirmDeleteTask()
            parser.AddParsedSubObject(lblConfirmDeleteTaskCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""right"">" & vbCrLf & "                    "))
            Dim btnRemoveTaskOKCtrl As Button = Me.__BuildControlbtnRemoveTaskOK()
            parser.AddParsedSubObject(btnRemoveTaskOKCtrl)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                    "))
            Dim btnRemoveTaskCancelCtrl As Button = Me.__BuildControlbtnRemoveTaskCancel()
            parser.AddParsedSubObject(btnRemoveTaskCancelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlConfirmDeleteTaskPopupExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As New AjaxControlToolkit.ModalPopupExtender()
            Me.ConfirmDeleteTaskPopupExtender = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "ConfirmDeleteTaskPopupExtender"
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.OkControlID = "btnRemoveTaskOK"
            ctrl.X = 50
            ctrl.Y = 60
            CType(ctrl, ExtenderControl).TargetControlID = "btnLaunchConfirmDelete"
            ctrl.PopupControlID = "ConfirmDeleteTask"
            ctrl.CancelControlID = "btnRemoveTaskCancel"
            ctrl.OnOkScript = "doRemoveTask()"
            ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblRemoveFolderHeader() As Label
            Dim ctrl As New Label()
            Me.lblRemoveFolderHeader = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblRemoveFolderHeader"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "RemoveFolder"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblConfirmDeleteFolder() As Label
            Dim ctrl As New Label()
            Me.lblConfirmDeleteFolder = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblConfirmDeleteFolder"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ConfirmDelete"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRemoveFolderOK() As Button
            Dim ctrl As New Button()
            Me.btnRemoveFolderOK = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnRemoveFolderOK"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Yes"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRemoveFolderCancel() As Button
            Dim ctrl As New Button()
            Me.btnRemoveFolderCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnRemoveFolderCancel"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "No"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlConfirmDeleteFolder() As Panel
            Dim ctrl As New Panel()
            Me.ConfirmDeleteFolder = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ConfirmDeleteFolder"
            ctrl.BackColor = System.Drawing.Color.White
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table cellpadding=""10"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow"">" & vbCrLf & "                    "))
            Dim lblRemoveFolderHeaderCtrl As Label = Me.__BuildControllblRemoveFolderHeader()
            parser.AddParsedSubObject(lblRemoveFolderHeaderCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim lblConfirmDeleteFolderCtrl As Label = Me.__BuildControllblConfirmDeleteFolder()
            parser.AddParsedSubObject(lblConfirmDeleteFolderCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""right"">" & vbCrLf & "                    "))
            Dim btnRemoveFolderOKCtrl As Button = Me.__BuildControlbtnRemoveFolderOK()
            parser.AddParsedSubObject(btnRemoveFolderOKCtrl)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                    "))
            Dim btnRemoveFolderCancelCtrl As Button = Me.__BuildControlbtnRemoveFolderCancel()
            parser.AddParsedSubObject(btnRemoveFolderCancelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlConfirmDeleteFolderPopupExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As New AjaxControlToolkit.ModalPopupExtender()
            Me.ConfirmDeleteFolderPopupExtender = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "ConfirmDeleteFolderPopupExtender"
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.OkControlID = "btnRemoveFolderOK"
            ctrl.X = 50
            ctrl.Y = 60
            CType(ctrl, ExtenderControl).TargetControlID = "btnLaunchConfirmDeleteFolder"
            ctrl.PopupControlID = "ConfirmDeleteFolder"
            ctrl.CancelControlID = "btnRemoveFolderCancel"
            ctrl.OnOkScript = "doRemoveFolder()"
            ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel3() As Label
            Dim ctrl As New Label()
            Me.Label3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label3"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "InvalidTaskConfigurationHeader"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel4() As Label
            Dim ctrl As New Label()
            Me.Label4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label4"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "InvalidTaskMessage"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel5() As Label
            Dim ctrl As New Label()
            Me.Label5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label5"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "InvalidTaskMessageCorrect"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnInvalidTasksOk() As Button
            Dim ctrl As New Button()
            Me.btnInvalidTasksOk = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInvalidTasksOk"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Ok"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlInvalidTaskConfigurationsPanel() As Panel
            Dim ctrl As New Panel()
            Me.InvalidTaskConfigurationsPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "InvalidTaskConfigurationsPanel"
            ctrl.BackColor = System.Drawing.Color.White
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table cellpadding=""10"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow"">" & vbCrLf & "                    "))
            Dim label3Ctrl As Label = Me.__BuildControlLabel3()
            parser.AddParsedSubObject(label3Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & "<td>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "<table>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<tr>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim label4Ctrl As Label = Me.__BuildControlLabel4()
            parser.AddParsedSubObject(label4Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</tr>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<tr>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div id=""InvalidTasksMessages""></div>                    " & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</tr>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<tr>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim label5Ctrl As Label = Me.__BuildControlLabel5()
            parser.AddParsedSubObject(label5Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</tr>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "</table>" & vbCrLf & _
                vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & _
                "            </tr>            " & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""right"">" & vbCrLf & "                    "))
            Dim btnInvalidTasksOkCtrl As Button = Me.__BuildControlbtnInvalidTasksOk()
            parser.AddParsedSubObject(btnInvalidTasksOkCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlInvalidTaskConfigurationsPanelExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As New AjaxControlToolkit.ModalPopupExtender()
            Me.InvalidTaskConfigurationsPanelExtender = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "InvalidTaskConfigurationsPanelExtender"
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.OkControlID = "btnInvalidTasksOk"
            ctrl.X = 50
            ctrl.Y = 60
            CType(ctrl, ExtenderControl).TargetControlID = "btnLaunchInvalidTaskConfigurationsPanel"
            ctrl.PopupControlID = "InvalidTaskConfigurationsPanel"
            ctrl.OnOkScript = "top.ManagerApplication.StopModalPopUp();"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSetGeocodeServiceMinCandidateScore() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnSetGeocodeServiceMinCandidateScore = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl).UseDefaultWebResources = True
            CType(ctrl, Control).ID = "btnSetGeocodeServiceMinCandidateScore"
            ctrl.CallbackArgumentsJavaScript = "'minCandidateScore='+g_minCandidateScore"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.SetGeocodeServiceMinCandidateScore
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSetGeocodeServiceMinMatchScore() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnSetGeocodeServiceMinMatchScore = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl).UseDefaultWebResources = True
            CType(ctrl, Control).ID = "btnSetGeocodeServiceMinMatchScore"
            ctrl.CallbackArgumentsJavaScript = "'minMatchScore='+g_minMatchScore"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.SetGeocodeServiceMinMatchScore
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSetGeocodeServiceShowAllScore() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnSetGeocodeServiceShowAllScore = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl).UseDefaultWebResources = True
            CType(ctrl, Control).ID = "btnSetGeocodeServiceShowAllScore"
            ctrl.CallbackArgumentsJavaScript = "'showAllCandidates='+($get('ddlShowAll').selectedIndex==1)"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.SetGeocodeServiceShowAllCandidates
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnResetGeocodeServiceSettings() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnResetGeocodeServiceSettings = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl).UseDefaultWebResources = True
            CType(ctrl, Control).ID = "btnResetGeocodeServiceSettings"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.ResetGeocodeServiceProperties
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnAddTask() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnAddTask = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl).UseDefaultWebResources = True
            CType(ctrl, Control).ID = "btnAddTask"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.AddTaskToSelectedList
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnDeleteTask() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnDeleteTask = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl).UseDefaultWebResources = True
            CType(ctrl, Control).ID = "btnDeleteTask"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.RemoveSelectedTaskNode
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRemoveSelectedService() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnRemoveSelectedService = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl).UseDefaultWebResources = True
            CType(ctrl, Control).ID = "btnRemoveSelectedService"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.RemoveSelectedServiceNode
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLaunchInvalidTaskConfigurationsPanel() As Button
            Dim ctrl As New Button()
            Me.btnLaunchInvalidTaskConfigurationsPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLaunchInvalidTaskConfigurationsPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnValidateTaskConfigurations() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnValidateTaskConfigurations = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl).UseDefaultWebResources = True
            CType(ctrl, Control).ID = "btnValidateTaskConfigurations"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.ValidateTaskConfigurations
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlGeocodeResourceManager() As ESRI.ArcGIS.ADF.Web.UI.WebControls.GeocodeResourceManager
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.GeocodeResourceManager()
            Me.GeocodeResourceManager = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "GeocodeResourceManager"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlGeoprocessingResourceManager() As ESRI.ArcGIS.ADF.Web.UI.WebControls.GeoprocessingResourceManager
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.GeoprocessingResourceManager()
            Me.GeoprocessingResourceManager = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "GeoprocessingResourceManager"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel1() As Label
            Dim ctrl As New Label()
            Me.Label1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label1"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "SelectTasksLabel3"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlImage2() As Image
            Dim ctrl As New Image()
            Me.Image2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image2"
            ctrl.ImageUrl = "~/Modules/Applications/images/add-task.gif"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLinkButton1() As LinkButton
            Dim ctrl As New LinkButton()
            Me.LinkButton1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LinkButton1"
            ctrl.OnClientClick = "ShowAvailableTasksPanel();return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "AddTask"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlImage3() As Image
            Dim ctrl As New Image()
            Me.Image3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image3"
            ctrl.ImageUrl = "~/Modules/Applications/images/remove-task.gif"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLinkButton2() As LinkButton
            Dim ctrl As New LinkButton()
            Me.LinkButton2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LinkButton2"
            ctrl.OnClientClick = "return DeleteSelectedTask();"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "RemoveTask"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlImage4() As Image
            Dim ctrl As New Image()
            Me.Image4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image4"
            ctrl.ImageUrl = "~/Modules/Applications/images/supporting-service.gif"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLinkButton3() As LinkButton
            Dim ctrl As New LinkButton()
            Me.LinkButton3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LinkButton3"
            ctrl.OnClientClick = "ShowSupportingServicesPanel();return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "SupportingServices"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnShowSelectedServices() As HyperLink
            Dim ctrl As New HyperLink()
            Me.btnShowSelectedServices = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnShowSelectedServices"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel2() As Label
            Dim ctrl As New Label()
            Me.Label2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label2"
            ctrl.ForeColor = System.Drawing.Color.Silver
            ctrl.Width = New Unit(236.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "NoTasksInApplication"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlNoTasksSelectedMsg() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.NoTasksSelectedMsg = ctrl
            ctrl.ID = "NoTasksSelectedMsg"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none;height:287px; width:241px; border-right: #e0e0e0 1px solid; border-top: #e0e0e0 1px solid; border-left: #e0e0e0 1px solid; border-bottom: #e0e0e0 1px solid;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim label2Ctrl As Label = Me.__BuildControlLabel2()
            parser.AddParsedSubObject(label2Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlSelectedTasks() As ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus()
            Me.SelectedTasks = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "SelectedTasks"
            CType(ctrl, WebControl).BackColor = System.Drawing.Color.White
            Dim font As FontInfo = CType(ctrl, WebControl).Font
            Dim fontNames(0) As String
            fontNames(0) = "Verdana"
            font.Names = fontNames
            CType(ctrl, WebControl).Font.Size = New FontUnit(New Unit(8.0R, UnitType.Point))
            CType(ctrl, WebControl).ForeColor = System.Drawing.Color.Black
            CType(ctrl, WebControl).Height = New Unit(288.0R, UnitType.Pixel)
            CType(ctrl, WebControl).Width = New Unit(241.0R, UnitType.Pixel)
            CType(ctrl, WebControl).BorderColor = System.Drawing.Color.FromArgb(224, 224, 224)
            CType(ctrl, WebControl).BorderStyle = BorderStyle.Solid
            CType(ctrl, WebControl).BorderWidth = New Unit(1.0R, UnitType.Pixel)
            CType(ctrl, Control).EnableViewState = False
            CType(ctrl, ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl).UseDefaultWebResources = True
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "overflow: auto")
            AddHandler ctrl.NodeClicked, AddressOf Me.SelectedTasks_NodeClicked
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnEditPreviewNodeFinishCallback() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnEditPreviewNodeFinishCallback = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "btnEditPreviewNodeFinishCallback"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.CallbackArgumentsJavaScript = "'editNodeValue=' + g_EditCellValue"
            ctrl.Text = ""
            CType(ctrl, WebControl).CssClass = "button"
            AddHandler ctrl.Clicked, AddressOf Me.FinishEditNode
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnConfigure() As Button
            Dim ctrl As New Button()
            Me.btnConfigure = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnConfigure"
            ctrl.OnClientClick = "doConfigureTask();return false;"
            ctrl.CssClass = "button"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "border-top-style: solid; border-right-style: solid; border-left-style: solid; border-bottom-style: solid;")
            ctrl.BorderStyle = BorderStyle.Solid
            ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ConfigureButton"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlimgProgressBarConfigure() As Image
            Dim ctrl As New Image()
            Me.imgProgressBarConfigure = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "imgProgressBarConfigure"
            ctrl.ImageUrl = "~/Framework/images/progressBar.gif"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnConfigure2() As Button
            Dim ctrl As New Button()
            Me.btnConfigure2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnConfigure2"
            ctrl.CssClass = "button"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none")
            ctrl.BorderStyle = BorderStyle.Solid
            ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ConfigureButton"), System.Globalization.CultureInfo.CurrentCulture)
            AddHandler ctrl.Click, AddressOf Me.btnConfigure_Click
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblConfigureMsg() As Label
            Dim ctrl As New Label()
            Me.lblConfigureMsg = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblConfigureMsg"
            ctrl.Text = ""
            ctrl.CssClass = "error-msg"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnReArrangeSelectedTasks() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnReArrangeSelectedTasks = ctrl
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "btnReArrangeSelectedTasks"
            ctrl.CallbackArgumentsJavaScript = "'reArrangeSelectedTaskType='+$get('reArrangeSelectedTaskType').value;"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.ReArrangeSelectedTask
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnUp() As Image
            Dim ctrl As New Image()
            Me.btnUp = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnUp"
            ctrl.ForeColor = System.Drawing.Color.FromArgb(128, 128, 255)
            ctrl.ImageUrl = "~/Modules/Applications/images/up-arrow_16x16.gif"
            ctrl.CssClass = "clickableImage"
            ctrl.ToolTip = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MoveUp"), System.Globalization.CultureInfo.CurrentCulture)
            ctrl.AlternateText = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MoveUp"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnDown() As Image
            Dim ctrl As New Image()
            Me.btnDown = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnDown"
            ctrl.ForeColor = System.Drawing.Color.FromArgb(128, 128, 255)
            ctrl.ImageUrl = "~/Modules/Applications/images/down-arrow_16x16.gif"
            ctrl.CssClass = "clickableImage"
            ctrl.ToolTip = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MoveDown"), System.Globalization.CultureInfo.CurrentCulture)
            ctrl.AlternateText = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MoveDown"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLeft() As Image
            Dim ctrl As New Image()
            Me.btnLeft = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLeft"
            ctrl.ForeColor = System.Drawing.Color.FromArgb(128, 128, 255)
            ctrl.ImageUrl = "~/Modules/Applications/images/left-arrow_16x16.gif"
            ctrl.CssClass = "clickableImage"
            ctrl.ToolTip = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MoveLeft"), System.Globalization.CultureInfo.CurrentCulture)
            ctrl.AlternateText = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MoveLeft"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRight() As Image
            Dim ctrl As New Image()
            Me.btnRight = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnRight"
            ctrl.ForeColor = System.Drawing.Color.FromArgb(128, 128, 255)
            ctrl.ImageUrl = "~/Modules/Applications/images/right-arrow_16x16.gif"
            ctrl.CssClass = "clickableImage"
            ctrl.ToolTip = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MoveRight"), System.Globalization.CultureInfo.CurrentCulture)
            ctrl.AlternateText = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MoveRight"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnAddFolder() As Image
            Dim ctrl As New Image()
            Me.btnAddFolder = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnAddFolder"
            ctrl.ForeColor = System.Drawing.Color.FromArgb(128, 128, 255)
            ctrl.ImageUrl = "~/Modules/Applications/images/add-folder_16x16.gif"
            ctrl.CssClass = "clickableImage"
            ctrl.ToolTip = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "AddFolder"), System.Globalization.CultureInfo.CurrentCulture)
            ctrl.AlternateText = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "AddFolder"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRemoveFolder() As Image
            Dim ctrl As New Image()
            Me.btnRemoveFolder = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnRemoveFolder"
            ctrl.ForeColor = System.Drawing.Color.FromArgb(128, 128, 255)
            ctrl.ImageUrl = "~/Modules/Applications/images/delete-folder_16x16.gif"
            ctrl.CssClass = "clickableImage"
            ctrl.ToolTip = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "DeleteFolder"), System.Globalization.CultureInfo.CurrentCulture)
            ctrl.AlternateText = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "DeleteFolder"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnPrevious() As Button
            Dim ctrl As New Button()
            Me.btnPrevious = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnPrevious"
            ctrl.OnClientClick = "parent.ApplicationBuilderWizard.PreviousWizardStep('SelectTasksStep');return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "PreviousButton"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnNext() As Button
            Dim ctrl As New Button()
            Me.btnNext = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnNext"
            ctrl.OnClientClick = "TaskValidator.ValidateTaskConfigurations();return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "NextButton"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnFinish() As Button
            Dim ctrl As New Button()
            Me.btnFinish = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnFinish"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Finish"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCancel() As Button
            Dim ctrl As New Button()
            Me.btnCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCancel"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "CancelBtn"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlvisibleDialog() As HiddenField
            Dim ctrl As New HiddenField()
            Me.visibleDialog = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "visibleDialog"
            ctrl.EnableViewState = True
            ctrl.Value = "none"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlconfiguratorMessage() As HiddenField
            Dim ctrl As New HiddenField()
            Me.configuratorMessage = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "configuratorMessage"
            ctrl.EnableViewState = True
            ctrl.Value = ""
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlExecuteJavascriptPanelContent(ByVal container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <!-- This hidden variable keeps track of which modal dialog is visible .. possible values none|taskConfigurator|servicesDialog|fail -->" & vbCrLf & "            "))
            Dim visibleDialogCtrl As HiddenField = Me.__BuildControlvisibleDialog()
            parser.AddParsedSubObject(visibleDialogCtrl)
            parser.AddParsedSubObject(New LiteralControl("                                             " & vbCrLf & "            <!-- Task configurator message -->" & vbCrLf & "            "))
            Dim configuratorMessageCtrl As HiddenField = Me.__BuildControlconfiguratorMessage()
            parser.AddParsedSubObject(configuratorMessageCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlExecuteJavascriptPanel() As UpdatePanel
            Dim ctrl As New UpdatePanel()
            Me.ExecuteJavascriptPanel = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlExecuteJavascriptPanelContent))
            ctrl.ID = "ExecuteJavascriptPanel"
            ctrl.UpdateMode = UpdatePanelUpdateMode.Always
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim scriptManager1Ctrl As ScriptManager = Me.__BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManager1Ctrl)
            parser.AddParsedSubObject(New LiteralControl("   " & vbCrLf & "    "))
            Dim btnLaunchTaskPanelPopupCtrl As Button = Me.__BuildControlbtnLaunchTaskPanelPopup()
            parser.AddParsedSubObject(btnLaunchTaskPanelPopupCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim btnLaunchAvailableTasksPanelCtrl As Button = Me.__BuildControlbtnLaunchAvailableTasksPanel()
            parser.AddParsedSubObject(btnLaunchAvailableTasksPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim btnLaunchConfirmDeleteCtrl As Button = Me.__BuildControlbtnLaunchConfirmDelete()
            parser.AddParsedSubObject(btnLaunchConfirmDeleteCtrl)
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "    "))
            Dim btnLaunchConfirmDeleteFolderCtrl As Button = Me.__BuildControlbtnLaunchConfirmDeleteFolder()
            parser.AddParsedSubObject(btnLaunchConfirmDeleteFolderCtrl)
            parser.AddParsedSubObject(New LiteralControl("         " & vbCrLf & "    "))
            Dim taskConfigurationPanelCtrl As Panel = Me.__BuildControltaskConfigurationPanel()
            parser.AddParsedSubObject(taskConfigurationPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "    "))
            Dim taskPanelPopupExtenderCtrl As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlTaskPanelPopupExtender()
            parser.AddParsedSubObject(taskPanelPopupExtenderCtrl)
            parser.AddParsedSubObject(New LiteralControl("                 " & vbCrLf & "           " & vbCrLf & "    "))
            Dim dataSourceDiscoveryCtrl As framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx = Me.__BuildControldataSourceDiscovery()
            parser.AddParsedSubObject(dataSourceDiscoveryCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim availableTasksPanelCtrl As Panel = Me.__BuildControlAvailableTasksPanel()
            parser.AddParsedSubObject(availableTasksPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    "))
            Dim launchAvailableTasksModalPopupExtenderCtrl As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlLaunchAvailableTasksModalPopupExtender()
            parser.AddParsedSubObject(launchAvailableTasksModalPopupExtenderCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     " & vbCrLf & "    "))
            Dim selectedTasksPanelCtrl As Panel = Me.__BuildControlSelectedTasksPanel()
            parser.AddParsedSubObject(selectedTasksPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    "))
            Dim selectedServicesModalPopupCtrl As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlSelectedServicesModalPopup()
            parser.AddParsedSubObject(selectedServicesModalPopupCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim confirmDeleteTaskCtrl As Panel = Me.__BuildControlConfirmDeleteTask()
            parser.AddParsedSubObject(confirmDeleteTaskCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim confirmDeleteTaskPopupExtenderCtrl As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlConfirmDeleteTaskPopupExtender()
            parser.AddParsedSubObject(confirmDeleteTaskPopupExtenderCtrl)
            parser.AddParsedSubObject(New LiteralControl("     " & vbCrLf & vbCrLf & "    "))
            Dim confirmDeleteFolderCtrl As Panel = Me.__BuildControlConfirmDeleteFolder()
            parser.AddParsedSubObject(confirmDeleteFolderCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim confirmDeleteFolderPopupExtenderCtrl As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlConfirmDeleteFolderPopupExtender()
            parser.AddParsedSubObject(confirmDeleteFolderPopupExtenderCtrl)
            parser.AddParsedSubObject(New LiteralControl("     " & vbCrLf & "    " & vbCrLf & "    "))
            Dim invalidTaskConfigurationsPanelCtrl As Panel = Me.__BuildControlInvalidTaskConfigurationsPanel()
            parser.AddParsedSubObject(invalidTaskConfigurationsPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim invalidTaskConfigurationsPanelExtenderCtrl As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlInvalidTaskConfigurationsPanelExtender()
            parser.AddParsedSubObject(invalidTaskConfigurationsPanelExtenderCtrl)
            parser.AddParsedSubObject(New LiteralControl("       " & vbCrLf & "    " & vbCrLf & "    "))
            Dim btnSetGeocodeServiceMinCandidateScoreCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnSetGeocodeServiceMinCandidateScore()
            parser.AddParsedSubObject(btnSetGeocodeServiceMinCandidateScoreCtrl)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    "))
            Dim btnSetGeocodeServiceMinMatchScoreCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnSetGeocodeServiceMinMatchScore()
            parser.AddParsedSubObject(btnSetGeocodeServiceMinMatchScoreCtrl)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    "))
            Dim btnSetGeocodeServiceShowAllScoreCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnSetGeocodeServiceShowAllScore()
            parser.AddParsedSubObject(btnSetGeocodeServiceShowAllScoreCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim btnResetGeocodeServiceSettingsCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnResetGeocodeServiceSettings()
            parser.AddParsedSubObject(btnResetGeocodeServiceSettingsCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim btnAddTaskCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnAddTask()
            parser.AddParsedSubObject(btnAddTaskCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim btnDeleteTaskCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnDeleteTask()
            parser.AddParsedSubObject(btnDeleteTaskCtrl)
            parser.AddParsedSubObject(New LiteralControl("                                                         " & vbCrLf & "    "))
            Dim btnRemoveSelectedServiceCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnRemoveSelectedService()
            parser.AddParsedSubObject(btnRemoveSelectedServiceCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim btnLaunchInvalidTaskConfigurationsPanelCtrl As Button = Me.__BuildControlbtnLaunchInvalidTaskConfigurationsPanel()
            parser.AddParsedSubObject(btnLaunchInvalidTaskConfigurationsPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim btnValidateTaskConfigurationsCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnValidateTaskConfigurations()
            parser.AddParsedSubObject(btnValidateTaskConfigurationsCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim geocodeResourceManagerCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.GeocodeResourceManager = Me.__BuildControlGeocodeResourceManager()
            parser.AddParsedSubObject(geocodeResourceManagerCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim geoprocessingResourceManagerCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.GeoprocessingResourceManager = Me.__BuildControlGeoprocessingResourceManager()
            parser.AddParsedSubObject(geoprocessingResourceManagerCtrl)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    <div id=""TaskSetupPanel"" class=""applicationBuilderWizardStep"">        " & vbCrLf & "        <table id=""TaskSetupPanelLayout"" class=""applicationBuilderWizardStepBody"">        " & vbCrLf & "            <tr>" & vbCrLf & "                <td style=""width: 726px"">" & vbCrLf & "                    "))
            Dim label1Ctrl As Label = Me.__BuildControlLabel1()
            parser.AddParsedSubObject(label1Ctrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(40323, 298, True))
            Dim image2Ctrl As Image = Me.__BuildControlImage2()
            parser.AddParsedSubObject(image2Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim linkButton1Ctrl As LinkButton = Me.__BuildControlLinkButton1()
            parser.AddParsedSubObject(linkButton1Ctrl)
            parser.AddParsedSubObject(New LiteralControl(" |                                    " & vbCrLf & "                                "))
            Dim image3Ctrl As Image = Me.__BuildControlImage3()
            parser.AddParsedSubObject(image3Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim linkButton2Ctrl As LinkButton = Me.__BuildControlLinkButton2()
            parser.AddParsedSubObject(linkButton2Ctrl)
            parser.AddParsedSubObject(New LiteralControl(" |                                                                        " & vbCrLf & "                                "))
            Dim image4Ctrl As Image = Me.__BuildControlImage4()
            parser.AddParsedSubObject(image4Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim linkButton3Ctrl As LinkButton = Me.__BuildControlLinkButton3()
            parser.AddParsedSubObject(linkButton3Ctrl)
            parser.AddParsedSubObject(New LiteralControl("                                    " & vbCrLf & "                                "))
            Dim btnShowSelectedServicesCtrl As HyperLink = Me.__BuildControlbtnShowSelectedServices()
            parser.AddParsedSubObject(btnShowSelectedServicesCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(40621, 728, True))
            Dim noTasksSelectedMsgCtrl As HtmlGenericControl = Me.__BuildControlNoTasksSelectedMsg()
            parser.AddParsedSubObject(noTasksSelectedMsgCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            <div id=""SelectedTasksSection"" style=""height:288px; width:241px;"">" & vbCrLf & "                                                "))
            Dim selectedTasksCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus = Me.__BuildControlSelectedTasks()
            parser.AddParsedSubObject(selectedTasksCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(41349, 311, True))
            Dim btnEditPreviewNodeFinishCallbackCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnEditPreviewNodeFinishCallback()
            parser.AddParsedSubObject(btnEditPreviewNodeFinishCallbackCtrl)
            parser.AddParsedSubObject(New LiteralControl("                                                                                                                                                                                                                                           " & vbCrLf))
            Dim btnConfigureCtrl As Button = Me.__BuildControlbtnConfigure()
            parser.AddParsedSubObject(btnConfigureCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim imgProgressBarConfigureCtrl As Image = Me.__BuildControlimgProgressBarConfigure()
            parser.AddParsedSubObject(imgProgressBarConfigureCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                <br />" & vbCrLf & "                                                "))
            Dim btnConfigure2Ctrl As Button = Me.__BuildControlbtnConfigure2()
            parser.AddParsedSubObject(btnConfigure2Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim lblConfigureMsgCtrl As Label = Me.__BuildControllblConfigureMsg()
            parser.AddParsedSubObject(lblConfigureMsgCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(41660, 398, True))
            Dim btnReArrangeSelectedTasksCtrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnReArrangeSelectedTasks()
            parser.AddParsedSubObject(btnReArrangeSelectedTasksCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Dim btnUpCtrl As Image = Me.__BuildControlbtnUp()
            parser.AddParsedSubObject(btnUpCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Dim btnDownCtrl As Image = Me.__BuildControlbtnDown()
            parser.AddParsedSubObject(btnDownCtrl)
            parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf & "                                            "))
            Dim btnLeftCtrl As Image = Me.__BuildControlbtnLeft()
            parser.AddParsedSubObject(btnLeftCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Dim btnRightCtrl As Image = Me.__BuildControlbtnRight()
            parser.AddParsedSubObject(btnRightCtrl)
            parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf & "                                            "))
            Dim btnAddFolderCtrl As Image = Me.__BuildControlbtnAddFolder()
            parser.AddParsedSubObject(btnAddFolderCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Dim btnRemoveFolderCtrl As Image = Me.__BuildControlbtnRemoveFolder()
            parser.AddParsedSubObject(btnRemoveFolderCtrl)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(42058, 463, True))
            Dim btnPreviousCtrl As Button = Me.__BuildControlbtnPrevious()
            parser.AddParsedSubObject(btnPreviousCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Dim btnNextCtrl As Button = Me.__BuildControlbtnNext()
            parser.AddParsedSubObject(btnNextCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Dim btnFinishCtrl As Button = Me.__BuildControlbtnFinish()
            parser.AddParsedSubObject(btnFinishCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Dim btnCancelCtrl As Button = Me.__BuildControlbtnCancel()
            parser.AddParsedSubObject(btnCancelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>        " & vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table> " & vbCrLf & "    </div>       " & vbCrLf & "    " & vbCrLf & "    "))
            Dim executeJavascriptPanelCtrl As UpdatePanel = Me.__BuildControlExecuteJavascriptPanel()
            parser.AddParsedSubObject(executeJavascriptPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl("      " & vbCrLf & "    " & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal target As modules_applications_wizard_selecttasksstep_aspx)
            target.EnableEventValidation = False
            target.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As IParserAccessor = target
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim headCtrl As HtmlHead = Me.__BuildControlHead()
            parser.AddParsedSubObject(headCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <body onload=""CheckForDataSourcesChanged(document);$get('form1').setAttribute('autocomplete', 'off');"">" & vbCrLf & "    "))
            Dim form1Ctrl As HtmlForm = Me.__BuildControlform1()
            parser.AddParsedSubObject(form1Ctrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>    " & vbCrLf & "    <script language=""javascript"" type=""text/javascript"">" & vbCrLf & "        if (Sys.Browser.agent == Sys.Browser.Firefox) // " & vbCrLf & "            $get('btnNext').focus();" & vbCrLf & "    </script>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            MyBase.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            MyBase.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -141175823
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
