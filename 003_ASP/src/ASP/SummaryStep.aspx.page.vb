' Builds the Summary Step page of the application builder wizard as a control tree in code. The
' constructor sets the page path and, the first time any instance is built, loads the shared
' string resource and file dependencies. FrameworkInitialize then calls __BuildControlTree, which
' emits the document shell, the head with its title, and the form. The form builder calls one
' builder per server control, and each builder assigns its control to the matching base-class
' field so the code-behind can reach it. Static HTML between the controls is added as literal
' controls, some read from the shared string resource, and the order in which children are added
' is the order the page renders.
Namespace ASP

    Public Class modules_applications_wizard_summarystep_aspx
        Inherits Global.Modules_Applications_Wizard_SummaryStep
        Implements System.Web.IHttpHandler

        ''' <summary>
        ''' Shared by every instance in the AppDomain and set after the first constructor run, so
        ''' the resource read and dependency lookup below happen only once.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Read once in the constructor and handed to SetStringResourcePointer in
        ''' FrameworkInitialize; every CreateResourceBasedLiteralControl call in the form builder
        ''' takes its markup from it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped dependencies on the markup file and its code-behind, re-added to each instance
        ''' in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every instance before the shared-state check, because the virtual path is
            ' per-instance page state.
            Me.AppRelativeVirtualPath = "~/Modules/Applications/Wizard/SummaryStep.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/Modules/Applications/Wizard/SummaryStep.aspx"
                dependencies(1) = "~/Modules/Applications/Wizard/SummaryStep.aspx.vb"
                __fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
                ' The flag is set last, so later instances skip this block only once both shared
                ' values are filled.
                __initialized = True
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlTitle()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Summary Step"))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the head element with ID "head", whose only child is the title from
        ''' __BuildControl__control3.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = __BuildControl__control3()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.ScriptReference
            Dim ctrl As New System.Web.UI.ScriptReference()
            ctrl.Path = "~/Modules/Applications/javascript/SummaryStep.js"
            Return ctrl
        End Function

        ''' <summary>
        ''' Fills the ScriptManager's Scripts collection with the single reference to the page's
        ''' client script file.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As System.Web.UI.ScriptReferenceCollection)
            Dim reference As System.Web.UI.ScriptReference = __BuildControl__control5()
            __ctrl.Add(reference)
        End Sub

        ''' <summary>
        ''' Creates ScriptManager1, stores it in the base-class field and registers the page script
        ''' through __BuildControl__control4; the form builder adds it as the first server control
        ''' inside the form.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlScriptManager1() As System.Web.UI.ScriptManager
            Dim ctrl As New System.Web.UI.ScriptManager()
            ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            __BuildControl__control4(ctrl.Scripts)
            Return ctrl
        End Function

        ''' <summary>
        ''' Each builder follows the same order: create the control, store it in the field the
        ''' code-behind uses, apply the skin, then set the ID and properties, so values set here
        ''' override the skin.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblStatus() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lblStatus = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblStatus"
            ' Convert.ToString turns a Nothing lookup result into an empty string, so a missing
            ' resource key leaves the label blank instead of throwing.
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "SummaryLabel1"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Same pattern as lblStatus plus a bold font; the next three prompt builders differ only
        ''' in ID and resource key.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblHostPrompt() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lblHostPrompt = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblHostPrompt"
            ctrl.Font.Bold = True
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "HostMachinePrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblSiteNamePrompt() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lblSiteNamePrompt = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblSiteNamePrompt"
            ctrl.Font.Bold = True
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "ApplicationNamePrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblUrlPrompt() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lblUrlPrompt = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblUrlPrompt"
            ctrl.Font.Bold = True
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "URLPrompt"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPhysDirPrompt() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lblPhysDirPrompt = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblPhysDirPrompt"
            ctrl.Font.Bold = True
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "SummaryLabel2"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Starts checked when the tree is built; on postback, the posted state loaded later in the
        ''' lifecycle replaces this value.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkViewSite() As System.Web.UI.WebControls.CheckBox
            Dim ctrl As New System.Web.UI.WebControls.CheckBox()
            chkViewSite = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkViewSite"
            ctrl.Checked = True
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "SummaryLabel3"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnPrevious() As System.Web.UI.WebControls.Button
            Dim ctrl As New System.Web.UI.WebControls.Button()
            btnPrevious = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnPrevious"
            ' The client script asks the parent frame's wizard object to step back from
            ' SummaryStep and returns false, so this button never posts back.
            ctrl.OnClientClick = "parent.ApplicationBuilderWizard.PreviousWizardStep('SummaryStep');return false;"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "PreviousButton"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' No click script is set here; Page_PreRender in the code-behind attaches onclick for
        ''' Finish and Cancel on first load.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnFinish() As System.Web.UI.WebControls.Button
            Dim ctrl As New System.Web.UI.WebControls.Button()
            btnFinish = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnFinish"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Finish"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As System.Web.UI.WebControls.Button
            Dim ctrl As New System.Web.UI.WebControls.Button()
            btnCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCancel"
            ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "CancelBtn"), System.Globalization.CultureInfo.CurrentCulture)
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds children in rendered order: the ScriptManager first, then the opening layout
        ''' markup, then server controls alternating with literal markup. Each
        ''' CreateResourceBasedLiteralControl call reads static HTML from the string resource set in
        ''' FrameworkInitialize, so moving a call moves that markup on the page.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlForm()
            form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    "))
            Dim scriptManager As System.Web.UI.ScriptManager = __BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManager)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    <div id=""SummaryStepPanel"" class=""applicationBuilderWizardStep"">        " & vbCrLf & "        <table id=""SummaryStepLayout"" class=""applicationBuilderWizardStepBody""> " & vbCrLf & "            <tr>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            Dim statusLabel As System.Web.UI.WebControls.Label = __BuildControllblStatus()
            parser.AddParsedSubObject(statusLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(42521, 348, True))
            Dim hostLabel As System.Web.UI.WebControls.Label = __BuildControllblHostPrompt()
            parser.AddParsedSubObject(hostLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(42869, 304, True))
            Dim siteNameLabel As System.Web.UI.WebControls.Label = __BuildControllblSiteNamePrompt()
            parser.AddParsedSubObject(siteNameLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(43173, 293, True))
            Dim urlLabel As System.Web.UI.WebControls.Label = __BuildControllblUrlPrompt()
            parser.AddParsedSubObject(urlLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(43466, 292, True))
            Dim physDirLabel As System.Web.UI.WebControls.Label = __BuildControllblPhysDirPrompt()
            parser.AddParsedSubObject(physDirLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(43758, 419, True))
            Dim viewSiteCheck As System.Web.UI.WebControls.CheckBox = __BuildControlchkViewSite()
            parser.AddParsedSubObject(viewSiteCheck)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(44177, 278, True))
            Dim previousButton As System.Web.UI.WebControls.Button = __BuildControlbtnPrevious()
            parser.AddParsedSubObject(previousButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Dim finishButton As System.Web.UI.WebControls.Button = __BuildControlbtnFinish()
            parser.AddParsedSubObject(finishButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                        "))
            Dim cancelButton As System.Web.UI.WebControls.Button = __BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    </div>        " & vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>           " & vbCrLf & "    </div>" & vbCrLf & "    " & vbCrLf & "    " & vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' __ctrl is the page itself, passed in by FrameworkInitialize. The theme is assigned and
        ''' the culture initialised before any control is built, so the resource lookups in the
        ''' builders use the request's culture.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As modules_applications_wizard_summarystep_aspx)
            __ctrl.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim head As System.Web.UI.HtmlControls.HtmlHead = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            ' The body's onload handler calls LoadSummaryMessage on the client once the document
            ' has loaded.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body onload=""LoadSummaryMessage(document)"">" & vbCrLf & "    "))
            Dim form As System.Web.UI.HtmlControls.HtmlForm = __BuildControlform1()
            parser.AddParsedSubObject(form)
            ' The trailing script focuses the Finish button only when the client library reports
            ' Firefox; $get and Sys.Browser come from the scripts served through ScriptManager1.
            ' The lookup by "btnFinish" relies on the button's client ID equalling its server ID,
            ' which holds while it sits directly in the form with no naming container between.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "    <script language=""javascript"" type=""text/javascript"">        " & vbCrLf & "        if(Sys.Browser.agent == Sys.Browser.Firefox) // " & vbCrLf & "            $get('btnFinish').focus();" & vbCrLf & "    </script>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' Base initialisation runs first, then the string resource pointer is set before
        ''' __BuildControlTree, because the resource-based literal controls read from it.
        ''' Dependencies are added after the tree is built, and ValidateInput turns on request
        ''' validation so posted values are checked when they are read.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            MyBase.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            MyBase.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a fixed value that identifies this page type to the framework.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 824875538
        End Function

        ''' <summary>
        ''' Delegates to the base Page handler, which runs the full page lifecycle for the request.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class

End Namespace
