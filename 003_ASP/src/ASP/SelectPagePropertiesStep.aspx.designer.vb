Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    Public Class modules_applications_wizard_selectpagepropertiesstep_aspx
        Inherits Global.Modules_Applications_Wizard_SelectPagePropertiesStep
        Implements System.Web.IHttpHandler

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Modules/Applications/Wizard/SelectPagePropertiesStep.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/Modules/Applications/Wizard/SelectPagePropertiesStep.aspx"
                dependencies(1) = "~/Modules/Applications/Wizard/SelectPagePropertiesStep.aspx.vb"
                __fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As HtmlTitle
            Dim ctrl As HtmlTitle = New HtmlTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Select Page Properties"))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlHead
            Dim ctrl As HtmlHead = New HtmlHead("head")
            Dim title As HtmlTitle = Me.__BuildControl__control3()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            parser.AddParsedSubObject(New LiteralControl("        " & vbCrLf & _
                "    <style type=""text/css"">" & vbCrLf & _
                "      .gridheader th {border-bottom: #507CD1 1px solid;}" & vbCrLf & _
                "      .hidden th {display:none;}" & vbCrLf & _
                "    </style>" & vbCrLf))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control5() As ScriptReference
            Dim ctrl As ScriptReference = New ScriptReference()
            ctrl.Path = "~/Modules/Applications/javascript/SelectPagePropertiesStep.js"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control6() As ScriptReference
            Dim ctrl As ScriptReference = New ScriptReference()
            ctrl.Path = "~/Modules/Applications/javascript/ESRI.ADF.UI.PropertyPanel.js"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control7() As ScriptReference
            Dim ctrl As ScriptReference = New ScriptReference()
            ctrl.Path = "~/Modules/Applications/javascript/ESRI.ADF.UI.MenuLinksGrid.js"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control4(ByVal __ctrl As ScriptReferenceCollection)
            Dim stepScript As ScriptReference = Me.__BuildControl__control5()
            __ctrl.Add(stepScript)
            Dim propertyPanelScript As ScriptReference = Me.__BuildControl__control6()
            __ctrl.Add(propertyPanelScript)
            Dim menuLinksGridScript As ScriptReference = Me.__BuildControl__control7()
            __ctrl.Add(menuLinksGridScript)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlScriptManager1() As ScriptManager
            Dim ctrl As ScriptManager = New ScriptManager()
            Me.ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            ctrl.AsyncPostBackTimeout = 75000
            ctrl.EnablePageMethods = True
            Me.__BuildControl__control4(ctrl.Scripts)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblHeader() As Label
            Dim ctrl As Label = New Label()
            Me.lblHeader = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblHeader"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "PickThemeHeader"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control9() As System.Web.UI.WebControls.Image
            Dim ctrl As System.Web.UI.WebControls.Image = New System.Web.UI.WebControls.Image()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "imgItem"
            ctrl.Height = New Unit(50.0R, UnitType.Pixel)
            ctrl.Width = New Unit(398.0R, UnitType.Pixel)
            ctrl.BorderStyle = BorderStyle.None
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control8(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            Dim itemImage As System.Web.UI.WebControls.Image = Me.__BuildControl__control9()
            parser.AddParsedSubObject(itemImage)
            parser.AddParsedSubObject(New LiteralControl("              " & vbCrLf & "                        "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlimageList() As DataList
            Dim ctrl As DataList = New DataList()
            Me.imageList = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control8))
            ctrl.ID = "imageList"
            ctrl.CellPadding = 0
            ctrl.SelectedItemStyle.BorderStyle = BorderStyle.None
            ctrl.ItemStyle.BorderStyle = BorderStyle.None
            ctrl.AlternatingItemStyle.BorderStyle = BorderStyle.None
            ctrl.BorderStyle = BorderStyle.None
            ctrl.SeparatorStyle.BorderStyle = BorderStyle.None
            ctrl.EditItemStyle.BorderStyle = BorderStyle.None
            AddHandler ctrl.ItemDataBound, AddressOf Me.imageList_ItemDataBound
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlpnlImageList() As Panel
            Dim ctrl As Panel = New Panel()
            Me.pnlImageList = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlImageList"
            ctrl.Height = New Unit(250.0R, UnitType.Pixel)
            ctrl.Width = New Unit(416.0R, UnitType.Pixel)
            ctrl.ScrollBars = ScrollBars.Vertical
            ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
            ctrl.BorderStyle = BorderStyle.Solid
            ctrl.BorderColor = System.Drawing.Color.Black
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                      "))
            Dim list As DataList = Me.__BuildControlimageList()
            parser.AddParsedSubObject(list)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnThemeCancel() As Button
            Dim ctrl As Button = New Button()
            Me.btnThemeCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnThemeCancel"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Cancel"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlpnlThemeSelector() As Panel
            Dim ctrl As Panel = New Panel()
            Me.pnlThemeSelector = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlThemeSelector"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.BackColor = System.Drawing.Color.White
            ctrl.DefaultButton = "btnThemeCancel"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "        <table id=""pnlThemeSelectorLayout"" cellpadding=""10"">" & vbCrLf & _
                "            <tr class=""modalDialogHeaderRow"">" & vbCrLf & _
                "                <td> " & vbCrLf & _
                "                    "))
            Dim header As Label = Me.__BuildControllblHeader()
            parser.AddParsedSubObject(header)
            parser.AddParsedSubObject(New LiteralControl("                                " & vbCrLf & _
                "                </td>" & vbCrLf & _
                "            </tr>  " & vbCrLf & _
                "            <tr>" & vbCrLf & _
                "                <td>" & vbCrLf & _
                "                    "))
            Dim imagePanel As Panel = Me.__BuildControlpnlImageList()
            parser.AddParsedSubObject(imagePanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                </td>" & vbCrLf & _
                "            </tr>" & vbCrLf & _
                "            <tr>" & vbCrLf & _
                "                <td align=""right"">" & vbCrLf & _
                "                    "))
            Dim cancelButton As Button = Me.__BuildControlbtnThemeCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                </td>" & vbCrLf & _
                "            </tr>" & vbCrLf & _
                "        </table>" & vbCrLf & _
                "        " & vbCrLf & _
                "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnShowThemeSelector() As Button
            Dim ctrl As Button = New Button()
            Me.btnShowThemeSelector = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnShowThemeSelector"
            ctrl.EnableViewState = False
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLaunchThemeSelectorModalPopupExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As AjaxControlToolkit.ModalPopupExtender = New AjaxControlToolkit.ModalPopupExtender()
            Me.LaunchThemeSelectorModalPopupExtender = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LaunchThemeSelectorModalPopupExtender"
            ctrl.EnableViewState = False
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.CancelControlID = "btnThemeCancel"
            ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
            ctrl.X = 40
            ctrl.Y = 30
            ctrl.TargetControlID = "btnShowThemeSelector"
            ctrl.PopupControlID = "pnlThemeSelector"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblStepTitle() As Label
            Dim ctrl As Label = New Label()
            Me.lblStepTitle = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblStepTitle"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "PagePropertiesHeader"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel4() As Label
            Dim ctrl As Label = New Label()
            Me.Label4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label4"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "TitleText"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtTitle() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtTitle = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Width = New Unit(410.0R, UnitType.Pixel)
            ctrl.ID = "txtTitle"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control10() As Label
            Dim ctrl As Label = New Label()
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ThemePrompt"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel2() As Label
            Dim ctrl As Label = New Label()
            Me.Label2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label2"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "position:fixed; left:425px; top:132px; z-index:10")
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ChangeTheme"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblLink1() As Label
            Dim ctrl As Label = New Label()
            Me.lblLink1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblLink1"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WebPageLinksPrompt"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlmenuGridPlaceHolder() As PlaceHolder
            Dim ctrl As PlaceHolder = New PlaceHolder()
            Me.menuGridPlaceHolder = ctrl
            ctrl.ID = "menuGridPlaceHolder"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnPrevious() As Button
            Dim ctrl As Button = New Button()
            Me.btnPrevious = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnPrevious"
            ctrl.OnClientClick = "parent.ApplicationBuilderWizard.PreviousWizardStep('SelectPagePropertiesStep');return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "PreviousButton"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnNext() As Button
            Dim ctrl As Button = New Button()
            Me.btnNext = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnNext"
            ctrl.OnClientClick = "parent.ApplicationBuilderWizard.NextWizardStep('SelectPagePropertiesStep');return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "NextButton"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnFinish() As Button
            Dim ctrl As Button = New Button()
            Me.btnFinish = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnFinish"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Finish"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCancel() As Button
            Dim ctrl As Button = New Button()
            Me.btnCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCancel"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "CancelBtn"), CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As HtmlForm = New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim scriptManager As ScriptManager = Me.__BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim themeSelector As Panel = Me.__BuildControlpnlThemeSelector()
            parser.AddParsedSubObject(themeSelector)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim showThemeSelector As Button = Me.__BuildControlbtnShowThemeSelector()
            parser.AddParsedSubObject(showThemeSelector)
            parser.AddParsedSubObject(New LiteralControl("                                                                " & vbCrLf & "    "))
            Dim popupExtender As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlLaunchThemeSelectorModalPopupExtender()
            parser.AddParsedSubObject(popupExtender)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(36258, 343, True))
            Dim stepTitle As Label = Me.__BuildControllblStepTitle()
            parser.AddParsedSubObject(stepTitle)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(36601, 319, True))
            Dim titleLabel As Label = Me.__BuildControlLabel4()
            parser.AddParsedSubObject(titleLabel)
            parser.AddParsedSubObject(New LiteralControl("                    " & vbCrLf & _
                "                            </td>    " & vbCrLf & _
                "                            <td>" & vbCrLf & _
                "                                "))
            Dim titleBox As TextBox = Me.__BuildControltxtTitle()
            parser.AddParsedSubObject(titleBox)
            parser.AddParsedSubObject(New LiteralControl("                " & vbCrLf & _
                "                            </td>                            " & vbCrLf & _
                "                        </tr>" & vbCrLf & _
                "                        <tr>" & vbCrLf & _
                "                            <td>" & vbCrLf & _
                "                                "))
            Dim themePrompt As Label = Me.__BuildControl__control10()
            parser.AddParsedSubObject(themePrompt)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(36920, 358, True))
            Dim changeTheme As Label = Me.__BuildControlLabel2()
            parser.AddParsedSubObject(changeTheme)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(37278, 321, True))
            Dim linksPrompt As Label = Me.__BuildControllblLink1()
            parser.AddParsedSubObject(linksPrompt)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & _
                "                            <td style=""vertical-align: middle;"">                                    " & vbCrLf & _
                "                                 "))
            Dim menuGrid As PlaceHolder = Me.__BuildControlmenuGridPlaceHolder()
            parser.AddParsedSubObject(menuGrid)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(37599, 341, True))
            Dim previousButton As Button = Me.__BuildControlbtnPrevious()
            parser.AddParsedSubObject(previousButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Dim nextButton As Button = Me.__BuildControlbtnNext()
            parser.AddParsedSubObject(nextButton)
            parser.AddParsedSubObject(New LiteralControl("                    " & vbCrLf & "                        "))
            Dim finishButton As Button = Me.__BuildControlbtnFinish()
            parser.AddParsedSubObject(finishButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Dim cancelButton As Button = Me.__BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                    </div>        " & vbCrLf & _
                "                </td>" & vbCrLf & _
                "            </tr>" & vbCrLf & _
                "          </table>" & vbCrLf & _
                "      </div>" & vbCrLf & _
                "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As modules_applications_wizard_selectpagepropertiesstep_aspx)
            __ctrl.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & _
                "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & _
                "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim head As HtmlHead = Me.__BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "<body onload=""$get('form1').setAttribute('autocomplete', 'off');"">" & vbCrLf & _
                "    "))
            Dim form As HtmlForm = Me.__BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "    <script language=""javascript"" type=""text/javascript"">" & vbCrLf & _
                "        Sys.Application.add_init(attachEventsForMenuLinksGrid);" & vbCrLf & _
                "        if(Sys.Browser.agent == Sys.Browser.Firefox) // " & vbCrLf & _
                "            $get('btnNext').focus();" & vbCrLf & _
                "    </script>" & vbCrLf & _
                "</body>" & vbCrLf & _
                "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            MyBase.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            MyBase.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1407833561
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
