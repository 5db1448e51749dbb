Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
Public Class modules_applications_wizard_selectlayersstep_aspx
    Inherits Global.Modules_Applications_Wizard_SelectLayersStep
    Implements System.Web.IHttpHandler

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Modules/Applications/Wizard/SelectLayersStep.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies As String() = New String(3) {}
            dependencies(0) = "~/Modules/Applications/Wizard/SelectLayersStep.aspx"
            dependencies(1) = "~/Modules/Applications/Wizard/SelectLayersStep.aspx.cs"
            dependencies(2) = "~/Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx"
            dependencies(3) = "~/Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx.cs"
            __fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Select Layers"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlHead
        Dim ctrl As New HtmlHead("head")
        Dim titleControl As HtmlTitle = __BuildControl__control3()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(titleControl)
        parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    <script src=""../javascript/SelectLayersStep.js"" type=""text/javascript""></script>   " & vbCrLf))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As ScriptReference
        Dim ctrl As New ScriptReference()
        ctrl.Path = "~/Modules/Applications/javascript/ESRI.ADF.UI.PropertyPanel.js"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As ScriptReference
        Dim ctrl As New ScriptReference()
        ctrl.Path = "~/Modules/Applications/javascript/DragRectangeFix.js"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As ScriptReferenceCollection)
        Dim propertyPanelScript As ScriptReference = __BuildControl__control5()
        __ctrl.Add(propertyPanelScript)
        Dim dragFixScript As ScriptReference = __BuildControl__control6()
        __ctrl.Add(dragFixScript)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlScriptManager1() As ScriptManager
        Dim ctrl As New ScriptManager()
        ScriptManager1 = ctrl
        ctrl.ID = "ScriptManager1"
        ctrl.AsyncPostBackTimeout = 95000
        ctrl.EnablePageMethods = True
        __BuildControl__control4(ctrl.Scripts)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldataSourceDiscovery() As framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx
        Dim ctrl As New framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx()
        dataSourceDiscovery = ctrl
        ctrl.InitializeAsUserControl(Me.Page)
        ctrl.ID = "dataSourceDiscovery"
        ctrl.ArcGISServerOnly = False
        ctrl.Include_OGC_WMS_DataSources = True
        ctrl.TitleText = Convert.ToString(GetGlobalResourceObject("ManagerResources", "AddLayers"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnLaunchCoOrdinateSystemWarning() As Button
        Dim ctrl As New Button()
        btnLaunchCoOrdinateSystemWarning = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnLaunchCoOrdinateSystemWarning"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnLaunchConfirmDeleteLayer() As Button
        Dim ctrl As New Button()
        btnLaunchConfirmDeleteLayer = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnLaunchConfirmDeleteLayer"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnLaunchNoRemoveSubLayerMsg() As Button
        Dim ctrl As New Button()
        btnLaunchNoRemoveSubLayerMsg = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnLaunchNoRemoveSubLayerMsg"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Label
        Dim ctrl As New Label()
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "Warning"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As Label
        Dim ctrl As New Label()
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "CoOrdinateSystemChangeWarning"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnWarningOk() As Button
        Dim ctrl As New Button()
        btnWarningOk = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnWarningOk"
        ctrl.Width = New Unit(75.0, UnitType.Pixel)
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "OK"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlCoOrdinateSystemChangedWarningPanel() As Panel
        Dim ctrl As New Panel()
        CoOrdinateSystemChangedWarningPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CoOrdinateSystemChangedWarningPanel"
        ctrl.BackColor = System.Drawing.Color.White
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        ctrl.EnableViewState = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""CoOrdinateWarningLayout"" cellpadding=""10"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow""> " & vbCrLf & "                    "))
        Dim warningLabel As Label = __BuildControl__control7()
        parser.AddParsedSubObject(warningLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                 <td>" & vbCrLf & "                    <table>  " & vbCrLf & "                        <tr>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
        Dim messageLabel As Label = __BuildControl__control8()
        parser.AddParsedSubObject(messageLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>" & vbCrLf & "                 </td>" & vbCrLf & "            </tr>        " & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""right"">                                " & vbCrLf & "                    "))
        Dim okButton As Button = __BuildControlbtnWarningOk()
        parser.AddParsedSubObject(okButton)
        parser.AddParsedSubObject(New LiteralControl("                                                                                                        " & vbCrLf & "                </td>" & vbCrLf & "            </tr> " & vbCrLf & "        </table>" & vbCrLf & "   "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLaunchCoOrdinateSystemWarning() As Global.AjaxControlToolkit.ModalPopupExtender
        Dim ctrl As New Global.AjaxControlToolkit.ModalPopupExtender()
        LaunchCoOrdinateSystemWarning = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LaunchCoOrdinateSystemWarning"
        ctrl.BackgroundCssClass = "modalBackClass"
        ctrl.OkControlID = "btnWarningOk"
        ctrl.OnOkScript = "top.ManagerApplication.StopModalPopUp();"
        ctrl.TargetControlID = "btnLaunchCoOrdinateSystemWarning"
        ctrl.PopupControlID = "CoOrdinateSystemChangedWarningPanel"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblNoSubLayerHeader() As Label
        Dim ctrl As New Label()
        lblNoSubLayerHeader = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblNoSubLayerHeader"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "RemoveLayer"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblNoRemoveLayer() As Label
        Dim ctrl As New Label()
        lblNoRemoveLayer = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblNoRemoveLayer"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "NoRemoveSubLayer"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnNoRemoveLayerOK() As Button
        Dim ctrl As New Button()
        btnNoRemoveLayerOK = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnNoRemoveLayerOK"
        ctrl.Width = New Unit(75.0, UnitType.Pixel)
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "Ok"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlNoRemoveSublayer() As Panel
        Dim ctrl As New Panel()
        NoRemoveSublayer = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "NoRemoveSublayer"
        ctrl.BackColor = System.Drawing.Color.White
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "display: none")
        ctrl.EnableViewState = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""NoRemoveSublayerLayout"" cellpadding=""10"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow"" >" & vbCrLf & "                    "))
        Dim headerLabel As Label = __BuildControllblNoSubLayerHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
        Dim messageLabel As Label = __BuildControllblNoRemoveLayer()
        parser.AddParsedSubObject(messageLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""right"">" & vbCrLf & "                    "))
        Dim okButton As Button = __BuildControlbtnNoRemoveLayerOK()
        parser.AddParsedSubObject(okButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlCantRemoveSubLayerPopupExtender() As Global.AjaxControlToolkit.ModalPopupExtender
        Dim ctrl As New Global.AjaxControlToolkit.ModalPopupExtender()
        CantRemoveSubLayerPopupExtender = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CantRemoveSubLayerPopupExtender"
        ctrl.BackgroundCssClass = "modalBackClass"
        ctrl.OkControlID = "btnNoRemoveLayerOK"
        ctrl.OnOkScript = "top.ManagerApplication.StopModalPopUp();"
        ctrl.PopupControlID = "NoRemoveSublayer"
        ctrl.TargetControlID = "btnLaunchNoRemoveSubLayerMsg"
        ctrl.X = 50
        ctrl.Y = 60
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblRemoveLayerHeader() As Label
        Dim ctrl As New Label()
        lblRemoveLayerHeader = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblRemoveLayerHeader"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "RemoveLayer"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblConfirmDeleteLayer() As Label
        Dim ctrl As New Label()
        lblConfirmDeleteLayer = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblConfirmDeleteLayer"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "RemoveLayerAsk"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnRemoveLayerOK() As Button
        Dim ctrl As New Button()
        btnRemoveLayerOK = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnRemoveLayerOK"
        ctrl.Width = New Unit(75.0, UnitType.Pixel)
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "Yes"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnRemoveLayerCancel() As Button
        Dim ctrl As New Button()
        btnRemoveLayerCancel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnRemoveLayerCancel"
        ctrl.Width = New Unit(75.0, UnitType.Pixel)
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "No"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlConfirmDeleteLayer() As Panel
        Dim ctrl As New Panel()
        ConfirmDeleteLayer = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ConfirmDeleteLayer"
        ctrl.BackColor = System.Drawing.Color.White
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        ctrl.EnableViewState = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""ConfirmDeleteLayout""  cellpadding=""10"" style=""width: 291px"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow"">" & vbCrLf & "                    "))
        Dim headerLabel As Label = __BuildControllblRemoveLayerHeader()
        parser.AddParsedSubObject(headerLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
        Dim questionLabel As Label = __BuildControllblConfirmDeleteLayer()
        parser.AddParsedSubObject(questionLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""right"">" & vbCrLf & "                    "))
        Dim yesButton As Button = __BuildControlbtnRemoveLayerOK()
        parser.AddParsedSubObject(yesButton)
        parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                    "))
        Dim noButton As Button = __BuildControlbtnRemoveLayerCancel()
        parser.AddParsedSubObject(noButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlConfirmDeleteLayerPopupExtender() As Global.AjaxControlToolkit.ModalPopupExtender
        Dim ctrl As New Global.AjaxControlToolkit.ModalPopupExtender()
        ConfirmDeleteLayerPopupExtender = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ConfirmDeleteLayerPopupExtender"
        ctrl.BackgroundCssClass = "modalBackClass"
        ctrl.OkControlID = "btnRemoveLayerOK"
        ctrl.X = 50
        ctrl.Y = 60
        ctrl.TargetControlID = "btnLaunchConfirmDeleteLayer"
        ctrl.PopupControlID = "ConfirmDeleteLayer"
        ctrl.CancelControlID = "btnRemoveLayerCancel"
        ctrl.OnOkScript = "doRemoveLayer()"
        ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlNavigation1() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.Navigation
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.Navigation()
        Navigation1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Navigation1"
        ctrl.Map = "Map2"
        ctrl.DisplayImageUrl = "~/Modules/Applications/images/directional_arrows_N.gif"
        ctrl.Height = New Unit(52.0, UnitType.Pixel)
        ctrl.Width = New Unit(52.0, UnitType.Pixel)
        ctrl.Size = 44
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimgZoomSliderTop() As Image
        Dim ctrl As New Image()
        imgZoomSliderTop = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "imgZoomSliderTop"
        ctrl.ImageUrl = "~/Modules/Applications/images/slider_top.gif"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "cursor:pointer")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimgZoomSliderBottom() As Image
        Dim ctrl As New Image()
        imgZoomSliderBottom = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "imgZoomSliderBottom"
        ctrl.ImageUrl = "~/Modules/Applications/images/slider_bottom.gif"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "cursor:pointer")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMap2() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.Map
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.Map()
        Map2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Map2"
        ctrl.UseDefaultWebResources = True
        ctrl.MapResourceManager = "MapResourceManager1"
        ctrl.Height = New Unit(350.0, UnitType.Pixel)
        ctrl.Width = New Unit(600.0, UnitType.Pixel)
        ctrl.BorderColor = System.Drawing.Color.Silver
        ctrl.ScrollWheelZoom = True
        ctrl.BorderStyle = BorderStyle.Solid
        ctrl.EnableProgressBar = False
        ctrl.BorderWidth = New Unit(1.0, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMapResourceManager1() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager()
        MapResourceManager1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "MapResourceManager1"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel4() As Label
        Dim ctrl As New Label()
        Label4 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label4"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "LowerLeftExtent"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtLeftX() As TextBox
        Dim ctrl As New TextBox()
        txtLeftX = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtLeftX"
        ctrl.ReadOnly = True
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "border:0px solid white;color: Black;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtLeftY() As TextBox
        Dim ctrl As New TextBox()
        txtLeftY = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtLeftY"
        ctrl.ReadOnly = True
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "border:0px solid white;color: Black;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnResetMapExtent() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnResetMapExtent = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnResetMapExtent"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:75px")
        ctrl.CssClass = "button"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "ResetExtent"), CultureInfo.CurrentCulture)
        AddHandler ctrl.Clicked, AddressOf ResetMapExtent
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel5() As Label
        Dim ctrl As New Label()
        Label5 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label5"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "UpperRightExtent"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtRightX() As TextBox
        Dim ctrl As New TextBox()
        txtRightX = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtRightX"
        ctrl.ReadOnly = True
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "border:0px solid white;color: Black;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtRightY() As TextBox
        Dim ctrl As New TextBox()
        txtRightY = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtRightY"
        ctrl.ReadOnly = True
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "border:0px solid white;color: Black;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblRefreshingMap() As Label
        Dim ctrl As New Label()
        lblRefreshingMap = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblRefreshingMap"
        ctrl.Font.Bold = True
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "RefreshingMap"), CultureInfo.CurrentCulture)
        ctrl.ToolTip = Convert.ToString(GetGlobalResourceObject("ManagerResources", "RefreshingMap"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSetMapExtent() As Button
        Dim ctrl As New Button()
        btnSetMapExtent = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnSetMapExtent"
        ctrl.OnClientClick = "SetMapExtent();return false;"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:75px")
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "OK"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnClose() As Button
        Dim ctrl As New Button()
        btnClose = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnClose"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:75px")
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "Cancel"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMapPreviewPanel() As Panel
        Dim ctrl As New Panel()
        MapPreviewPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MapPreviewPanel"
        ctrl.BackColor = System.Drawing.Color.White
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        ctrl.DefaultButton = "btnClose"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(24002, 718, True))
        Dim navigationControl As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.Navigation = __BuildControlNavigation1()
        parser.AddParsedSubObject(navigationControl)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(24720, 489, True))
        Dim sliderTopImage As Image = __BuildControlimgZoomSliderTop()
        parser.AddParsedSubObject(sliderTopImage)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(25209, 316, True))
        Dim sliderBottomImage As Image = __BuildControlimgZoomSliderBottom()
        parser.AddParsedSubObject(sliderBottomImage)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(25525, 391, True))
        Dim mapControl As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.Map = __BuildControlMap2()
        parser.AddParsedSubObject(mapControl)
        parser.AddParsedSubObject(New LiteralControl("                                      " & vbCrLf & "                    </div>" & vbCrLf & "                    "))
        Dim resourceManagerControl As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager = __BuildControlMapResourceManager1()
        parser.AddParsedSubObject(resourceManagerControl)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(25916, 436, True))
        Dim lowerLeftLabel As Label = __BuildControlLabel4()
        parser.AddParsedSubObject(lowerLeftLabel)
        parser.AddParsedSubObject(New LiteralControl("                                                                                                                " & vbCrLf & "                            </td> " & vbCrLf & "                            <td>" & vbCrLf & "                                "))
        Dim leftXText As TextBox = __BuildControltxtLeftX()
        parser.AddParsedSubObject(leftXText)
        parser.AddParsedSubObject(New LiteralControl("                                " & vbCrLf & "                            </td>   " & vbCrLf & "                            <td>" & vbCrLf & "                                "))
        Dim leftYText As TextBox = __BuildControltxtLeftY()
        parser.AddParsedSubObject(leftYText)
        parser.AddParsedSubObject(New LiteralControl("                                " & vbCrLf & "                            </td>" & vbCrLf & "                            <td rowspan=""2"" valign=""middle"" align=""right"">" & vbCrLf & "                                "))
        Dim resetExtentButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnResetMapExtent()
        parser.AddParsedSubObject(resetExtentButton)
        parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr id=""RightCoOrdinateRow"">" & vbCrLf & "                            <td>" & vbCrLf & "                               "))
        Dim upperRightLabel As Label = __BuildControlLabel5()
        parser.AddParsedSubObject(upperRightLabel)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(26352, 271, True))
        Dim rightXText As TextBox = __BuildControltxtRightX()
        parser.AddParsedSubObject(rightXText)
        parser.AddParsedSubObject(New LiteralControl("                                " & vbCrLf & "                            </td>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
        Dim rightYText As TextBox = __BuildControltxtRightY()
        parser.AddParsedSubObject(rightYText)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(26623, 739, True))
        Dim refreshingLabel As Label = __BuildControllblRefreshingMap()
        parser.AddParsedSubObject(refreshingLabel)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(27362, 538, True))
        Dim setExtentButton As Button = __BuildControlbtnSetMapExtent()
        parser.AddParsedSubObject(setExtentButton)
        parser.AddParsedSubObject(New LiteralControl("                                                                                                        " & vbCrLf & "                                "))
        Dim closeButton As Button = __BuildControlbtnClose()
        parser.AddParsedSubObject(closeButton)
        parser.AddParsedSubObject(New LiteralControl("                             " & vbCrLf & "                            </td>" & vbCrLf & "                        </tr>    " & vbCrLf & "                    </table>" & vbCrLf & "                     " & vbCrLf & "                 </td>" & vbCrLf & "            </tr>         " & vbCrLf & "        </table>" & vbCrLf & "     "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLaunchMapPreviewModalPopupExtender() As Global.AjaxControlToolkit.ModalPopupExtender
        Dim ctrl As New Global.AjaxControlToolkit.ModalPopupExtender()
        LaunchMapPreviewModalPopupExtender = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LaunchMapPreviewModalPopupExtender"
        ctrl.BackgroundCssClass = "modalBackClass"
        ctrl.CancelControlID = "btnClose"
        ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
        ctrl.X = 20
        ctrl.Y = 10
        ctrl.TargetControlID = "btnLaunchMapDialog"
        ctrl.PopupControlID = "MapPreviewPanel"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnUpCallback() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnUpCallback = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnUpCallback"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf MoveLayerNodeUp
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnDownCallback() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnDownCallback = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnDownCallback"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf MoveLayerNodeDown
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnDelete() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnDelete = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnDelete"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf RemoveSelectedServiceNode
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSetPrimaryMapResource() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnSetPrimaryMapResource = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnSetPrimaryMapResource"
        ctrl.CallbackArgumentsJavaScript = "'primarymapresource='+g_primaryMapResource"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf SetPrimaryMapResourceLayer
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSetMapCustomExtent() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnSetMapCustomExtent = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnSetMapCustomExtent"
        ctrl.CallbackArgumentsJavaScript = "'minXString='+g_minX+'&minYString='+g_minY+'&maxXString='+g_maxX+'&maxYString='+g_maxY"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf SetMapCustomExtent
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnClearMapExtent() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnClearMapExtent = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnClearMapExtent"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf ClearMapExtent
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSaveLayerFormatBeforeFinish() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnSaveLayerFormatBeforeFinish = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnSaveLayerFormatBeforeFinish"
        ctrl.CallbackArgumentsJavaScript = "'layerFormatAsJSON='+g_layerFormatJSON"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf SaveLayerFormatBeforeFinish
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnDisplayPreviewMap() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
        btnDisplayPreviewMap = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.ID = "btnDisplayPreviewMap"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        AddHandler ctrl.Clicked, AddressOf DisplayPreviewMap
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel1() As Label
        Dim ctrl As New Label()
        Label1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label1"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "SelectMapServicesDescription"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage1() As Image
        Dim ctrl As New Image()
        Image1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image1"
        ctrl.ImageUrl = "~/Modules/Applications/images/LayerAdd.gif"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLinkButton1() As LinkButton
        Dim ctrl As New LinkButton()
        LinkButton1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LinkButton1"
        ctrl.OnClientClick = "showDataSourceDiscoveryModalDialog();return false;"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "AddMapService"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage9() As Image
        Dim ctrl As New Image()
        Image9 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image9"
        ctrl.ImageUrl = "~/Modules/Applications/images/LayerRemove.gif"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLinkButton2() As LinkButton
        Dim ctrl As New LinkButton()
        LinkButton2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LinkButton2"
        ctrl.OnClientClick = "return doRemoveMapService();"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "RemoveMapService"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblCurrent() As Label
        Dim ctrl As New Label()
        lblCurrent = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblCurrent"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "CurrentServicesPrompt"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel6() As Label
        Dim ctrl As New Label()
        Label6 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label6"
        ctrl.ForeColor = System.Drawing.Color.Silver
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "NoLayersInApplication"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlNoLayersSelectedMsg() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        NoLayersSelectedMsg = ctrl
        ctrl.ID = "NoLayersSelectedMsg"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "border: 1px solid Silver; height:322px; width: 208px")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim noLayersLabel As Label = __BuildControlLabel6()
        parser.AddParsedSubObject(noLayersLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlSelectedMapServicesTree() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus()
        SelectedMapServicesTree = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.UseDefaultWebResources = True
        ctrl.EnableViewState = False
        ctrl.ID = "SelectedMapServicesTree"
        ctrl.Height = New Unit(322.0, UnitType.Pixel)
        ctrl.Width = New Unit(208.0, UnitType.Pixel)
        ctrl.BorderColor = System.Drawing.Color.Silver
        ctrl.BackColor = System.Drawing.Color.White
        ctrl.BorderStyle = BorderStyle.Solid
        ctrl.ForeColor = System.Drawing.Color.Black
        Dim treeFont As FontInfo = ctrl.Font
        Dim fontNames As String() = New String(0) {}
        fontNames(0) = "Verdana"
        treeFont.Names = fontNames
        ctrl.Font.Size = New FontUnit(New Unit(8.0, UnitType.Point))
        ctrl.BorderWidth = New Unit(1.0, UnitType.Pixel)
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "overflow:auto")
        AddHandler ctrl.NodeSelected, AddressOf MapServiceSelected
        AddHandler ctrl.NodeExpanded, AddressOf MapServiceExpanded
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnUp() As ImageButton
        Dim ctrl As New ImageButton()
        btnUp = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnUp"
        ctrl.ForeColor = System.Drawing.Color.FromArgb(128, 128, 255)
        ctrl.ImageUrl = "~/Modules/Applications/images/up-arrow_16x16.gif"
        ctrl.BackColor = System.Drawing.Color.Transparent
        ctrl.BorderColor = System.Drawing.Color.Transparent
        ctrl.ToolTip = Convert.ToString(GetGlobalResourceObject("ManagerResources", "MoveUpButton"), CultureInfo.CurrentCulture)
        ctrl.AlternateText = Convert.ToString(GetGlobalResourceObject("ManagerResources", "MoveUpButton"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnDown() As ImageButton
        Dim ctrl As New ImageButton()
        btnDown = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnDown"
        ctrl.ForeColor = System.Drawing.Color.FromArgb(128, 128, 255)
        ctrl.ImageUrl = "~/Modules/Applications/images/down-arrow_16x16.gif"
        ctrl.BackColor = System.Drawing.Color.Transparent
        ctrl.BorderColor = System.Drawing.Color.Transparent
        ctrl.ToolTip = Convert.ToString(GetGlobalResourceObject("ManagerResources", "MoveDownButton"), CultureInfo.CurrentCulture)
        ctrl.AlternateText = Convert.ToString(GetGlobalResourceObject("ManagerResources", "MoveDownButton"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblProperties() As Label
        Dim ctrl As New Label()
        lblProperties = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblProperties"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "MapServiceProperties"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMapServicePropertiesEditor() As Panel
        Dim ctrl As New Panel()
        MapServicePropertiesEditor = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MapServicePropertiesEditor"
        ctrl.EnableViewState = False
        ctrl.ScrollBars = ScrollBars.Auto
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            " & vbCrLf & "                                        "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLayerFormatEditor() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.LayerFormatEditor
        Dim ctrl As New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.LayerFormatEditor()
        LayerFormatEditor = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LayerFormatEditor"
        ctrl.EditorHeight = New Unit(284.0, UnitType.Pixel)
        AddHandler ctrl.ApplyChanges, AddressOf LayerDefinitionApplyChanges
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLayerDefinitionEditorPanel() As Panel
        Dim ctrl As New Panel()
        LayerDefinitionEditorPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LayerDefinitionEditorPanel"
        ctrl.EnableViewState = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim formatEditor As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.LayerFormatEditor = __BuildControlLayerFormatEditor()
        parser.AddParsedSubObject(formatEditor)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel7() As Label
        Dim ctrl As New Label()
        Label7 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label7"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "NoPropertiesForLayer"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlNoPropertiesForLayerPanel() As Panel
        Dim ctrl As New Panel()
        NoPropertiesForLayerPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "NoPropertiesForLayerPanel"
        ctrl.EnableViewState = False
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        Dim noPropertiesLabel As Label = __BuildControlLabel7()
        parser.AddParsedSubObject(noPropertiesLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLayerProperties() As Panel
        Dim ctrl As New Panel()
        LayerProperties = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LayerProperties"
        ctrl.BorderColor = System.Drawing.Color.Silver
        ctrl.BorderWidth = New Unit(1.0, UnitType.Pixel)
        ctrl.Width = New Unit(505.0, UnitType.Pixel)
        ctrl.Height = New Unit(322.0, UnitType.Pixel)
        ctrl.ScrollBars = ScrollBars.Auto
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("                                        " & vbCrLf & "                                        "))
        Dim servicePropertiesPanel As Panel = __BuildControlMapServicePropertiesEditor()
        parser.AddParsedSubObject(servicePropertiesPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim layerDefinitionPanel As Panel = __BuildControlLayerDefinitionEditorPanel()
        parser.AddParsedSubObject(layerDefinitionPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim noPropertiesPanel As Panel = __BuildControlNoPropertiesForLayerPanel()
        parser.AddParsedSubObject(noPropertiesPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel2() As Label
        Dim ctrl As New Label()
        Label2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label2"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "MapDisplayProperties"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblPrimaryMapResourcePrompt() As Label
        Dim ctrl As New Label()
        lblPrimaryMapResourcePrompt = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblPrimaryMapResourcePrompt"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "PrimaryMapResourcePrompt"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllstPrimaryMapResources() As DropDownList
        Dim ctrl As New DropDownList()
        lstPrimaryMapResources = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lstPrimaryMapResources"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:250px")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel3() As Label
        Dim ctrl As New Label()
        Label3 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label3"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "MapExtentPrompt"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrdoUseDefaultExtent() As RadioButton
        Dim ctrl As New RadioButton()
        rdoUseDefaultExtent = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rdoUseDefaultExtent"
        ctrl.GroupName = "mapExtent"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "UseDefaultExtent"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrdoUseCustomExtent() As RadioButton
        Dim ctrl As New RadioButton()
        rdoUseCustomExtent = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rdoUseCustomExtent"
        ctrl.GroupName = "mapExtent"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "UseCustomExtent"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnInitialExtentMapLaunch() As Button
        Dim ctrl As New Button()
        btnInitialExtentMapLaunch = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnInitialExtentMapLaunch"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:100px")
        ctrl.Enabled = False
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "Define"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnLaunchMapDialog() As Button
        Dim ctrl As New Button()
        btnLaunchMapDialog = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnLaunchMapDialog"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnPreviewMapDisplay() As Button
        Dim ctrl As New Button()
        btnPreviewMapDisplay = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnPreviewMapDisplay"
        ctrl.OnClientClick = "return doShowPreview();"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:100px")
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "PreviewMap"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimgMapPreviewProgress() As Image
        Dim ctrl As New Image()
        imgMapPreviewProgress = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "imgMapPreviewProgress"
        ctrl.ImageUrl = "~/Framework/images/progressBar.gif"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none; margin-top:3px;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnPrevious() As Button
        Dim ctrl As New Button()
        btnPrevious = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnPrevious"
        ctrl.OnClientClick = "if(top.ManagerApplication.IsDisplayingModalPopup)return false;parent.ApplicationBuilderWizard.PreviousWizardStep('SelectLayersStep');return false;"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "PreviousButton"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnNext() As Button
        Dim ctrl As New Button()
        btnNext = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnNext"
        ctrl.OnClientClick = "ValidateMapResources();return false;"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "NextButton"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnFinish() As Button
        Dim ctrl As New Button()
        btnFinish = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnFinish"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "Finish"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnCancel() As Button
        Dim ctrl As New Button()
        btnCancel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnCancel"
        ctrl.Text = Convert.ToString(GetGlobalResourceObject("ManagerResources", "CancelBtn"), CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim ctrl As New HtmlForm()
        form1 = ctrl
        ctrl.ID = "form1"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    "))
        Dim scriptManagerControl As ScriptManager = __BuildControlScriptManager1()
        parser.AddParsedSubObject(scriptManagerControl)
        parser.AddParsedSubObject(New LiteralControl("       " & vbCrLf & "    "))
        Dim discoveryControl As framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx = __BuildControldataSourceDiscovery()
        parser.AddParsedSubObject(discoveryControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "   "))
        Dim launchWarningButton As Button = __BuildControlbtnLaunchCoOrdinateSystemWarning()
        parser.AddParsedSubObject(launchWarningButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "   "))
        Dim launchConfirmDeleteButton As Button = __BuildControlbtnLaunchConfirmDeleteLayer()
        parser.AddParsedSubObject(launchConfirmDeleteButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "   "))
        Dim launchNoRemoveButton As Button = __BuildControlbtnLaunchNoRemoveSubLayerMsg()
        parser.AddParsedSubObject(launchNoRemoveButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "   " & vbCrLf & "   "))
        Dim warningPanel As Panel = __BuildControlCoOrdinateSystemChangedWarningPanel()
        parser.AddParsedSubObject(warningPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "   "))
        Dim warningExtender As Global.AjaxControlToolkit.ModalPopupExtender = __BuildControlLaunchCoOrdinateSystemWarning()
        parser.AddParsedSubObject(warningExtender)
        parser.AddParsedSubObject(New LiteralControl("     " & vbCrLf & "            " & vbCrLf & "    "))
        Dim noRemovePanel As Panel = __BuildControlNoRemoveSublayer()
        parser.AddParsedSubObject(noRemovePanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
        Dim noRemoveExtender As Global.AjaxControlToolkit.ModalPopupExtender = __BuildControlCantRemoveSubLayerPopupExtender()
        parser.AddParsedSubObject(noRemoveExtender)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
        Dim confirmDeletePanel As Panel = __BuildControlConfirmDeleteLayer()
        parser.AddParsedSubObject(confirmDeletePanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Dim confirmDeleteExtender As Global.AjaxControlToolkit.ModalPopupExtender = __BuildControlConfirmDeleteLayerPopupExtender()
        parser.AddParsedSubObject(confirmDeleteExtender)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
        Dim previewPanel As Panel = __BuildControlMapPreviewPanel()
        parser.AddParsedSubObject(previewPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
        Dim previewExtender As Global.AjaxControlToolkit.ModalPopupExtender = __BuildControlLaunchMapPreviewModalPopupExtender()
        parser.AddParsedSubObject(previewExtender)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Dim upCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnUpCallback()
        parser.AddParsedSubObject(upCallbackButton)
        parser.AddParsedSubObject(New LiteralControl("                                " & vbCrLf & "    "))
        Dim downCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnDownCallback()
        parser.AddParsedSubObject(downCallbackButton)
        parser.AddParsedSubObject(New LiteralControl("                                                                    " & vbCrLf & "    "))
        Dim deleteCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnDelete()
        parser.AddParsedSubObject(deleteCallbackButton)
        parser.AddParsedSubObject(New LiteralControl("                                                                                             " & vbCrLf & "    "))
        Dim primaryResourceCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnSetPrimaryMapResource()
        parser.AddParsedSubObject(primaryResourceCallbackButton)
        parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    "))
        Dim customExtentCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnSetMapCustomExtent()
        parser.AddParsedSubObject(customExtentCallbackButton)
        parser.AddParsedSubObject(New LiteralControl("        " & vbCrLf & "    "))
        Dim clearExtentCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnClearMapExtent()
        parser.AddParsedSubObject(clearExtentCallbackButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Dim saveFormatCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnSaveLayerFormatBeforeFinish()
        parser.AddParsedSubObject(saveFormatCallbackButton)
        parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    "))
        Dim previewCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnDisplayPreviewMap()
        parser.AddParsedSubObject(previewCallbackButton)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(27900, 403, True))
        Dim descriptionLabel As Label = __BuildControlLabel1()
        parser.AddParsedSubObject(descriptionLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td valign=""top"">                      " & vbCrLf & "                    <div id=""AddRemoveLayersControls"">" & vbCrLf & "                        "))
        Dim addImage As Image = __BuildControlImage1()
        parser.AddParsedSubObject(addImage)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim addLink As LinkButton = __BuildControlLinkButton1()
        parser.AddParsedSubObject(addLink)
        parser.AddParsedSubObject(New LiteralControl(" |" & vbCrLf & "                        "))
        Dim removeImage As Image = __BuildControlImage9()
        parser.AddParsedSubObject(removeImage)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim removeLink As LinkButton = __BuildControlLinkButton2()
        parser.AddParsedSubObject(removeLink)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(28303, 582, True))
        Dim currentLabel As Label = __BuildControllblCurrent()
        parser.AddParsedSubObject(currentLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <br />" & vbCrLf & "                                    "))
        Dim noLayersMessage As HtmlGenericControl = __BuildControlNoLayersSelectedMsg()
        parser.AddParsedSubObject(noLayersMessage)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <div id=""SelectedServicesSection"" style=""display:none"">" & vbCrLf & "                                        "))
        Dim servicesTree As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus = __BuildControlSelectedMapServicesTree()
        parser.AddParsedSubObject(servicesTree)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(28885, 417, True))
        Dim upButton As ImageButton = __BuildControlbtnUp()
        parser.AddParsedSubObject(upButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                           <br /><br />                                                                    " & vbCrLf & "                                           "))
        Dim downButton As ImageButton = __BuildControlbtnDown()
        parser.AddParsedSubObject(downButton)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(29302, 333, True))
        Dim propertiesLabel As Label = __BuildControllblProperties()
        parser.AddParsedSubObject(propertiesLabel)
        parser.AddParsedSubObject(New LiteralControl("                                     " & vbCrLf & "                                     <br />" & vbCrLf & "                                     "))
        Dim layerPropertiesPanel As Panel = __BuildControlLayerProperties()
        parser.AddParsedSubObject(layerPropertiesPanel)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(29635, 556, True))
        Dim displayPropertiesLabel As Label = __BuildControlLabel2()
        parser.AddParsedSubObject(displayPropertiesLabel)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(30191, 721, True))
        Dim primaryResourcePrompt As Label = __BuildControllblPrimaryMapResourcePrompt()
        parser.AddParsedSubObject(primaryResourcePrompt)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(30912, 311, True))
        Dim primaryResourceList As DropDownList = __BuildControllstPrimaryMapResources()
        parser.AddParsedSubObject(primaryResourceList)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(31223, 585, True))
        Dim extentPromptLabel As Label = __BuildControlLabel3()
        parser.AddParsedSubObject(extentPromptLabel)
        parser.AddParsedSubObject(New LiteralControl("                                                        " & vbCrLf & "                                                            </td>" & vbCrLf & "                                                            <td>" & vbCrLf & "                                                                "))
        Dim defaultExtentRadio As RadioButton = __BuildControlrdoUseDefaultExtent()
        parser.AddParsedSubObject(defaultExtentRadio)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                "))
        Dim customExtentRadio As RadioButton = __BuildControlrdoUseCustomExtent()
        parser.AddParsedSubObject(customExtentRadio)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                            </td>" & vbCrLf & "                                                            <td>" & vbCrLf & "                                                                "))
        Dim defineExtentButton As Button = __BuildControlbtnInitialExtentMapLaunch()
        parser.AddParsedSubObject(defineExtentButton)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(31808, 902, True))
        Dim launchMapDialogButton As Button = __BuildControlbtnLaunchMapDialog()
        parser.AddParsedSubObject(launchMapDialogButton)
        parser.AddParsedSubObject(New LiteralControl("                                                                                                                    " & vbCrLf & "                                                            "))
        Dim previewMapButton As Button = __BuildControlbtnPreviewMapDisplay()
        parser.AddParsedSubObject(previewMapButton)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(32710, 319, True))
        Dim progressImage As Image = __BuildControlimgMapPreviewProgress()
        parser.AddParsedSubObject(progressImage)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(33029, 1327, True))
        Dim previousButton As Button = __BuildControlbtnPrevious()
        parser.AddParsedSubObject(previousButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim nextButton As Button = __BuildControlbtnNext()
        parser.AddParsedSubObject(nextButton)
        parser.AddParsedSubObject(New LiteralControl("                                    " & vbCrLf & "                        "))
        Dim finishButton As Button = __BuildControlbtnFinish()
        parser.AddParsedSubObject(finishButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim cancelButton As Button = __BuildControlbtnCancel()
        parser.AddParsedSubObject(cancelButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>   " & vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "     </div>" & vbCrLf & "    " & vbCrLf & "    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As modules_applications_wizard_selectlayersstep_aspx)
        __ctrl.EnableEventValidation = False
        __ctrl.Theme = "SiteBuilder"
        Me.InitializeCulture()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        Dim headControl As HtmlHead = __BuildControl__control2()
        parser.AddParsedSubObject(headControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body onload=""CheckForDataSourcesChanged(document);$get('form1').setAttribute('autocomplete', 'off');"">" & vbCrLf & "    "))
        Dim formControl As HtmlForm = __BuildControlform1()
        parser.AddParsedSubObject(formControl)
        parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(34356, 263, True))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        MyBase.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        MyBase.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 2026946371
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
