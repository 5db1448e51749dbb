' Builds the page's whole control tree in code and hands request processing to the base page. The
' constructor fills two shared caches on the first instance: the page's string resource and the
' wrapped list of its dependency files. FrameworkInitialize then points the page at that string
' resource and calls __BuildControlTree, which builds the head and the form. Each builder creates
' one control, stores it in the matching page field, sets its ID and adds its children through
' IParserAccessor in document order. The static markup between controls comes from inline literal
' strings or from slices of the string resource. Inside the form, two AJAX extenders and the
' accordion link to other controls only through string IDs, so those IDs must stay in step.
Namespace ASP
    ''' <summary>
    ''' Page handler class. Because it implements IRequiresSessionState, ASP.NET gives each request
    ''' read/write session state before ProcessRequest runs. The builders assign controls to fields
    ''' such as Head1, ScriptManager1 and HelpTopicsPanel, which this class reaches through Me
    ''' without declaring them itself.
    ''' </summary>
    Public Class default_aspx
        Inherits Global.[Default]
        Implements System.Web.IHttpHandler
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared across all instances of the page. The constructor sets it to True only after both
        ''' shared caches below are filled, so later instances skip the resource read and the
        ''' dependency wrapping.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the object returned by ReadStringResource. FrameworkInitialize passes it to
        ''' SetStringResourcePointer with offset 0, so every CreateResourceBasedLiteralControl
        ''' offset in this class is counted from the start of this resource.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' Wrapped form of the two dependency paths. FrameworkInitialize adds it to each page
        ''' instance, which ties the page to the .aspx file and the .vb file.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Runs for every request instance. The app-relative path is set on each instance, but the
        ''' shared resource and dependency caches are filled only while __initialized is still
        ''' False.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Default.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' In VB the number in Dim dependencies(1) is the upper bound, so this array has
                ' two slots, 0 and 1, which are exactly the two paths filled below.
                Dim dependencies(1) As String
                dependencies(0) = "~/Default.aspx"
                dependencies(1) = "~/Default.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set last, after both shared fields are assigned, so the flag is never True while
                ' either cache is still Nothing.
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Builds the title element with fixed, non-localized text. It has no ID and is not stored
        ''' in a page field, so code can reach it only through Head1's child controls.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control2() As Global.System.Web.UI.HtmlControls.HtmlTitle
            Dim ctrl As Global.System.Web.UI.HtmlControls.HtmlTitle = New Global.System.Web.UI.HtmlControls.HtmlTitle()
            Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("ArcGIS Server Manager"))
            Return ctrl
        End Function

        ''' <summary>
        ''' Creates the head element with tag name "head", stores it in Head1 and gives it the title
        ''' as its only parsed child.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlHead1() As Global.System.Web.UI.HtmlControls.HtmlHead
            Dim ctrl As Global.System.Web.UI.HtmlControls.HtmlHead = New Global.System.Web.UI.HtmlControls.HtmlHead("head")
            Me.Head1 = ctrl
            ctrl.ID = "Head1"
            Dim title As Global.System.Web.UI.HtmlControls.HtmlTitle = Me.__BuildControl__control2()
            Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            Return ctrl
        End Function

        ''' <summary>
        ''' Each of the four script-reference builders sets only an app-relative Path. The leading ~
        ''' is resolved against the application root when the ScriptManager renders the reference.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control4() As Global.System.Web.UI.ScriptReference
            Dim ctrl As Global.System.Web.UI.ScriptReference = New Global.System.Web.UI.ScriptReference()
            ctrl.Path = "~/Framework/javascript/pngfix.js"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control5() As Global.System.Web.UI.ScriptReference
            Dim ctrl As Global.System.Web.UI.ScriptReference = New Global.System.Web.UI.ScriptReference()
            ctrl.Path = "~/Framework/javascript/json.js"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control6() As Global.System.Web.UI.ScriptReference
            Dim ctrl As Global.System.Web.UI.ScriptReference = New Global.System.Web.UI.ScriptReference()
            ctrl.Path = "~/Framework/javascript/common.js"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control7() As Global.System.Web.UI.ScriptReference
            Dim ctrl As Global.System.Web.UI.ScriptReference = New Global.System.Web.UI.ScriptReference()
            ctrl.Path = "~/Framework/javascript/ManagerApplication.js"
            Return ctrl
        End Function

        ''' <summary>
        ''' Fills the ScriptManager's Scripts collection in a fixed order: png fix, json, common,
        ''' and then the application script. The collection keeps this insertion order, so
        ''' reordering these calls changes the order in which the scripts are referenced.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControl__control3(ByVal __ctrl As Global.System.Web.UI.ScriptReferenceCollection)
            Dim pngFixScript As Global.System.Web.UI.ScriptReference = Me.__BuildControl__control4()
            __ctrl.Add(pngFixScript)
            Dim jsonScript As Global.System.Web.UI.ScriptReference = Me.__BuildControl__control5()
            __ctrl.Add(jsonScript)
            Dim commonScript As Global.System.Web.UI.ScriptReference = Me.__BuildControl__control6()
            __ctrl.Add(commonScript)
            Dim applicationScript As Global.System.Web.UI.ScriptReference = Me.__BuildControl__control7()
            __ctrl.Add(applicationScript)
        End Sub

        ''' <summary>
        ''' Creates the page's ScriptManager with the four script references. __BuildControlform1
        ''' adds it to the form before the accordion and the extenders, which need a ScriptManager
        ''' on the page.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlScriptManager1() As Global.System.Web.UI.ScriptManager
            Dim ctrl As Global.System.Web.UI.ScriptManager = New Global.System.Web.UI.ScriptManager()
            Me.ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            Me.__BuildControl__control3(ctrl.Scripts)
            Return ctrl
        End Function

        ''' <summary>
        ''' Callback button wired to the page's PollSOMForStatus handler through its Clicked event.
        ''' The skin is applied before the ID is set. The display:none style keeps the button out of
        ''' view while it still renders into the form.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlbtnPollSOMForStatus() As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim ctrl As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            Me.btnPollSOMForStatus = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnPollSOMForStatus"
            ' The style goes through IAttributeAccessor as a raw attribute string, not through the
            ' control's Style collection, so the button renders exactly "display:none".
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none")
            AddHandler ctrl.Clicked, AddressOf Me.PollSOMForStatus
            Return ctrl
        End Function

        ''' <summary>
        ''' Text comes from the global resource class ManagerResources under the key LoggedInAs, for
        ''' the current culture. Convert.ToString turns a missing resource (Nothing) into an empty
        ''' string rather than throwing. The same pattern is used by every resource-based Text
        ''' below.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLabel3() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            Me.Label3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label3"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "LoggedInAs"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Renders the authenticated user's name. No FormatString is set, so the name appears as
        ''' is.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLoginName1() As Global.System.Web.UI.WebControls.LoginName
            Dim ctrl As Global.System.Web.UI.WebControls.LoginName = New Global.System.Web.UI.WebControls.LoginName()
            Me.LoginName1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LoginName1"
            Return ctrl
        End Function

        ''' <summary>
        ''' Starts with empty text. Nothing in this class fills it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControllblDateTime() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            Me.lblDateTime = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblDateTime"
            ctrl.Text = ""
            Return ctrl
        End Function

        ''' <summary>
        ''' Localized "Help" text. It becomes the visible content of the ShowHelpLink anchor.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLiteral1() As Global.System.Web.UI.WebControls.Literal
            Dim ctrl As Global.System.Web.UI.WebControls.Literal = New Global.System.Web.UI.WebControls.Literal()
            Me.Literal1 = ctrl
            ctrl.ID = "Literal1"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Help"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Help anchor. Its href is empty and its onclick is "return false;", so a click never
        ''' navigates. Its children are whitespace literals around Literal1, which makes Literal1
        ''' the only visible text.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlShowHelpLink() As Global.System.Web.UI.HtmlControls.HtmlAnchor
            Dim ctrl As Global.System.Web.UI.HtmlControls.HtmlAnchor = New Global.System.Web.UI.HtmlControls.HtmlAnchor()
            Me.ShowHelpLink = ctrl
            ctrl.ID = "ShowHelpLink"
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "text-link light")
            ctrl.HRef = ""
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onclick", "return false;")
            Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                        "))
            Dim helpLiteral As Global.System.Web.UI.WebControls.Literal = Me.__BuildControlLiteral1()
            parser.AddParsedSubObject(helpLiteral)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("                                " & vbCrLf & "                                    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Logout link styled like the help link. Only LogoutText is localized here, so the login
        ''' text for anonymous users stays at the control's default.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLoginStatus() As Global.System.Web.UI.WebControls.LoginStatus
            Dim ctrl As Global.System.Web.UI.WebControls.LoginStatus = New Global.System.Web.UI.WebControls.LoginStatus()
            Me.LoginStatus = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "LoginStatus"
            ctrl.CssClass = "text-link light"
            ctrl.LogoutText = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Logout"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Unlike the other literals, this one is built inside the accordion header template. Its
        ''' TemplateControl is therefore set to the page explicitly before its resource text is
        ''' read.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLiteral4() As Global.System.Web.UI.WebControls.Literal
            Dim ctrl As Global.System.Web.UI.WebControls.Literal = New Global.System.Web.UI.WebControls.Literal()
            Me.Literal4 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "Literal4"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Home"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Header template body for HomeAccordion. It runs each time the pane instantiates its
        ''' header into the container __ctrl. It places the localized Home literal between two
        ''' slices of the string resource: offsets 1392 to 1810 (length 418) and 1810 to 2116
        ''' (length 306). The two slices sit back to back in the resource.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControl__control9(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1392, 418, True))
            Dim homeLiteral As Global.System.Web.UI.WebControls.Literal = Me.__BuildControlLiteral4()
            parser.AddParsedSubObject(homeLiteral)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1810, 306, True))
        End Sub

        ''' <summary>
        ''' Content template body for HomeAccordion: one literal that holds an empty, hidden div
        ''' with class accordionContent, and no server controls.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControl__control10(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                <div class=""accordionContent"" style=""display:none""></div>" & vbCrLf & "                            "))
        End Sub

        ''' <summary>
        ''' Creates the Home pane. Header and Content only wrap the two template methods in
        ''' CompiledTemplateBuilder; the methods run later, when the pane instantiates its
        ''' templates, not during this call.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlHomeAccordion() As Global.AjaxControlToolkit.AccordionPane
            Dim ctrl As Global.AjaxControlToolkit.AccordionPane = New Global.AjaxControlToolkit.AccordionPane()
            Me.HomeAccordion = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Header = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control9))
            ctrl.Content = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control10))
            ctrl.ID = "HomeAccordion"
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds HomeAccordion as the only pane in the accordion's Panes collection.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControl__control8(ByVal __ctrl As Global.AjaxControlToolkit.AccordionPaneCollection)
            Dim homePane As Global.AjaxControlToolkit.AccordionPane = Me.__BuildControlHomeAccordion()
            __ctrl.Add(homePane)
        End Sub

        ''' <summary>
        ''' Menu accordion. RequireOpenedPane True stops a click on the open pane's header from
        ''' closing it, so one pane stays open. SuppressHeaderPostbacks False leaves
        ''' postback-capable elements in headers working. The panes are added after the ID is set.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlMenuAccordion() As Global.AjaxControlToolkit.Accordion
            Dim ctrl As Global.AjaxControlToolkit.Accordion = New Global.AjaxControlToolkit.Accordion()
            Me.MenuAccordion = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "MenuAccordion"
            ctrl.RequireOpenedPane = True
            ctrl.SuppressHeaderPostbacks = False
            Me.__BuildControl__control8(ctrl.Panes)
            Return ctrl
        End Function

        ''' <summary>
        ''' Localized title shown first in the server status header.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLiteral2() As Global.System.Web.UI.WebControls.Literal
            Dim ctrl As Global.System.Web.UI.WebControls.Literal = New Global.System.Web.UI.WebControls.Literal()
            Me.Literal2 = ctrl
            ctrl.ID = "Literal2"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "ServerStatusUCTitle"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Localized name prompt. It is followed in the status panel by lblServer.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLabel2() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            Me.Label2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label2"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "NamePrompt"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Server name label. It is created with no Text, so it renders empty unless other code
        ''' sets it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControllblServer() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            Me.lblServer = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblServer"
            Return ctrl
        End Function

        ''' <summary>
        ''' The status, started and messages prompt labels each take one localized resource key and
        ''' are placed in order inside the status panel, separated by resource slices.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLabel1() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            Me.Label1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label1"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "StatusPrompt"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLabel4() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            Me.Label4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label4"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "StartedPrompt"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLabel5() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            Me.Label5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label5"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "MessagesPrompt"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Localized text for the view-log link in the status panel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLiteral5() As Global.System.Web.UI.WebControls.Literal
            Dim ctrl As Global.System.Web.UI.WebControls.Literal = New Global.System.Web.UI.WebControls.Literal()
            Me.Literal5 = ctrl
            ctrl.ID = "Literal5"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "ServerStatusView"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the server status panel as a two-row table of static markup with server controls
        ''' placed between the pieces. The order is: title, slice 2116 to 2724 (length 608), name
        ''' prompt, lblServer, status prompt, slice 2724 to 3147 (length 423), started prompt, slice
        ''' 3147 to 3515 (length 368), messages prompt, then the view-log link. The three slices
        ''' continue directly after the accordion header slices that end at 2116.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlServerStatusPanel() As Global.System.Web.UI.WebControls.Panel
            Dim ctrl As Global.System.Web.UI.WebControls.Panel = New Global.System.Web.UI.WebControls.Panel()
            Me.ServerStatusPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ServerStatusPanel"
            ctrl.CssClass = "nav-panel-div"
            Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("                        " & vbCrLf & "        <div class=""nonAccordionHeader"" id=""AccordionHeader_ServerStatus"">" & vbCrLf & "            <table style=""width:100%"">  " & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
            Dim titleLiteral As Global.System.Web.UI.WebControls.Literal = Me.__BuildControlLiteral2()
            parser.AddParsedSubObject(titleLiteral)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2116, 608, True))
            Dim namePromptLabel As Global.System.Web.UI.WebControls.Label = Me.__BuildControlLabel2()
            parser.AddParsedSubObject(namePromptLabel)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("</td>" & vbCrLf & "                        <td class=""left-nav"" style=""cursor: default"">" & vbCrLf & "                            "))
            Dim serverLabel As Global.System.Web.UI.WebControls.Label = Me.__BuildControllblServer()
            parser.AddParsedSubObject(serverLabel)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td class=""left-nav"" style=""cursor: default"">" & vbCrLf & "                            "))
            Dim statusPromptLabel As Global.System.Web.UI.WebControls.Label = Me.__BuildControlLabel1()
            parser.AddParsedSubObject(statusPromptLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2724, 423, True))
            Dim startedPromptLabel As Global.System.Web.UI.WebControls.Label = Me.__BuildControlLabel4()
            parser.AddParsedSubObject(startedPromptLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3147, 368, True))
            Dim messagesPromptLabel As Global.System.Web.UI.WebControls.Label = Me.__BuildControlLabel5()
            parser.AddParsedSubObject(messagesPromptLabel)
            ' The view-log anchor is plain markup, not a server control, so code cannot reach it.
            ' Its onclick calls ManagerApplication.LoadPageForMenuItem with fixed arguments and
            ' then returns false, so the empty href never navigates.
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("</td>" & vbCrLf & "                        <td class=""left-nav"">" & vbCrLf & "                            <a id=""ViewLogLink"" href="""" onclick=""javascript:ManagerApplication.LoadPageForMenuItem('GISServer','ViewLogFiles', true);return false;"">" & vbCrLf & "                                "))
            Dim viewLogLiteral As Global.System.Web.UI.WebControls.Literal = Me.__BuildControlLiteral5()
            parser.AddParsedSubObject(viewLogLiteral)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                             </a>            " & vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                </table>" & vbCrLf & "            </div>                    " & vbCrLf & "        "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Pins the control with ID ServerStatusPanel to the bottom-left of the window, 10 pixels
        ''' from the bottom edge. The link is made only by the TargetControlID string, so renaming
        ''' the panel's ID without changing this string breaks it. View state is off, so these
        ''' settings come from this builder on every request.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlAlwaysVisibleControlExtender1() As Global.AjaxControlToolkit.AlwaysVisibleControlExtender
            Dim ctrl As Global.AjaxControlToolkit.AlwaysVisibleControlExtender = New Global.AjaxControlToolkit.AlwaysVisibleControlExtender()
            Me.AlwaysVisibleControlExtender1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "AlwaysVisibleControlExtender1"
            ctrl.HorizontalSide = Global.AjaxControlToolkit.HorizontalSide.Left
            ctrl.VerticalSide = Global.AjaxControlToolkit.VerticalSide.Bottom
            ctrl.VerticalOffset = 10
            ctrl.TargetControlID = "ServerStatusPanel"
            ctrl.EnableViewState = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Localized header text for the help dialog. It has no ID and no page field, so it can be
        ''' reached only through HelpTopicsPanel's children.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControl__control11() As Global.System.Web.UI.WebControls.Literal
            Dim ctrl As Global.System.Web.UI.WebControls.Literal = New Global.System.Web.UI.WebControls.Literal()
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Help"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLiteral3() As Global.System.Web.UI.WebControls.Literal
            Dim ctrl As Global.System.Web.UI.WebControls.Literal = New Global.System.Web.UI.WebControls.Literal()
            Me.Literal3 = ctrl
            ctrl.ID = "Literal3"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "HelpTopics"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Empty placeholder inside the help dialog. This class adds no children to it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlHelpTopicsSection() As Global.System.Web.UI.WebControls.PlaceHolder
            Dim ctrl As Global.System.Web.UI.WebControls.PlaceHolder = New Global.System.Web.UI.WebControls.PlaceHolder()
            Me.HelpTopicsSection = ctrl
            ctrl.ID = "HelpTopicsSection"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlLiteral6() As Global.System.Web.UI.WebControls.Literal
            Dim ctrl As Global.System.Web.UI.WebControls.Literal = New Global.System.Web.UI.WebControls.Literal()
            Me.Literal6 = ctrl
            ctrl.ID = "Literal6"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "OnlineResources"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens in a new window. Neither Text nor NavigateUrl is set here.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlResourceCenterLink() As Global.System.Web.UI.WebControls.HyperLink
            Dim ctrl As Global.System.Web.UI.WebControls.HyperLink = New Global.System.Web.UI.WebControls.HyperLink()
            Me.ResourceCenterLink = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ResourceCenterLink"
            ctrl.Target = "_blank"
            Return ctrl
        End Function

        ''' <summary>
        ''' Localized text, opens in a new window, and no NavigateUrl is set here.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlContactLink() As Global.System.Web.UI.WebControls.HyperLink
            Dim ctrl As Global.System.Web.UI.WebControls.HyperLink = New Global.System.Web.UI.WebControls.HyperLink()
            Me.ContactLink = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ContactLink"
            ctrl.Target = "_blank"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "ContactESRI"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Fixed text "About", not taken from a resource, so it does not change with culture.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlAboutHelpLink() As Global.System.Web.UI.WebControls.Literal
            Dim ctrl As Global.System.Web.UI.WebControls.Literal = New Global.System.Web.UI.WebControls.Literal()
            Me.AboutHelpLink = ctrl
            ctrl.ID = "AboutHelpLink"
            ctrl.Text = "About"
            Return ctrl
        End Function

        ''' <summary>
        ''' Close button for the help dialog. UseSubmitBehavior False renders it as a plain button
        ''' instead of a submit button, and OnClientClick "return false;" stops any postback. Its ID
        ''' CancelHelp is the popup's CancelControlID.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlCancelHelp() As Global.System.Web.UI.WebControls.Button
            Dim ctrl As Global.System.Web.UI.WebControls.Button = New Global.System.Web.UI.WebControls.Button()
            Me.CancelHelp = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "CancelHelp"
            ctrl.OnClientClick = "return false;"
            ctrl.UseSubmitBehavior = False
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Close"), Global.System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Help dialog body: a 335px table with a header, the topics title, the empty topics
        ''' placeholder, an online-resources section, the two links, About and Close. Resource
        ''' slices 3515 to 3955 (length 440) and 3955 to 4522 (length 567) sit between them. It
        ''' starts hidden through display:none with view state off, and the modal popup extender
        ''' reveals it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlHelpTopicsPanel() As Global.System.Web.UI.WebControls.Panel
            Dim ctrl As Global.System.Web.UI.WebControls.Panel = New Global.System.Web.UI.WebControls.Panel()
            Me.HelpTopicsPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "HelpTopicsPanel"
            ctrl.BackColor = Global.System.Drawing.Color.White
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none;")
            ctrl.EnableViewState = False
            Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "            <table style=""width: 335px"">" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td class=""modalDialogHeaderRow"">" & vbCrLf & "                            "))
            Dim headerLiteral As Global.System.Web.UI.WebControls.Literal = Me.__BuildControl__control11()
            parser.AddParsedSubObject(headerLiteral)
            ' New String(ControlChars.Tab, n) repeats the tab n times. These literals only rebuild
            ' the original tab indentation of the markup and change nothing in the rendered
            ' layout.
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                    </tr>    " & vbCrLf & "                    <tr>" & vbCrLf & New String(ControlChars.Tab, 6) & "<td style=""padding-left:3px; padding-top: 4px;"">" & vbTab & vbTab & vbCrLf & New String(ControlChars.Tab, 7)))
            Dim topicsLiteral As Global.System.Web.UI.WebControls.Literal = Me.__BuildControlLiteral3()
            parser.AddParsedSubObject(topicsLiteral)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 6) & "</td>" & vbCrLf & "                    </tr>               " & vbCrLf & "                    <tr>" & vbCrLf & "                        <td style=""padding-left:20px"">        " & New String(ControlChars.Tab, 7) & vbCrLf & New String(ControlChars.Tab, 7)))
            Dim topicsSection As Global.System.Web.UI.WebControls.PlaceHolder = Me.__BuildControlHelpTopicsSection()
            parser.AddParsedSubObject(topicsSection)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3515, 440, True))
            Dim resourcesLiteral As Global.System.Web.UI.WebControls.Literal = Me.__BuildControlLiteral6()
            parser.AddParsedSubObject(resourcesLiteral)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbTab & "                           " & vbCrLf & New String(ControlChars.Tab, 6) & "</td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & New String(ControlChars.Tab, 6) & "<td style=""padding-left:20px"">        " & New String(ControlChars.Tab, 7) & vbCrLf & New String(ControlChars.Tab, 7) & "<table cellpadding=""3"" cellspacing=""3"">" & vbCrLf & New String(ControlChars.Tab, 8) & "<tr>" & vbCrLf & New String(ControlChars.Tab, 9) & "<td>" & vbCrLf & New String(ControlChars.Tab, 10)))
            Dim resourceCenter As Global.System.Web.UI.WebControls.HyperLink = Me.__BuildControlResourceCenterLink()
            parser.AddParsedSubObject(resourceCenter)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbTab & vbCrLf & New String(ControlChars.Tab, 9) & "</td>" & vbCrLf & New String(ControlChars.Tab, 8) & "</tr>" & vbCrLf & New String(ControlChars.Tab, 8) & "<tr>" & vbCrLf & New String(ControlChars.Tab, 9) & "<td>" & vbCrLf & New String(ControlChars.Tab, 10)))
            Dim contact As Global.System.Web.UI.WebControls.HyperLink = Me.__BuildControlContactLink()
            parser.AddParsedSubObject(contact)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3955, 567, True))
            Dim aboutLiteral As Global.System.Web.UI.WebControls.Literal = Me.__BuildControlAboutHelpLink()
            parser.AddParsedSubObject(aboutLiteral)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 9) & "</td>" & vbCrLf & New String(ControlChars.Tab, 9) & "<td align=""right"">" & vbCrLf & New String(ControlChars.Tab, 10)))
            Dim closeButton As Global.System.Web.UI.WebControls.Button = Me.__BuildControlCancelHelp()
            parser.AddParsedSubObject(closeButton)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 9) & "</td>" & vbCrLf & New String(ControlChars.Tab, 8) & "</tr>" & vbCrLf & New String(ControlChars.Tab, 7) & "</table>                            " & vbCrLf & "                        </td>" & vbCrLf & "                    </tr>                    " & vbCrLf & "                </table>" & vbCrLf & "        "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Hidden button whose only role here is to be the TargetControlID of HelpTopicsPopup,
        ''' since the extender needs a target control. Its display:none style keeps it out of view.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControldummyBtnForExtender() As Global.System.Web.UI.WebControls.Button
            Dim ctrl As Global.System.Web.UI.WebControls.Button = New Global.System.Web.UI.WebControls.Button()
            Me.dummyBtnForExtender = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dummyBtnForExtender"
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        ''' <summary>
        ''' Modal popup that shows HelpTopicsPanel over a background styled with modalBackClass.
        ''' Target, popup and cancel controls are linked only by ID strings, so each must match a
        ''' control ID built in this form. On cancel it runs
        ''' ManagerApplication._restoreSelectElementsForIE and returns false.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlHelpTopicsPopup() As Global.AjaxControlToolkit.ModalPopupExtender
            Dim ctrl As Global.AjaxControlToolkit.ModalPopupExtender = New Global.AjaxControlToolkit.ModalPopupExtender()
            Me.HelpTopicsPopup = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "HelpTopicsPopup"
            ctrl.BackgroundCssClass = "modalBackClass"
            ctrl.CancelControlID = "CancelHelp"
            ctrl.OnCancelScript = "ManagerApplication._restoreSelectElementsForIE();return false;"
            ctrl.PopupControlID = "HelpTopicsPanel"
            ctrl.TargetControlID = "dummyBtnForExtender"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the form, full height through its raw style attribute, and adds its children in
        ''' render order. The ScriptManager comes first, then the hidden callback button, the header
        ''' line (logged-in label, user name, date label, help link and logout), the menu accordion,
        ''' the status panel and its extender, the help panel, the dummy target button and the
        ''' popup. The resource slices between them run back to back from 4522 to 7108: 4522 length
        ''' 320, 4842 length 304, 5146 length 603, 5749 length 972 and 6721 length 387.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Function __BuildControlform1() As Global.System.Web.UI.HtmlControls.HtmlForm
            Dim ctrl As Global.System.Web.UI.HtmlControls.HtmlForm = New Global.System.Web.UI.HtmlControls.HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "height:100%")
            Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "    "))
            ' Placed first so the ScriptManager precedes the accordion and both extenders that
            ' rely on it.
            Dim scriptManagerControl As Global.System.Web.UI.ScriptManager = Me.__BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManagerControl)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("     " & vbCrLf & "     "))
            Dim pollButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = Me.__BuildControlbtnPollSOMForStatus()
            parser.AddParsedSubObject(pollButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4522, 320, True))
            Dim loggedInLabel As Global.System.Web.UI.WebControls.Label = Me.__BuildControlLabel3()
            parser.AddParsedSubObject(loggedInLabel)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                    "))
            Dim userNameControl As Global.System.Web.UI.WebControls.LoginName = Me.__BuildControlLoginName1()
            parser.AddParsedSubObject(userNameControl)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                    -" & vbCrLf & "                                    "))
            Dim dateTimeLabel As Global.System.Web.UI.WebControls.Label = Me.__BuildControllblDateTime()
            parser.AddParsedSubObject(dateTimeLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4842, 304, True))
            Dim helpAnchor As Global.System.Web.UI.HtmlControls.HtmlAnchor = Me.__BuildControlShowHelpLink()
            parser.AddParsedSubObject(helpAnchor)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("                            " & vbCrLf & "                                    |" & vbCrLf & "                                    "))
            Dim logoutControl As Global.System.Web.UI.WebControls.LoginStatus = Me.__BuildControlLoginStatus()
            parser.AddParsedSubObject(logoutControl)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5146, 603, True))
            Dim menu As Global.AjaxControlToolkit.Accordion = Me.__BuildControlMenuAccordion()
            parser.AddParsedSubObject(menu)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5749, 972, True))
            Dim statusPanel As Global.System.Web.UI.WebControls.Panel = Me.__BuildControlServerStatusPanel()
            parser.AddParsedSubObject(statusPanel)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("                    " & vbCrLf & "        " & vbCrLf & "        "))
            ' Added after the panel it targets, so ServerStatusPanel already exists in the same
            ' container when the extender looks it up by ID.
            Dim visibleExtender As Global.AjaxControlToolkit.AlwaysVisibleControlExtender = Me.__BuildControlAlwaysVisibleControlExtender1()
            parser.AddParsedSubObject(visibleExtender)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6721, 387, True))
            Dim helpPanel As Global.System.Web.UI.WebControls.Panel = Me.__BuildControlHelpTopicsPanel()
            parser.AddParsedSubObject(helpPanel)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("        " & vbCrLf & "        " & vbCrLf & "        "))
            Dim extenderTarget As Global.System.Web.UI.WebControls.Button = Me.__BuildControldummyBtnForExtender()
            parser.AddParsedSubObject(extenderTarget)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "        "))
            ' Added last among the server controls, after HelpTopicsPanel, CancelHelp and
            ' dummyBtnForExtender, the three controls its ID strings refer to.
            Dim helpPopup As Global.AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlHelpTopicsPopup()
            parser.AddParsedSubObject(helpPopup)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("                                                  " & vbCrLf & "        " & vbCrLf & "        " & vbCrLf & "        " & vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the page itself: it sets the theme name, calls InitializeCulture, then adds the
        ''' doctype/html literal, the head, the body opening, the form and the closing tags.
        ''' InitializeCulture runs before any builder, so every GetGlobalResourceObject call below
        ''' reads resources for the request's culture.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub __BuildControlTree(ByVal __ctrl As default_aspx)
            __ctrl.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            Dim head As Global.System.Web.UI.HtmlControls.HtmlHead = Me.__BuildControlHead1()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            Dim pageForm As Global.System.Web.UI.HtmlControls.HtmlForm = Me.__BuildControlform1()
            parser.AddParsedSubObject(pageForm)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' Order matters here. SetStringResourcePointer must run before __BuildControlTree, because
        ''' every CreateResourceBasedLiteralControl call reads offsets from that resource. The
        ''' dependencies are attached after the tree is built. ValidateInput turns on request
        ''' validation, so the form, query string and cookie collections are checked when they are
        ''' read later in the request.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a fixed integer that does not depend on the instance or on any input.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 80653220
        End Function

        ''' <summary>
        ''' Passes the request straight to the base page, which runs the page lifecycle, including
        ''' FrameworkInitialize and the control tree built above.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
