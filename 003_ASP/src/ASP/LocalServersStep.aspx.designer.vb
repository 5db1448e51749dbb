Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    Public Class modules_applications_wizard_localserversstep_aspx
        Inherits Global.Modules_Applications_Wizard_LocalServersStep
        Implements System.Web.IHttpHandler

        Private Shared initialized As Boolean
        Private Shared stringResource As Object
        Private Shared fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Modules/Applications/Wizard/LocalServersStep.aspx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/Modules/Applications/Wizard/LocalServersStep.aspx"
                dependencies(1) = "~/Modules/Applications/Wizard/LocalServersStep.aspx.cs"
                fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlTitle() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Local Servers"))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlHead() As HtmlHead
            Dim ctrl As New HtmlHead("head")
            Dim title As HtmlTitle = BuildControlTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlScriptReference() As ScriptReference
            Dim ctrl As New ScriptReference()
            ctrl.Path = "~/Modules/Applications/javascript/LocalServersStep.js"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlScripts(ByVal scripts As ScriptReferenceCollection)
            Dim reference As ScriptReference = BuildControlScriptReference()
            scripts.Add(reference)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlScriptManager1() As ScriptManager
            Dim ctrl As New ScriptManager()
            ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            ctrl.EnablePageMethods = True
            BuildControlScripts(ctrl.Scripts)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControllblStepTitle() As Label
            Dim ctrl As New Label()
            lblStepTitle = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblStepTitle"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "WizardStepLocalServersTitle"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlchkCacheLayerInfoInAppState() As CheckBox
            Dim ctrl As New CheckBox()
            chkCacheLayerInfoInAppState = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkCacheLayerInfoInAppState"
            CType(ctrl, IAttributeAccessor).SetAttribute("OnClick", "saveCacheTimeOutValue();")
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ApplicationStateLayerCacheText"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlshowCacheTimeOutHelp() As LinkButton
            Dim ctrl As New LinkButton()
            showCacheTimeOutHelp = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "showCacheTimeOutHelp"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ShowHelpOptionText"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlInstructionLabel() As Label
            Dim ctrl As New Label()
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ArcGISLocalConnectionsInstruction1"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlshowLocalServerIdentityHelp() As LinkButton
            Dim ctrl As New LinkButton()
            showLocalServerIdentityHelp = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "showLocalServerIdentityHelp"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ShowHelpOptionText"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlUserNameLabel() As Label
            Dim ctrl As New Label()
            UserNameLabel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "UserNameLabel"
            ctrl.AssociatedControlID = "txtUserName"
            ctrl.Enabled = False
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "UserNamePrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlUserNameCell() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "vertical-align: top")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim nameLabel As Label = BuildControlUserNameLabel()
            parser.AddParsedSubObject(nameLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControltxtUserName() As TextBox
            Dim ctrl As New TextBox()
            txtUserName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtUserName"
            ctrl.Width = New Unit(150.0R, UnitType.Pixel)
            ctrl.Enabled = False
            ctrl.CssClass = "disabledTxtBox"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControllnkChange() As HyperLink
            Dim ctrl As New HyperLink()
            lnkChange = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkChange"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Change"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlUserNameInputCell() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "padding-top: 0px; text-align: left; vertical-align: top;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim nameBox As TextBox = BuildControltxtUserName()
            parser.AddParsedSubObject(nameBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim changeLink As HyperLink = BuildControllnkChange()
            parser.AddParsedSubObject(changeLink)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlUserCells(ByVal cells As HtmlTableCellCollection)
            Dim labelCell As HtmlTableCell = BuildControlUserNameCell()
            cells.Add(labelCell)
            Dim inputCell As HtmlTableCell = BuildControlUserNameInputCell()
            cells.Add(inputCell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlrowUser() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            rowUser = ctrl
            ctrl.ID = "rowUser"
            BuildControlUserCells(ctrl.Cells)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlPasswordLabel() As Label
            Dim ctrl As New Label()
            PasswordLabel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "PasswordLabel"
            ctrl.AssociatedControlID = "txtPassword"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "PasswordPrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlPasswordCell() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim passwordLabelControl As Label = BuildControlPasswordLabel()
            parser.AddParsedSubObject(passwordLabelControl)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControltxtPassword() As TextBox
            Dim ctrl As New TextBox()
            txtPassword = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtPassword"
            ctrl.TextMode = TextBoxMode.Password
            ctrl.Width = New Unit(150.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControllnkSave() As HyperLink
            Dim ctrl As New HyperLink()
            lnkSave = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkSave"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Save"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControllnkCancel() As HyperLink
            Dim ctrl As New HyperLink()
            lnkCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkCancel"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Cancel"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlPasswordInputCell() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align: left;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim passwordBox As TextBox = BuildControltxtPassword()
            parser.AddParsedSubObject(passwordBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                "))
            Dim saveLink As HyperLink = BuildControllnkSave()
            parser.AddParsedSubObject(saveLink)
            parser.AddParsedSubObject(New LiteralControl("                " & vbCrLf & "                                                "))
            Dim cancelLink As HyperLink = BuildControllnkCancel()
            parser.AddParsedSubObject(cancelLink)
            parser.AddParsedSubObject(New LiteralControl("                                                            " & vbCrLf & "                                            "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlPasswordCells(ByVal cells As HtmlTableCellCollection)
            Dim labelCell As HtmlTableCell = BuildControlPasswordCell()
            cells.Add(labelCell)
            Dim inputCell As HtmlTableCell = BuildControlPasswordInputCell()
            cells.Add(inputCell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlrowPassword() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            rowPassword = ctrl
            ctrl.ID = "rowPassword"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            BuildControlPasswordCells(ctrl.Cells)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlbtnPrevious() As Button
            Dim ctrl As New Button()
            btnPrevious = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnPrevious"
            ctrl.OnClientClick = "parent.ApplicationBuilderWizard.PreviousWizardStep('LocalServersStep');return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "PreviousButton"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlbtnNext() As Button
            Dim ctrl As New Button()
            btnNext = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnNext"
            ctrl.OnClientClick = "parent.ApplicationBuilderWizard.NextWizardStep('LocalServersStep'); return false;"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "NextButton"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlbtnFinish() As Button
            Dim ctrl As New Button()
            btnFinish = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnFinish"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Finish"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlbtnCancel() As Button
            Dim ctrl As New Button()
            btnCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCancel"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "CancelBtn"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlform1() As HtmlForm
            Dim ctrl As New HtmlForm()
            form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim scriptManagerControl As ScriptManager = BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManagerControl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""LocalServerPanel"" class=""applicationBuilderWizardStep"">" & vbCrLf & "    <table id=""LocalServerLayout"" class=""applicationBuilderWizardStepBody"">        " & vbCrLf & "        <tr>" & vbCrLf & "            <td>" & vbCrLf & "                "))
            Dim titleLabel As Label = BuildControllblStepTitle()
            parser.AddParsedSubObject(titleLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(19279, 329, True))
            Dim cacheCheckBox As CheckBox = BuildControlchkCacheLayerInfoInAppState()
            parser.AddParsedSubObject(cacheCheckBox)
            parser.AddParsedSubObject(New LiteralControl("&nbsp" & vbCrLf & "                            "))
            Dim cacheHelpLink As LinkButton = BuildControlshowCacheTimeOutHelp()
            parser.AddParsedSubObject(cacheHelpLink)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(19608, 391, True))
            Dim instructionLabel As Label = BuildControlInstructionLabel()
            parser.AddParsedSubObject(instructionLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            Dim identityHelpLink As LinkButton = BuildControlshowLocalServerIdentityHelp()
            parser.AddParsedSubObject(identityHelpLink)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(19999, 408, True))
            Dim userRow As HtmlTableRow = BuildControlrowUser()
            parser.AddParsedSubObject(userRow)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            Dim passwordRow As HtmlTableRow = BuildControlrowPassword()
            parser.AddParsedSubObject(passwordRow)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(20407, 457, True))
            Dim previousButton As Button = BuildControlbtnPrevious()
            parser.AddParsedSubObject(previousButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Dim nextButton As Button = BuildControlbtnNext()
            parser.AddParsedSubObject(nextButton)
            parser.AddParsedSubObject(New LiteralControl("                    " & vbCrLf & "                    "))
            Dim finishButton As Button = BuildControlbtnFinish()
            parser.AddParsedSubObject(finishButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Dim cancelButton As Button = BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </div>        " & vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>    " & vbCrLf & "    </div>    " & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As modules_applications_wizard_localserversstep_aspx)
            page.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim head As HtmlHead = BuildControlHead()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body onload=""CheckForLocalServerConnections(document, true);$get('form1').setAttribute('autocomplete', 'off');"">" & vbCrLf & "    "))
            Dim form As HtmlForm = BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "    <script type=""text/javascript"" language=""javascript"">    " & vbCrLf & "        if(Sys.Browser.agent == Sys.Browser.Firefox) // " & vbCrLf & "            $get('btnNext').focus();" & vbCrLf & "    </script>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            MyBase.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
            MyBase.AddWrappedFileDependencies(fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1015243896
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
