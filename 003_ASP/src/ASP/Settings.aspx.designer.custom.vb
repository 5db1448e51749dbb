Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Builds the Settings page's control tree in code. It derives from the code-behind class and
    ''' assigns that class's Protected control fields.
    ''' </summary>
    Public Class modules_applications_settings_aspx
        Inherits Global.Modules_Applications_Settings
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared flag that gates the one-time setup in the constructor. Once it is True, later
        ''' instances skip reading the string resource and building the dependency list.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds whatever ReadStringResource returned. FrameworkInitialize passes this same object
        ''' to SetStringResourcePointer on every request, so all instances read their resource-based
        ''' literals from one shared resource.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the markup and code-behind paths. It is built once in the constructor
        ''' and handed to AddWrappedFileDependencies in FrameworkInitialize for each instance.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' DebuggerNonUserCode marks the member as non-user code, so a debugger with Just My Code
        ''' enabled steps over it. The same attribute sits on every member below.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            ' The code-behind constructor runs first. AppRelativeVirtualPath is set only after
            ' that, so the code-behind constructor never sees this page's path.
            MyBase.New()
            ' The path here matches the first entry of the dependency list below. Keep the two in
            ' step if the page moves.
            Me.AppRelativeVirtualPath = "~/Modules/Applications/Settings.aspx"
            ' The Shared state is set once per application domain, by the first instance
            ' constructed. Later instances reuse the string resource and file dependencies.
            If Not __initialized Then
                ' Only the first instance calls ReadStringResource. Its result must be stored
                ' before any FrameworkInitialize call reads __stringResource.
                __stringResource = Me.ReadStringResource()
                ' In VB, (1) declares two elements, indexes 0 and 1.
                Dim dependencies(1) As String
                ' The markup file comes first and the code-behind file second. Both are
                ' app-relative paths, like AppRelativeVirtualPath above.
                dependencies(0) = "~/Modules/Applications/Settings.aspx"
                dependencies(1) = "~/Modules/Applications/Settings.aspx.vb"
                ' GetWrappedFileDependencies turns the two paths into the form that
                ' AddWrappedFileDependencies expects. Both files then count as file dependencies
                ' of this page.
                __fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
                ' The flag is set only after both Shared values are assigned, so a later instance
                ' that skips the block finds them already filled.
                __initialized = True
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As HtmlTitle
            ' The title text is a fixed string, not a resource lookup, so it stays the same in
            ' every culture.
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            ' Adding the literal through IParserAccessor makes it a child of the title, just as
            ' the page parser would add parsed content.
            parser.AddParsedSubObject(New LiteralControl("Untitled Page"))
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlHead
            ' The string passed to HtmlHead is the tag name the control renders.
            Dim head As New HtmlHead("head")
            ' The title is built first and added as the head's first child, ahead of the
            ' resource-based markup.
            Dim title As HtmlTitle = __BuildControl__control3()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            ' The rest of the head's markup is read from the shared string resource rather than an
            ' inline string. It resolves only because SetStringResourcePointer has already run in
            ' FrameworkInitialize.
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(15649, 419, True))
            Return head
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlScriptManager1() As ScriptManager
            Dim manager As New ScriptManager()
            ' Each builder stores its control in the matching code-behind field, so Page_Load and
            ' the click handlers can reach it.
            ScriptManager1 = manager
            ' The ID is set after the field assignment. Nothing reads the ID until the tree is
            ' complete.
            manager.ID = "ScriptManager1"
            Return manager
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLaunchHostNameWarningDialog() As Button
            Dim button As New Button()
            btnLaunchHostNameWarningDialog = button
            ' ApplyStyleSheetSkin is called before any property is set. Explicit values such as ID
            ' and the style attribute below are assigned afterwards, so they take precedence over
            ' the skin.
            button.ApplyStyleSheetSkin(Me)
            ' The extender's TargetControlID refers to the button by this exact string. Renaming
            ' it means changing both places.
            button.ID = "btnLaunchHostNameWarningDialog"
            ' The button is hidden with a style, not Visible=False, so it still renders. The
            ' ModalPopupExtender needs its TargetControlID element to exist on the page.
            CType(button, IAttributeAccessor).SetAttribute("style", "display:none")
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel1() As Label
            Dim label As New Label()
            Label1 = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "Label1"
            ' The text comes from the global resource class ManagerResources for the current
            ' culture. If the lookup returns Nothing, Convert.ToString yields an empty string, so
            ' the label renders blank instead of throwing.
            label.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Warning"), CultureInfo.CurrentCulture)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel2() As Label
            Dim label As New Label()
            Label2 = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "Label2"
            ' This message fills the inner table cell of the popup, below the Warning header.
            label.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "HostNameWarning"), CultureInfo.CurrentCulture)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnWarningOk() As Button
            Dim button As New Button()
            ' The extender's OkControlID names this button, so a client click on it closes the
            ' popup and runs OnOkScript.
            btnWarningOk = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnWarningOk"
            ' Both dialog buttons get the same 155-pixel width, so they line up as a pair in the
            ' right-aligned cell.
            button.Width = New Unit(155.0R, UnitType.Pixel)
            ' The text is the SaveChanges resource, so choosing this button continues the save
            ' through the OK script.
            button.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "SaveChanges"), CultureInfo.CurrentCulture)
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnWarningCancel() As Button
            Dim button As New Button()
            btnWarningCancel = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnWarningCancel"
            button.Width = New Unit(155.0R, UnitType.Pixel)
            ' The text is the DontSaveChanges resource. The extender's CancelControlID makes this
            ' button close the popup and run OnCancelScript.
            button.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "DontSaveChanges"), CultureInfo.CurrentCulture)
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlHostNameWarningDialogPanel() As Panel
            Dim panel As New Panel()
            ' The extender's PopupControlID refers to this panel by ID, so the panel is what the
            ' popup displays.
            HostNameWarningDialogPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "HostNameWarningDialogPanel"
            ' BackColor renders as a background color on the panel element, alongside the display
            ' style set below.
            panel.BackColor = System.Drawing.Color.White
            ' The panel starts hidden so it does not appear in the page flow until the popup
            ' extender shows it.
            CType(panel, IAttributeAccessor).SetAttribute("style", "display:none;")
            ' The panel has a fixed 600-pixel width. Its height grows with the table inside it.
            panel.Width = New Unit(600.0R, UnitType.Pixel)
            Dim parser As IParserAccessor = panel
            ' The panel's markup is split into literals around the labels and buttons. The
            ' children must be added in exactly this order, or the table tags will not nest
            ' correctly.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table id=""HostNameWarningLayout"" cellpadding=""10"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td class=""modalDialogHeaderRow""> " & vbCrLf & "                    "))
            ' Label1 goes in the header cell that uses the modalDialogHeaderRow class.
            Dim warningLabel As Label = __BuildControlLabel1()
            parser.AddParsedSubObject(warningLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                 <td>" & vbCrLf & "                    <table>  " & vbCrLf & "                        <tr>" & vbCrLf & "                            <td>" & vbCrLf & "                                "))
            ' Label2 goes in the inner table's single cell, beneath the header.
            Dim messageLabel As Label = __BuildControlLabel2()
            parser.AddParsedSubObject(messageLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</tr>" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbCrLf & "                    </table>" & vbCrLf & "                 </td>" & vbCrLf & "            </tr>        " & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""right"">                                " & vbCrLf & "                    "))
            ' The OK button goes first in the right-aligned cell, and Cancel follows it after a
            ' whitespace literal.
            Dim okButton As Button = __BuildControlbtnWarningOk()
            parser.AddParsedSubObject(okButton)
            parser.AddParsedSubObject(New LiteralControl("          " & vbCrLf & "                    "))
            Dim cancelButton As Button = __BuildControlbtnWarningCancel()
            parser.AddParsedSubObject(cancelButton)
            ' The last literal closes the table. The panel's own closing tag comes from the Panel
            ' control when it renders.
            parser.AddParsedSubObject(New LiteralControl("                                                                                                      " & vbCrLf & "                </td>" & vbCrLf & "            </tr> " & vbCrLf & "        </table>" & vbCrLf & "   "))
            Return panel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLaunchHostNameWarningPanel() As AjaxControlToolkit.ModalPopupExtender
            Dim extender As New AjaxControlToolkit.ModalPopupExtender()
            LaunchHostNameWarningPanel = extender
            ' Every property below is set after the skin is applied, so these explicit values take
            ' precedence over anything from the skin.
            extender.ApplyStyleSheetSkin(Me)
            extender.ID = "LaunchHostNameWarningPanel"
            ' The modalBackClass CSS class is applied to the background layer that the extender
            ' shows behind the popup.
            extender.BackgroundCssClass = "modalBackClass"
            ' The Cancel and OK controls and the target are named by server ID. They are siblings
            ' of the extender inside form1, so the extender can resolve them.
            extender.CancelControlID = "btnWarningCancel"
            ' The cancel script calls ManagerApplication on the top-level window. It works only
            ' when the page is loaded in a window where that object exists.
            extender.OnCancelScript = "top.ManagerApplication.StopModalPopUp();"
            extender.OkControlID = "btnWarningOk"
            ' After closing the popup, the script clicks the hidden btnOkActual. That click posts
            ' back and runs btnOK_Click. $get uses the client ID, which equals "btnOkActual" only
            ' while the button sits directly in the form and outside any naming container.
            extender.OnOkScript = "top.ManagerApplication.StopModalPopUp();$get('btnOkActual').click();"
            ' The target is the launch button, which is hidden by style. Showing the popup
            ' therefore depends on script acting on that element, not on a visible click.
            extender.TargetControlID = "btnLaunchHostNameWarningDialog"
            extender.PopupControlID = "HostNameWarningDialogPanel"
            Return extender
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblInstruction() As Label
            Dim label As New Label()
            lblInstruction = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblInstruction"
            ' The instruction label text is the ApplicationDefaultSettings resource. It heads the
            ' settings table.
            label.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "ApplicationDefaultSettings"), CultureInfo.CurrentCulture)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhostPrompt() As Literal
            Dim literal As New Literal()
            hostPrompt = literal
            literal.ID = "hostPrompt"
            ' Unlike the other controls, Literal builders here call no ApplyStyleSheetSkin. Only
            ' the ID and the resource text are set.
            literal.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "HostPrompt"), CultureInfo.CurrentCulture)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtHostName() As TextBox
            Dim textBox As New TextBox()
            txtHostName = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtHostName"
            ' At 302 pixels, the host name box nearly fills the 300-pixel cell it sits in.
            textBox.Width = New Unit(302.0R, UnitType.Pixel)
            Dim font As FontInfo = textBox.Font
            ' A one-element array whose single entry, Verdana, becomes the only name in the font
            ' list.
            Dim fontNames(0) As String
            fontNames(0) = "Verdana"
            font.Names = fontNames
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLiteral1() As Literal
            Dim literal As New Literal()
            Literal1 = literal
            literal.ID = "Literal1"
            literal.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "PortPrompt"), CultureInfo.CurrentCulture)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtPortNum() As TextBox
            Dim textBox As New TextBox()
            txtPortNum = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtPortNum"
            ' The port box is kept narrow at 30 pixels. No validator or length limit is attached
            ' to it here.
            textBox.Width = New Unit(30.0R, UnitType.Pixel)
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLiteral3() As Literal
            Dim literal As New Literal()
            Literal3 = literal
            literal.ID = "Literal3"
            ' This prompt labels the row that holds the scheme list and the internet host name
            ' box.
            literal.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "HostUrlPrompt"), CultureInfo.CurrentCulture)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control5() As ListItem
            Dim item As New ListItem()
            ' The http item is pre-selected, so it is the value shown whenever nothing else sets
            ' SelectedValue.
            item.Selected = True
            item.Text = "http"
            ' The values include "://". DefaultHttpScheme is saved in this form and must be in
            ' this form to be reselected.
            item.Value = "http://"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control6() As ListItem
            Dim item As New ListItem()
            item.Text = "https"
            item.Value = "https://"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control4(ByVal __ctrl As ListItemCollection)
            ' The items appear in the order they are added: http first, then https.
            Dim httpItem As ListItem = __BuildControl__control5()
            __ctrl.Add(httpItem)
            Dim httpsItem As ListItem = __BuildControl__control6()
            __ctrl.Add(httpsItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhttpScheme() As DropDownList
            Dim list As New DropDownList()
            httpScheme = list
            list.ApplyStyleSheetSkin(Me)
            list.ID = "httpScheme"
            ' The scheme items are added while the tree is built, not data-bound. They therefore
            ' exist on every request, before Page_Load sets SelectedValue.
            __BuildControl__control4(list.Items)
            Return list
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtInternetHostName() As TextBox
            Dim textBox As New TextBox()
            ' The internet host name box gets no width or font settings, unlike txtHostName.
            txtInternetHostName = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtInternetHostName"
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblTemplateLanguage() As Literal
            Dim literal As New Literal()
            lblTemplateLanguage = literal
            literal.ID = "lblTemplateLanguage"
            ' The LanguagePrompt resource labels the row that holds the template list.
            literal.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "LanguagePrompt"), CultureInfo.CurrentCulture)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllstAvailableTemplates() As DropDownList
            Dim list As New DropDownList()
            lstAvailableTemplates = list
            list.ApplyStyleSheetSkin(Me)
            list.ID = "lstAvailableTemplates"
            ' No items are added at build time. They come from DataBind on the first load and from
            ' view state on postbacks.
            Return list
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnOK() As Button
            Dim button As New Button()
            btnOK = button
            button.ApplyStyleSheetSkin(Me)
            ' btnOK is the visible Save button. Its client click runs ValidateHostName, a script
            ' function this page calls.
            button.ID = "btnOK"
            ' The client script runs and then "return false" cancels this button's own postback.
            ' btnOK has no server Click handler here; the save goes through btnOkActual.
            button.OnClientClick = "ValidateHostName();return false;"
            ' The button text is the Save resource for the current culture.
            button.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Save"), CultureInfo.CurrentCulture)
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnOkActual() As Button
            Dim button As New Button()
            btnOkActual = button
            button.ApplyStyleSheetSkin(Me)
            ' OnOkScript finds this button with $get('btnOkActual'), so this ID and the button's
            ' place directly in form1 must both stay as they are.
            button.ID = "btnOkActual"
            ' Hidden by style rather than Visible=False, so the button renders and script can
            ' click it.
            CType(button, IAttributeAccessor).SetAttribute("style", "display:none;")
            ' This hidden button is the only control wired to btnOK_Click.
            AddHandler button.Click, AddressOf Me.btnOK_Click
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCancel() As Button
            Dim button As New Button()
            btnCancel = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnCancel"
            ' Cancel posts back without running validation, so it works whatever the state of the
            ' inputs.
            button.CausesValidation = False
            button.Text = Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Cancel"), CultureInfo.CurrentCulture)
            ' btnCancel_Click runs on postback from this button. No client script is attached.
            AddHandler button.Click, AddressOf Me.btnCancel_Click
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            ' The form is stored in form1 before its children are built, so the field is set even
            ' while the nested builders run.
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            ' The ScriptManager is the first server control built inside the form.
            Dim manager As ScriptManager = __BuildControlScriptManager1()
            ' The ScriptManager is added to the form ahead of the ModalPopupExtender, which needs
            ' one on the page.
            parser.AddParsedSubObject(manager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            ' The launch button, panel and extender are built in that order as siblings in form1.
            ' All the IDs the extender names therefore live in the same container.
            Dim launchButton As Button = __BuildControlbtnLaunchHostNameWarningDialog()
            parser.AddParsedSubObject(launchButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Dim warningPanel As Panel = __BuildControlHostNameWarningDialogPanel()
            parser.AddParsedSubObject(warningPanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "   "))
            Dim popupExtender As AjaxControlToolkit.ModalPopupExtender = __BuildControlLaunchHostNameWarningPanel()
            parser.AddParsedSubObject(popupExtender)
            ' This literal opens the SettingsContainer div and the SettingsLayout table that hold
            ' every input below.
            parser.AddParsedSubObject(New LiteralControl("     " & vbCrLf & "    " & vbCrLf & "    <div id=""SettingsContainer"">" & vbCrLf & "        <table id=""SettingsLayout"" cellpadding=""5"">                " & vbCrLf & "            <tr>" & vbCrLf & "                <td id=""contents"">" & vbCrLf & "                    "))
            Dim instructionLabel As Label = __BuildControllblInstruction()
            parser.AddParsedSubObject(instructionLabel)
            ' The markup between the instruction label and the host prompt comes from the string
            ' resource, not from an inline literal.
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(16068, 397, True))
            Dim hostPromptLiteral As Literal = __BuildControlhostPrompt()
            parser.AddParsedSubObject(hostPromptLiteral)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                              </td>" & vbCrLf & "                              <td style=""width: 300px; vertical-align: middle;"">" & vbCrLf & "                                "))
            Dim hostNameBox As TextBox = __BuildControltxtHostName()
            parser.AddParsedSubObject(hostNameBox)
            ' Resource-based markup separates the host name box from the port prompt.
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(16465, 306, True))
            Dim portPromptLiteral As Literal = __BuildControlLiteral1()
            parser.AddParsedSubObject(portPromptLiteral)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            Dim portBox As TextBox = __BuildControltxtPortNum()
            parser.AddParsedSubObject(portBox)
            ' Resource-based markup separates the port box from the host URL prompt.
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(16771, 258, True))
            Dim hostUrlPromptLiteral As Literal = __BuildControlLiteral3()
            parser.AddParsedSubObject(hostUrlPromptLiteral)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td colspan=""2"">" & vbCrLf & "                                    "))
            Dim schemeList As DropDownList = __BuildControlhttpScheme()
            parser.AddParsedSubObject(schemeList)
            parser.AddParsedSubObject(New LiteralControl("                                    " & vbCrLf & "                                    "))
            Dim internetHostNameBox As TextBox = __BuildControltxtInternetHostName()
            parser.AddParsedSubObject(internetHostNameBox)
            ' Resource-based markup separates the internet host name box from the template
            ' language prompt.
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(17029, 264, True))
            Dim templateLanguageLiteral As Literal = __BuildControllblTemplateLanguage()
            parser.AddParsedSubObject(templateLanguageLiteral)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td colspan=""2"">" & vbCrLf & "                                    "))
            Dim templateList As DropDownList = __BuildControllstAvailableTemplates()
            parser.AddParsedSubObject(templateList)
            ' Resource-based markup separates the template list from the button row.
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(17293, 347, True))
            ' The buttons are added as btnOK, btnOkActual and btnCancel. The hidden btnOkActual
            ' takes no space, so only Save and Cancel appear.
            Dim okButton As Button = __BuildControlbtnOK()
            parser.AddParsedSubObject(okButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Dim okActualButton As Button = __BuildControlbtnOkActual()
            parser.AddParsedSubObject(okActualButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Dim cancelButton As Button = __BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            ' The closing literal ends the table and the div. The form's own end tag is rendered
            ' by HtmlForm.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>    " & vbCrLf & "    </div>" & vbCrLf & "    "))
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As modules_applications_settings_aspx)
            ' Page.Theme can only be set up to PreInit. This runs during FrameworkInitialize,
            ' which is earlier.
            __ctrl.Theme = "SiteBuilder"
            ' Culture is initialized before any control is built. The GetGlobalResourceObject
            ' calls in the builders then read resources for the request's culture.
            Me.InitializeCulture()
            ' The parser is the page itself, so each child below becomes a top-level control of
            ' the page, in output order.
            Dim parser As IParserAccessor = __ctrl
            ' The doctype and the opening html tag are plain literal text. They are the page's
            ' first child.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim head As HtmlHead = __BuildControl__control2()
            ' The head is added before the form, so it renders first.
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            Dim form As HtmlForm = __BuildControlform1()
            ' The form is the single HtmlForm in this tree, and every server control above sits
            ' inside it.
            parser.AddParsedSubObject(form)
            ' The script is placed after the body, so the form is already rendered when
            ' $get('txtHostName') runs. The lookup relies on the text box's client ID equal to its
            ' server ID.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "<script type=""text/javascript"" language=""javascript"">            " & vbCrLf & "      $get('txtHostName').focus();" & vbCrLf & " </script>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            ' The base FrameworkInitialize runs first. The string resource pointer, control tree
            ' and dependencies follow in that order.
            MyBase.FrameworkInitialize()
            ' The string resource pointer must be set before the tree is built. The resource-based
            ' literal controls read their markup from it.
            MyBase.SetStringResourcePointer(__stringResource, 0)
            ' The tree is built on this instance for every request. It is never shared between
            ' requests.
            __BuildControlTree(Me)
            ' The dependencies are added after the tree, using the list built once in the
            ' constructor.
            MyBase.AddWrappedFileDependencies(__fileDependencies)
            ' Request validation is turned on, so form, query string and cookie values are checked
            ' for markup when first read. A rejected value throws HttpRequestValidationException.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            ' The same constant is returned for every instance. Nothing in the page's state
            ' changes it.
            Return 1583988465
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' The override only forwards to the base ProcessRequest, which runs the request and,
            ' within it, FrameworkInitialize above.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
