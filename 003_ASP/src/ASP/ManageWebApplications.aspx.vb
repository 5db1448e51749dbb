' Builds the server control tree of the page that manages web applications and wires its client
' callbacks. FrameworkInitialize registers a shared string resource and then calls
' __BuildControlTree, which sets theme and culture before it calls __BuildControlform1. That
' method calls one builder per control. Each builder creates its control, stores it in the
' base-class field of the same name, sets its properties and adds its children in markup order.
' Client script reaches the server through hidden CallbackButtons, whose Clicked events go to
' base-class handlers. Hidden dialog panels are opened through ModalPopupExtenders.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    Partial Public Class modules_applications_managewebapplications_aspx
        Inherits Global.Applications_ManageWebApplications
        Implements System.Web.IHttpHandler, System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Guards the one-time setup in the constructor. It stays False until an instance has
        ''' loaded the string resource and the dependency list, and every later instance then skips
        ''' that block.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Shared handle to the page's string resource, read once by the constructor.
        ''' FrameworkInitialize registers it so that each CreateResourceBasedLiteralControl call in
        ''' the builders can copy a markup block out of it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Shared wrapped form of the page's file dependencies. It is built once and attached to
        ''' every request in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Sets the virtual path on every instance, because it is an instance property, but fills
        ''' the shared fields only while __initialized is False. The flag is set last, so an
        ''' exception from ReadStringResource or GetWrappedFileDependencies leaves it False and the
        ''' next construction retries the whole block.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Modules/Applications/ManageWebApplications.aspx"
            If Not __initialized Then
                ' Must run before any instance reaches FrameworkInitialize, which passes this
                ' value to SetStringResourcePointer.
                __stringResource = Me.ReadStringResource()
                ' New String(1) gives an upper bound of 1, so the array has exactly two slots,
                ' indexes 0 and 1, filled by the next two lines.
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/Modules/Applications/ManageWebApplications.aspx"
                dependencies(1) = "~/Modules/Applications/ManageWebApplications.aspx.cs"
                ' The two paths are wrapped once here and shared by every later request through
                ' __fileDependencies.
                __fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Builds the title element. Its text is a fixed literal, not a global resource, so unlike
        ''' the labels it does not follow the request culture.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlTitle
            Dim ctrl As HtmlTitle = New HtmlTitle()
            Dim parser As IParserAccessor = ctrl
            ' The title text is added as a parsed child, so it renders between the title tags.
            parser.AddParsedSubObject(New LiteralControl("Manage Web Applications"))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the head element and stores it in Head1. The title is added first, then a markup
        ''' block from the string resource. That block can be read only because
        ''' SetStringResourcePointer ran in FrameworkInitialize before the tree was built.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlHead1() As HtmlHead
            Dim ctrl As HtmlHead = New HtmlHead("head")
            Head1 = ctrl
            ctrl.ID = "Head1"
            Dim title As HtmlTitle = __BuildControl__control2()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(10319, 266, True))
            Return ctrl
        End Function

        ''' <summary>
        ''' Creates the ScriptManager. The form adds it as its first child, ahead of the
        ''' CallbackButtons and ModalPopupExtenders, because the script-based controls need a
        ''' ScriptManager that appears before them on the page.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlScriptManager1() As ScriptManager
            Dim ctrl As ScriptManager = New ScriptManager()
            ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            Return ctrl
        End Function

        ''' <summary>
        ''' Hidden callback button that changes the page of the site list.
        ''' CallbackArgumentsJavaScript is a script expression evaluated in the browser when the
        ''' button fires. With SiteManager.CurrentPageNumber at 3 it yields the argument string
        ''' pagenumber=3, which reaches the base-class SwitchPageNumber handler through Clicked.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSwitchPageNumber() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnSwitchPageNumber = ctrl
            ' Applies the stylesheet-theme skin before the property settings below, so each
            ' explicit setting that follows overrides the skin. Every skinned builder in this
            ' class keeps this order.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnSwitchPageNumber"
            ctrl.CallbackArgumentsJavaScript = "'pagenumber='+SiteManager.CurrentPageNumber"
            ' Written as a raw style attribute. The button is never displayed, so script has to
            ' trigger it.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ' The handler is attached inside the builder, so it is present on every request,
            ' including the callback requests that raise Clicked.
            AddHandler ctrl.Clicked, AddressOf SwitchPageNumber
            Return ctrl
        End Function

        ''' <summary>
        ''' Hidden callback that renames a site. The argument joins two client values: with
        ''' SiteManager.CurrentEditSiteID at 7 and g_newname holding Sales, the string is
        ''' siteID=7&amp;newname=Sales, handed to RenameSite.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRenameSite() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnRenameSite = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnRenameSite"
            ctrl.CallbackArgumentsJavaScript = "'siteID='+SiteManager.CurrentEditSiteID+'&newname='+g_newname"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf RenameSite
            Return ctrl
        End Function

        ''' <summary>
        ''' Sends only the edited site's id, for example siteID=7, to ValidateSiteBeforeEdit.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnValidateSiteBeforeEdit() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnValidateSiteBeforeEdit = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnValidateSiteBeforeEdit"
            ctrl.CallbackArgumentsJavaScript = "'siteID='+SiteManager.CurrentEditSiteID"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf ValidateSiteBeforeEdit
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the same argument as the edit check. The only difference is the Clicked handler,
        ''' ValidateSiteBeforeSecuring, so a change to one argument string usually belongs in both.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnValidateSiteBeforeSecuring() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnValidateSiteBeforeSecuring = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnValidateSiteBeforeSecuring"
            ctrl.CallbackArgumentsJavaScript = "'siteID='+SiteManager.CurrentEditSiteID"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf ValidateSiteBeforeSecuring
            Return ctrl
        End Function

        ''' <summary>
        ''' Unlike rename and the two validation buttons, delete, restart and copy read the site
        ''' from g_siteID rather than SiteManager.CurrentEditSiteID, and they add the current page
        ''' number. With g_siteID at 12 on page 2 this argument is siteID=12&amp;pageNumber=2.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnDeleteSite() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnDeleteSite = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnDeleteSite"
            ctrl.CallbackArgumentsJavaScript = "'siteID='+g_siteID+'&pageNumber='+SiteManager.CurrentPageNumber"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf DeleteSite
            Return ctrl
        End Function

        ''' <summary>
        ''' Sends the same siteID and pageNumber pair as the delete button. Only the handler,
        ''' RestartSite, differs.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnRestartSite() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnRestartSite = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnRestartSite"
            ctrl.CallbackArgumentsJavaScript = "'siteID='+g_siteID+'&pageNumber='+SiteManager.CurrentPageNumber"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf RestartSite
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the new name to the delete-style argument. With g_siteID 12, page 2 and g_newname
        ''' Copy1 it sends siteID=12&amp;pageNumber=2&amp;newname=Copy1 to CopySite.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCopySite() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnCopySite = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnCopySite"
            ctrl.CallbackArgumentsJavaScript = "'siteID='+g_siteID+'&pageNumber='+SiteManager.CurrentPageNumber+'&newname='+g_newname"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf CopySite
            Return ctrl
        End Function

        ''' <summary>
        ''' Sends the site, the template language and SiteManager._isApplyingSecurity. The string
        ''' concatenation turns each value into text, so a boolean flag arrives as true or false, as
        ''' in siteID=12&amp;templateLanguage=...&amp;isApplyingSecurity=false.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnUpgradeSite() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnUpgradeSite = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnUpgradeSite"
            ctrl.CallbackArgumentsJavaScript = "'siteID='+g_siteID+'&templateLanguage='+g_templateLanguage+'&isApplyingSecurity='+SiteManager._isApplyingSecurity"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf UpgradeSite
            Return ctrl
        End Function

        ''' <summary>
        ''' This CallbackButton has no CallbackArgumentsJavaScript, so MigrateAllSites gets no
        ''' client-built argument string.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnMigrateAllSites() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            btnMigrateAllSites = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.UseDefaultWebResources = True
            ctrl.ID = "btnMigrateAllSites"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf MigrateAllSites
            Return ctrl
        End Function

        ''' <summary>
        ''' Header of the edit warning dialog. The bold text comes from the ManagerResources global
        ''' resource in the current culture, which InitializeCulture set before any builder ran.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel1() As Label
            Dim ctrl As Label = New Label()
            Label1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label1"
            ctrl.Font.Bold = True
            ' Convert.ToString returns an empty string when the resource lookup yields Nothing, so
            ' a missing key renders blank text instead of throwing. The same holds for every
            ' resource-backed label and button here.
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ArcGISServerManager"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControllblErrorInfo() As Label
            Dim ctrl As Label = New Label()
            lblErrorInfo = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblErrorInfo"
            ' Width is fixed at 370 pixels, independent of the resource text that follows.
            ctrl.Width = New Unit(370.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "SiteEditedExternally"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Yes and No are plain Buttons with no OnClientClick. WarnAboutEditExtender names them as
        ''' its OK and cancel controls, so the extender handles their clicks in the browser to close
        ''' the popup.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnYes() As Button
            Dim ctrl As Button = New Button()
            btnYes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnYes"
            ctrl.CssClass = "button"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Yes"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnNo() As Button
            Dim ctrl As Button = New Button()
            btnNo = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnNo"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.CssClass = "button"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "No"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Edit warning dialog: a white panel, hidden until WarnAboutEditExtender shows it, laid
        ''' out as a three-row table of header, message and the Yes/No buttons. Inside it, Enter
        ''' acts as the Yes button through DefaultButton. That property holds a control ID, so it
        ''' must keep matching btnYes.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlWarnBeforeEditingPanel() As Panel
            Dim ctrl As Panel = New Panel()
            WarnBeforeEditingPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "WarnBeforeEditingPanel"
            ctrl.BackColor = System.Drawing.Color.White
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.DefaultButton = "btnYes"
            Dim parser As IParserAccessor = ctrl
            ' The literal markup pieces and the controls between them are added in strict
            ' sequence. Together they form one table, so a piece moved out of order breaks the
            ' table.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""WarningLayout"" cellpadding=""10"">            " & vbCrLf & "            <tr class=""modalDialogHeaderRow"">" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim headerLabel As Label = __BuildControlLabel1()
            parser.AddParsedSubObject(headerLabel)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim errorInfoLabel As Label = __BuildControllblErrorInfo()
            parser.AddParsedSubObject(errorInfoLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <br /><br />        " & vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""right"">" & vbCrLf & "                    "))
            Dim yesButton As Button = __BuildControlbtnYes()
            parser.AddParsedSubObject(yesButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                    "))
            Dim noButton As Button = __BuildControlbtnNo()
            parser.AddParsedSubObject(noButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "         </table>" & vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Hidden target control for WarnAboutEditExtender. The extender needs a target to attach
        ''' to, and since this button is never displayed, the warning opens only when script drives
        ''' it.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnModalWarning() As Button
            Dim ctrl As Button = New Button()
            btnModalWarning = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnModalWarning"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        ''' <summary>
        ''' Pairs the hidden btnModalWarning with WarnBeforeEditingPanel. The IDs are plain strings
        ''' matched against controls in the same naming container, so renaming any of these controls
        ''' means updating these strings.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlWarnAboutEditExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As AjaxControlToolkit.ModalPopupExtender = New AjaxControlToolkit.ModalPopupExtender()
            WarnAboutEditExtender = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "WarnAboutEditExtender"
            ' X and Y place the popup at 100 and 150 pixels instead of the extender's default
            ' placement. The incompatible, copy and migrate dialogs use the same pair.
            ctrl.X = 100
            ctrl.Y = 150
            ctrl.TargetControlID = "btnModalWarning"
            ctrl.PopupControlID = "WarnBeforeEditingPanel"
            ctrl.CancelControlID = "btnNo"
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.OkControlID = "btnYes"
            ' Cancel closes the popup and then calls StopModalPopUp on ManagerApplication in the
            ' top window.
            ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
            ' OK closes the popup and then calls SiteManager.GoToWizardPage.
            ctrl.OnOkScript = "SiteManager.GoToWizardPage()"
            Return ctrl
        End Function

        ''' <summary>
        ''' Bold header of the incompatible application dialog.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel2() As Label
            Dim ctrl As Label = New Label()
            Label2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label2"
            ctrl.Font.Bold = True
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "UpgradeWebApplication"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControldesc() As Label
            Dim ctrl As Label = New Label()
            desc = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "desc"
            ' Description text explaining the incompatibility, read in the current culture.
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "IncompatibleVersionDescription"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel15() As Label
            Dim ctrl As Label = New Label()
            Label15 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label15"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "UpgradePrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' A Literal rather than a Label, so its text renders without a wrapping element, inline
        ''' before the template list. It is also the only text control in this dialog with no skin
        ''' applied.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlLiteral2() As Literal
            Dim ctrl As Literal = New Literal()
            Literal2 = ctrl
            ctrl.ID = "Literal2"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "TemplatePrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' No items are added here, so the list renders empty unless items are added later in the
        ''' request.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControllstAvailableTemplates() As DropDownList
            Dim ctrl As DropDownList = New DropDownList()
            lstAvailableTemplates = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lstAvailableTemplates"
            Return ctrl
        End Function

        ''' <summary>
        ''' Progress image for the upgrade, hidden with display:none until script reveals it. It
        ''' shares its image file with the copy and migrate progress images.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlimgUgradeMigrateProgressBar() As Image
            Dim ctrl As Image = New Image()
            imgUgradeMigrateProgressBar = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "imgUgradeMigrateProgressBar"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.ImageUrl = "~/Framework/images/progressBar.gif"
            Return ctrl
        End Function

        ''' <summary>
        ''' Client-only button. OnClientClick calls SiteManager.UpgradeCurrentApp and returns false,
        ''' which cancels the form submit, so no postback occurs.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnUpgradeApp() As Button
            Dim ctrl As Button = New Button()
            btnUpgradeApp = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnUpgradeApp"
            ctrl.OnClientClick = "SiteManager.UpgradeCurrentApp();return false;"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Yes"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Cancel of the upgrade dialog. IncompatibleAppDialogExtender names it as its cancel
        ''' control.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnIncompatibleCancel() As Button
            Dim ctrl As Button = New Button()
            btnIncompatibleCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnIncompatibleCancel"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "No"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Upgrade dialog for incompatible applications. It holds the header, description, prompt,
        ''' a template language row, the hidden progress image and the Yes/No buttons, joined by
        ''' markup literals and string-resource blocks. The table style fixes its width at 450
        ''' pixels, and Enter triggers btnUpgradeApp.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlIncompatibleWebApplicacationDialog() As Panel
            Dim ctrl As Panel = New Panel()
            IncompatibleWebApplicacationDialog = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "IncompatibleWebApplicacationDialog"
            ctrl.BackColor = System.Drawing.Color.White
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.DefaultButton = "btnUpgradeApp"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""IncompatibilityLayout"" cellpadding=""10"" style=""width:450px"">" & vbCrLf & "            <tr class=""modalDialogHeaderRow"">" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim headerLabel As Label = __BuildControlLabel2()
            parser.AddParsedSubObject(headerLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    <table style=""width:100%"">" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim descLabel As Label = __BuildControldesc()
            parser.AddParsedSubObject(descLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim promptLabel As Label = __BuildControlLabel15()
            parser.AddParsedSubObject(promptLabel)
            ' The row opened here carries the plain HTML id templateLanguageRow. It is not a
            ' server control and has no field.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr id=""templateLanguageRow"">" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim templatePrompt As Literal = __BuildControlLiteral2()
            parser.AddParsedSubObject(templatePrompt)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
            Dim templatesList As DropDownList = __BuildControllstAvailableTemplates()
            parser.AddParsedSubObject(templatesList)
            ' Markup blocks from the string resource separate the list, the progress image and the
            ' buttons. Their place in this sequence decides where each control renders.
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(10585, 422, True))
            Dim progressImage As Image = __BuildControlimgUgradeMigrateProgressBar()
            parser.AddParsedSubObject(progressImage)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(11007, 288, True))
            Dim upgradeButton As Button = __BuildControlbtnUpgradeApp()
            parser.AddParsedSubObject(upgradeButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim cancelButton As Button = __BuildControlbtnIncompatibleCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl("                                   " & vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>                    " & vbCrLf & "                </td>" & vbCrLf & "            </tr>            " & vbCrLf & "        </table>" & vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Copy icon. The context menu entries each pair an image like this with a resource-backed
        ''' label.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlImage12() As Image
            Dim ctrl As Image = New Image()
            Image12 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image12"
            ctrl.ImageUrl = "~/Framework/images/copy-cm_16x16.gif"
            Return ctrl
        End Function

        ''' <summary>
        ''' Copy entry text. The label and the icons around it are server controls, but the rows and
        ''' anchors wrapping them are markup.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel10() As Label
            Dim ctrl As Label = New Label()
            Label10 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label10"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Copy"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlImage2() As Image
            Dim ctrl As Image = New Image()
            Image2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image2"
            ctrl.ImageUrl = "~/Framework/images/delete_16x16.png"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel7() As Label
            Dim ctrl As Label = New Label()
            Label7 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label7"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Delete"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlImage3() As Image
            Dim ctrl As Image = New Image()
            Image3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image3"
            ctrl.ImageUrl = "~/Framework/images/rename-cm_16x16.gif"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel8() As Label
            Dim ctrl As Label = New Label()
            Label8 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label8"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Rename"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlImage5() As Image
            Dim ctrl As Image = New Image()
            Image5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image5"
            ctrl.ImageUrl = "~/Framework/images/restart_16x16.png"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel3() As Label
            Dim ctrl As Label = New Label()
            Label3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label3"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Restart"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Lock icon shown in the first cell of the permissions row. Its path lies under the
        ''' Security module, not the Framework images used by the other entries.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlimgLockIcon() As Image
            Dim ctrl As Image = New Image()
            imgLockIcon = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "imgLockIcon"
            ctrl.ImageUrl = "~/Modules/Security/images/service-locked-cm_16x16.gif"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds a table cell with no ID and no field, reachable only through the row it is added
        ''' to. VAlign middle keeps the icon centred against the link cell.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control4() As HtmlTableCell
            Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
            ctrl.VAlign = "middle"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Dim lockIcon As Image = __BuildControlimgLockIcon()
            parser.AddParsedSubObject(lockIcon)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel11() As Label
            Dim ctrl As Label = New Label()
            Label11 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label11"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Permissions"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Second cell of the permissions row. It holds an anchor with href # whose onclick calls
        ''' SiteManager.EditPermissionsForSelectedApplication and returns false, so the browser does
        ''' not follow the # link.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control5() As HtmlTableCell
            Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
            ctrl.VAlign = "middle"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("                                                                " & vbCrLf & "                        <a id=""EditPermissionsLink"" href=""#"" onclick=""SiteManager.EditPermissionsForSelectedApplication();return false;"">" & vbCrLf & "                            "))
            Dim permissionsLabel As Label = __BuildControlLabel11()
            parser.AddParsedSubObject(permissionsLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </a>                                                                " & vbCrLf & "                    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Fills the permissions row's cells, icon cell then link cell. The order of the Add calls
        ''' is the column order.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Sub __BuildControl__control3(ByVal __ctrl As HtmlTableCellCollection)
            Dim iconCell As HtmlTableCell = __BuildControl__control4()
            __ctrl.Add(iconCell)
            Dim linkCell As HtmlTableCell = __BuildControl__control5()
            __ctrl.Add(linkCell)
        End Sub

        ''' <summary>
        ''' The permissions entry is a server HtmlTableRow with an ID and a field. It is the only
        ''' context menu row that is a server control; the other rows are plain markup.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControleditPermissionsRow() As HtmlTableRow
            Dim ctrl As HtmlTableRow = New HtmlTableRow()
            editPermissionsRow = ctrl
            ctrl.ID = "editPermissionsRow"
            ' Cells go into the row's Cells collection, not through IParserAccessor, because an
            ' HtmlTableRow takes table cells as its children.
            __BuildControl__control3(ctrl.Cells)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlImage4() As Image
            Dim ctrl As Image = New Image()
            Image4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image4"
            ctrl.ImageUrl = "~/Framework/images/edit-cm_16x16.gif"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel9() As Label
            Dim ctrl As Label = New Label()
            Label9 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label9"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Edit"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Context menu panel, hidden by default, coloured through explicit back and border
        ''' colours. The copy, delete, rename and restart entries come first, then the permissions
        ''' row, then edit; each pairs an image and a label wrapped by string-resource markup.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlApplicationsContextMenu() As Panel
            Dim ctrl As Panel = New Panel()
            ApplicationsContextMenu = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ApplicationsContextMenu"
            ctrl.BackColor = System.Drawing.Color.FromArgb(154, 177, 201)
            ctrl.BorderColor = System.Drawing.Color.White
            ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
            ' The raw style adds padding and white text alongside the typed colour settings.
            ' display:none keeps the menu hidden until script changes it.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none; padding:3px; color: White")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""ContextMenuLayout"" style=""text-decoration:none"">" & vbCrLf & "            <tbody>                " & vbCrLf & "                <tr>" & vbCrLf & "                    <td valign=""middle"">" & vbCrLf & "                        "))
            Dim copyImage As Image = __BuildControlImage12()
            parser.AddParsedSubObject(copyImage)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(11295, 277, True))
            Dim copyLabel As Label = __BuildControlLabel10()
            parser.AddParsedSubObject(copyLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </a>                                                                " & vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td valign=""middle"">" & vbCrLf & "                        "))
            Dim deleteImage As Image = __BuildControlImage2()
            parser.AddParsedSubObject(deleteImage)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(11572, 281, True))
            Dim deleteLabel As Label = __BuildControlLabel7()
            parser.AddParsedSubObject(deleteLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </a>                                                                " & vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td valign=""middle"">" & vbCrLf & "                        "))
            Dim renameImage As Image = __BuildControlImage3()
            parser.AddParsedSubObject(renameImage)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(11853, 281, True))
            Dim renameLabel As Label = __BuildControlLabel8()
            parser.AddParsedSubObject(renameLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </a>                                                                " & vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td valign=""middle"">" & vbCrLf & "                        "))
            Dim restartImage As Image = __BuildControlImage5()
            parser.AddParsedSubObject(restartImage)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(12134, 274, True))
            Dim restartLabel As Label = __BuildControlLabel3()
            parser.AddParsedSubObject(restartLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(12408, 462, True))
            ' The permissions row is inserted as a control between two markup blocks. The
            ' surrounding resource and literal markup must leave the table open at this point for
            ' the row to nest correctly.
            Dim permissionsRow As HtmlTableRow = __BuildControleditPermissionsRow()
            parser.AddParsedSubObject(permissionsRow)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <tr>" & vbCrLf & "                    <td valign=""middle"">" & vbCrLf & "                        "))
            Dim editImage As Image = __BuildControlImage4()
            parser.AddParsedSubObject(editImage)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(12870, 277, True))
            Dim editLabel As Label = __BuildControlLabel9()
            parser.AddParsedSubObject(editLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </a>                                                                " & vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </tbody>" & vbCrLf & "        </table>" & vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Hidden target control for IncompatibleAppDialogExtender. Script has to trigger it, since
        ''' it is never displayed.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnShowIncompatibleDialog() As Button
            Dim ctrl As Button = New Button()
            btnShowIncompatibleDialog = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnShowIncompatibleDialog"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        ''' <summary>
        ''' Unlike the edit warning extender, this one has no OK control and no OnOkScript. The Yes
        ''' button runs its own client script, and only cancel is handled by the extender, which
        ''' then calls StopModalPopUp on the top window.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlIncompatibleAppDialogExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As AjaxControlToolkit.ModalPopupExtender = New AjaxControlToolkit.ModalPopupExtender()
            IncompatibleAppDialogExtender = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "IncompatibleAppDialogExtender"
            ctrl.X = 100
            ctrl.Y = 150
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.TargetControlID = "btnShowIncompatibleDialog"
            ctrl.PopupControlID = "IncompatibleWebApplicacationDialog"
            ctrl.CancelControlID = "btnIncompatibleCancel"
            ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Bold header of the copy dialog.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel6() As Label
            Dim ctrl As Label = New Label()
            Label6 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label6"
            ctrl.Font.Bold = True
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "CopyWebApplicationHeader"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel4() As Label
            Dim ctrl As Label = New Label()
            Label4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label4"
            ' The resource key is used exactly as written. A key that does not resolve yields
            ' empty text through Convert.ToString.
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "CopWebApplicationPrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Progress image for copying, hidden until script reveals it.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlcopyProgressBar() As Image
            Dim ctrl As Image = New Image()
            copyProgressBar = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "copyProgressBar"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.ImageUrl = "~/Framework/images/progressBar.gif"
            Return ctrl
        End Function

        ''' <summary>
        ''' OK in the copy dialog calls SiteManager.CopyWebApplication and cancels the postback.
        ''' CopyWebApplicationDialogExtender has no OkControlID, so this click does not close the
        ''' popup through the extender.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCopyOk() As Button
            Dim ctrl As Button = New Button()
            btnCopyOk = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCopyOk"
            ctrl.OnClientClick = "SiteManager.CopyWebApplication();return false;"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "OK"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Cancel of the copy dialog, named as CancelControlID by the copy extender.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCopyCancel() As Button
            Dim ctrl As Button = New Button()
            btnCopyCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCopyCancel"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Cancel"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Copy dialog: header, prompt, hidden progress image and OK/Cancel, separated by markup
        ''' blocks from the string resource. Enter inside the panel triggers btnCopyOk.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlCopyWebApplicationDialogPanel() As Panel
            Dim ctrl As Panel = New Panel()
            CopyWebApplicationDialogPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "CopyWebApplicationDialogPanel"
            ctrl.BackColor = System.Drawing.Color.White
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.DefaultButton = "btnCopyOk"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""CopyWebApplicationDialogLayout"" cellpadding=""10"">            " & vbCrLf & "            <tr class=""modalDialogHeaderRow"">" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim headerLabel As Label = __BuildControlLabel6()
            parser.AddParsedSubObject(headerLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(13147, 307, True))
            Dim promptLabel As Label = __BuildControlLabel4()
            parser.AddParsedSubObject(promptLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(13454, 532, True))
            Dim progressImage As Image = __BuildControlcopyProgressBar()
            parser.AddParsedSubObject(progressImage)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(13986, 266, True))
            Dim okButton As Button = __BuildControlbtnCopyOk()
            parser.AddParsedSubObject(okButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                                "))
            Dim cancelButton As Button = __BuildControlbtnCopyCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl("                                   " & vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>                    " & vbCrLf & "                </td>" & vbCrLf & "            </tr>            " & vbCrLf & "        </table>" & vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Hidden target control for the copy dialog extender. It is never displayed.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCopyWebApplicationDialogLaunch() As Button
            Dim ctrl As Button = New Button()
            btnCopyWebApplicationDialogLaunch = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCopyWebApplicationDialogLaunch"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        ''' <summary>
        ''' Attaches the copy dialog to its hidden launch button at the shared 100/150 position.
        ''' Cancel closes it and calls StopModalPopUp on the top window.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlCopyWebApplicationDialogExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As AjaxControlToolkit.ModalPopupExtender = New AjaxControlToolkit.ModalPopupExtender()
            CopyWebApplicationDialogExtender = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "CopyWebApplicationDialogExtender"
            ctrl.X = 100
            ctrl.Y = 150
            ctrl.TargetControlID = "btnCopyWebApplicationDialogLaunch"
            ctrl.PopupControlID = "CopyWebApplicationDialogPanel"
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.CancelControlID = "btnCopyCancel"
            ctrl.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Empty placeholder with an ID and a field. Nothing is added to it here, so anything it
        ''' shows must be added at run time.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlpermissionDialogPlaceHolder() As PlaceHolder
            Dim ctrl As PlaceHolder = New PlaceHolder()
            permissionDialogPlaceHolder = ctrl
            ctrl.ID = "permissionDialogPlaceHolder"
            Return ctrl
        End Function

        ''' <summary>
        ''' Bold header of the migrate dialog.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel12() As Label
            Dim ctrl As Label = New Label()
            Label12 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label12"
            ctrl.Font.Bold = True
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MigrateWebApplications"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' The first of two status lines. Each spans both columns of the fields table through
        ''' colspan 2.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel13() As Label
            Dim ctrl As Label = New Label()
            Label13 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label13"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "UnMigratedStatus1"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel14() As Label
            Dim ctrl As Label = New Label()
            Label14 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label14"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "UnMigratedStatus2"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Progress image for migration, hidden until script reveals it.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlmigrateAppsProgress() As Image
            Dim ctrl As Image = New Image()
            migrateAppsProgress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "migrateAppsProgress"
            ctrl.ImageUrl = "~/Framework/images/progressBar.gif"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        ''' <summary>
        ''' This is a Label, hidden at first, so it renders as a span rather than an anchor. Any
        ''' link behaviour comes from script or from markup around it.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControllnkViewMigrateReport() As Label
            Dim ctrl As Label = New Label()
            lnkViewMigrateReport = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lnkViewMigrateReport"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ViewMigrateReport"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' OnClientClick runs SiteManager.MigrateApps and returns false, so clicking never posts
        ''' the form back.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnMigrateAllApps() As Button
            Dim ctrl As Button = New Button()
            btnMigrateAllApps = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnMigrateAllApps"
            ctrl.OnClientClick = "SiteManager.MigrateApps();return false;"
            ctrl.Width = New Unit(75.0R, UnitType.Pixel)
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Ok"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Migrate dialog: header, two status lines, the hidden progress image, the hidden report
        ''' label and the OK button, inside a 450-pixel table. It has no cancel button, and Enter
        ''' triggers btnMigrateAllApps.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlUnMigratedApplicationsDialog() As Panel
            Dim ctrl As Panel = New Panel()
            UnMigratedApplicationsDialog = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "UnMigratedApplicationsDialog"
            ctrl.BackColor = System.Drawing.Color.White
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            ctrl.DefaultButton = "btnMigrateAllApps"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""UnMigratedDialogLayout"" cellpadding=""10"" style=""width:450px"">" & vbCrLf & "            <tr class=""modalDialogHeaderRow"">" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim headerLabel As Label = __BuildControlLabel12()
            parser.AddParsedSubObject(headerLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    <table id=""UnMigratedFieldsContainer"">" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td colspan=""2"">" & vbCrLf & "                                "))
            Dim status1Label As Label = __BuildControlLabel13()
            parser.AddParsedSubObject(status1Label)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td colspan=""2"">" & vbCrLf & "                                "))
            Dim status2Label As Label = __BuildControlLabel14()
            parser.AddParsedSubObject(status2Label)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr>            " & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            Dim progressImage As Image = __BuildControlmigrateAppsProgress()
            parser.AddParsedSubObject(progressImage)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(14252, 264, True))
            Dim reportLabel As Label = __BuildControllnkViewMigrateReport()
            parser.AddParsedSubObject(reportLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(14516, 281, True))
            Dim migrateButton As Button = __BuildControlbtnMigrateAllApps()
            parser.AddParsedSubObject(migrateButton)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(14797, 577, True))
            Return ctrl
        End Function

        ''' <summary>
        ''' Hidden target control for MigrateApplicationsLaunch. It is never displayed.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnMigrateApplicationsDialogLaunch() As Button
            Dim ctrl As Button = New Button()
            btnMigrateApplicationsDialogLaunch = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnMigrateApplicationsDialogLaunch"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        ''' <summary>
        ''' Has no OK control, cancel control or cancel script. Neither the panel's button nor the
        ''' extender closes this dialog on its own.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlMigrateApplicationsLaunch() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As AjaxControlToolkit.ModalPopupExtender = New AjaxControlToolkit.ModalPopupExtender()
            MigrateApplicationsLaunch = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "MigrateApplicationsLaunch"
            ctrl.X = 100
            ctrl.Y = 150
            ctrl.TargetControlID = "btnMigrateApplicationsDialogLaunch"
            ctrl.PopupControlID = "UnMigratedApplicationsDialog"
            ctrl.BackgroundCssClass = "modalBackClass"
            Return ctrl
        End Function

        ''' <summary>
        ''' Progress image with no ID and no field, so server code has no reference to it. It is
        ''' always visible inside its panel.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control6() As Image
            Dim ctrl As Image = New Image()
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ImageUrl = "~/Framework/images/progressBar.gif"
            Return ctrl
        End Function

        ''' <summary>
        ''' Both status labels are created visible, and nothing here hides either one.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControllblVerifyingSite() As Label
            Dim ctrl As Label = New Label()
            lblVerifyingSite = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblVerifyingSite"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ValidatingWebsite"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControllblDeletingSite() As Label
            Dim ctrl As Label = New Label()
            lblDeletingSite = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblDeletingSite"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "DeletingWebsite"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Progress panel, hidden until ProgressBarDialogLaunch shows it. It contains the image and
        ''' both the verifying and deleting messages, with no button.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlProgressBarPanel() As Panel
            Dim ctrl As Panel = New Panel()
            ProgressBarPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ProgressBarPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Dim progressImage As Image = __BuildControl__control6()
            parser.AddParsedSubObject(progressImage)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Dim verifyingLabel As Label = __BuildControllblVerifyingSite()
            parser.AddParsedSubObject(verifyingLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Dim deletingLabel As Label = __BuildControllblDeletingSite()
            parser.AddParsedSubObject(deletingLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Hidden target control for the progress popup. It is never displayed.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnProgressBarDialogLaunch() As Button
            Dim ctrl As Button = New Button()
            btnProgressBarDialogLaunch = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnProgressBarDialogLaunch"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        ''' <summary>
        ''' Minimal extender with no position, background class, OK or cancel settings. The progress
        ''' popup uses the extender's default placement and has no control that closes it.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlProgressBarDialogLaunch() As AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As AjaxControlToolkit.ModalPopupExtender = New AjaxControlToolkit.ModalPopupExtender()
            ProgressBarDialogLaunch = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ProgressBarDialogLaunch"
            ctrl.TargetControlID = "btnProgressBarDialogLaunch"
            ctrl.PopupControlID = "ProgressBarPanel"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlImage1() As Image
            Dim ctrl As Image = New Image()
            Image1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image1"
            ' Icon for the create entry, taken from the Applications module's own images folder.
            ctrl.ImageUrl = "~/Modules/Applications/images/create-web-app_16x16.gif"
            Return ctrl
        End Function

        ''' <summary>
        ''' Server HyperLink to the wizard page. The ~ path is resolved against the application root
        ''' when the link renders.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlcmdCreateApplication() As HyperLink
            Dim ctrl As HyperLink = New HyperLink()
            cmdCreateApplication = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cmdCreateApplication"
            ctrl.NavigateUrl = "~/Modules/Applications/WebApplicationWizard.aspx"
            ctrl.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "NewWebApplication"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Repeater with no templates and no data source set here. It renders nothing unless both
        ''' are supplied during the request.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControldtlSites() As Repeater
            Dim ctrl As Repeater = New Repeater()
            dtlSites = ctrl
            ctrl.ID = "dtlSites"
            Return ctrl
        End Function

        ''' <summary>
        ''' Wraps the repeater so the site list is one server panel, placed inside the
        ''' ScrollableCatalog div.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlSitesListingPanel() As Panel
            Dim ctrl As Panel = New Panel()
            SitesListingPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "SitesListingPanel"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Dim sitesRepeater As Repeater = __BuildControldtlSites()
            parser.AddParsedSubObject(sitesRepeater)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "            "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Error label, empty at first and painted red, so it shows nothing until its text is set.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControllblErrMsg() As Label
            Dim ctrl As Label = New Label()
            lblErrMsg = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblErrMsg"
            ctrl.Text = ""
            ctrl.ForeColor = System.Drawing.Color.Red
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the form and adds its children in render order: the ScriptManager, the callback
        ''' buttons, each dialog panel followed by its hidden launch button and extender, the
        ''' progress popup, the create link, the site list and the error label. Moving the
        ''' ScriptManager below any extender breaks the extenders.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As HtmlForm = New HtmlForm()
            form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim scriptManagerCtrl As ScriptManager = __BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManagerCtrl)
            parser.AddParsedSubObject(New LiteralControl("       " & vbCrLf & "    "))
            Dim switchPageButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnSwitchPageNumber()
            parser.AddParsedSubObject(switchPageButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim renameButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnRenameSite()
            parser.AddParsedSubObject(renameButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim validateEditButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnValidateSiteBeforeEdit()
            parser.AddParsedSubObject(validateEditButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim validateSecuringButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnValidateSiteBeforeSecuring()
            parser.AddParsedSubObject(validateSecuringButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim deleteButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnDeleteSite()
            parser.AddParsedSubObject(deleteButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim restartButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnRestartSite()
            parser.AddParsedSubObject(restartButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim copyButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnCopySite()
            parser.AddParsedSubObject(copyButton)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    "))
            Dim upgradeButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnUpgradeSite()
            parser.AddParsedSubObject(upgradeButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim migrateAllButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlbtnMigrateAllSites()
            parser.AddParsedSubObject(migrateAllButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            ' Each dialog panel is added before the extender that names it, matching the markup
            ' order of the page.
            Dim warnPanel As Panel = __BuildControlWarnBeforeEditingPanel()
            parser.AddParsedSubObject(warnPanel)
            parser.AddParsedSubObject(New LiteralControl("        " & vbCrLf & "    "))
            Dim modalWarningButton As Button = __BuildControlbtnModalWarning()
            parser.AddParsedSubObject(modalWarningButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim warnExtender As AjaxControlToolkit.ModalPopupExtender = __BuildControlWarnAboutEditExtender()
            parser.AddParsedSubObject(warnExtender)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim incompatiblePanel As Panel = __BuildControlIncompatibleWebApplicacationDialog()
            parser.AddParsedSubObject(incompatiblePanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim contextMenuPanel As Panel = __BuildControlApplicationsContextMenu()
            parser.AddParsedSubObject(contextMenuPanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim showIncompatibleButton As Button = __BuildControlbtnShowIncompatibleDialog()
            parser.AddParsedSubObject(showIncompatibleButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim incompatibleExtender As AjaxControlToolkit.ModalPopupExtender = __BuildControlIncompatibleAppDialogExtender()
            parser.AddParsedSubObject(incompatibleExtender)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    " & vbCrLf & "    "))
            Dim copyPanel As Panel = __BuildControlCopyWebApplicationDialogPanel()
            parser.AddParsedSubObject(copyPanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim copyLaunchButton As Button = __BuildControlbtnCopyWebApplicationDialogLaunch()
            parser.AddParsedSubObject(copyLaunchButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim copyExtender As AjaxControlToolkit.ModalPopupExtender = __BuildControlCopyWebApplicationDialogExtender()
            parser.AddParsedSubObject(copyExtender)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            ' The placeholder sits between the copy and migrate dialogs, so anything added to it
            ' renders at that point in the form.
            Dim permissionPlaceHolder As PlaceHolder = __BuildControlpermissionDialogPlaceHolder()
            parser.AddParsedSubObject(permissionPlaceHolder)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    " & vbCrLf & "    "))
            Dim unMigratedPanel As Panel = __BuildControlUnMigratedApplicationsDialog()
            parser.AddParsedSubObject(unMigratedPanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim migrateLaunchButton As Button = __BuildControlbtnMigrateApplicationsDialogLaunch()
            parser.AddParsedSubObject(migrateLaunchButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim migrateExtender As AjaxControlToolkit.ModalPopupExtender = __BuildControlMigrateApplicationsLaunch()
            parser.AddParsedSubObject(migrateExtender)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim progressPanel As Panel = __BuildControlProgressBarPanel()
            parser.AddParsedSubObject(progressPanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
            Dim progressLaunchButton As Button = __BuildControlbtnProgressBarDialogLaunch()
            parser.AddParsedSubObject(progressLaunchButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim progressExtender As AjaxControlToolkit.ModalPopupExtender = __BuildControlProgressBarDialogLaunch()
            parser.AddParsedSubObject(progressExtender)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(15374, 275, True))
            Dim createImage As Image = __BuildControlImage1()
            parser.AddParsedSubObject(createImage)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Dim createLink As HyperLink = __BuildControlcmdCreateApplication()
            parser.AddParsedSubObject(createLink)
            ' The ScrollableCatalog div opened here gives the site list a fixed height of 500
            ' pixels.
            parser.AddParsedSubObject(New LiteralControl("                        " & vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </div>" & vbCrLf & "        " & vbCrLf & "        <div id=""ScrollableCatalog"" style=""height:500px"">" & vbCrLf & "            "))
            Dim sitesPanel As Panel = __BuildControlSitesListingPanel()
            parser.AddParsedSubObject(sitesPanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & vbCrLf & "       "))
            Dim errMsgLabel As Label = __BuildControllblErrMsg()
            parser.AddParsedSubObject(errMsgLabel)
            parser.AddParsedSubObject(New LiteralControl("                                                                            " & vbCrLf & "       " & vbCrLf & "    </div>    " & vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Theme is set before anything else, and InitializeCulture runs before any builder. The
        ''' GetGlobalResourceObject calls in the label builders therefore read resources in the
        ''' request culture. The head, the opening body tag, the form and the closing markup are
        ''' then added to the page in document order.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As modules_applications_managewebapplications_aspx)
            __ctrl.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim head As HtmlHead = __BuildControlHead1()
            parser.AddParsedSubObject(head)
            ' The body's onload calls SiteManager.OnPageLoad, and any click on the body calls
            ' SiteManager.HideContextMenu.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body onload=""SiteManager.OnPageLoad();"" onclick=""SiteManager.HideContextMenu();"">" & vbCrLf & "    "))
            Dim form As HtmlForm = __BuildControlform1()
            parser.AddParsedSubObject(form)
            ' A script block after the body runs only when Sys.Browser, from the ScriptManager's
            ' client library, reports Firefox. It then focuses the create link and calls
            ' ClientSideMessageDisplay._SuppressErrorMsg.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "<script type=""text/javascript"" language=""javascript"">" & vbCrLf & "    if(Sys.Browser.agent == Sys.Browser.Firefox)" & vbCrLf & "    {" & vbCrLf & "        $get('cmdCreateApplication').focus();" & vbCrLf & "        ClientSideMessageDisplay._SuppressErrorMsg();" & vbCrLf & "    }" & vbCrLf & " </script>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' Order matters. The string resource pointer must be set before __BuildControlTree,
        ''' because every CreateResourceBasedLiteralControl call in the builders reads from it. The
        ''' shared dependencies are then attached, and Request.ValidateInput turns on request
        ''' validation, so form, query string and cookie values are checked when first read.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            MyBase.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            MyBase.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a fixed constant, the same for every instance of this page type.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return 421421892
        End Function

        ''' <summary>
        ''' Passes the request unchanged to the base implementation, which runs the page lifecycle
        ''' starting with FrameworkInitialize.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
