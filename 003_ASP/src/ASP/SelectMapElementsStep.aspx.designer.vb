Option Strict On
Option Explicit On

Namespace ASP

    Public Class modules_applications_wizard_selectmapelementsstep_aspx
        Inherits Global.Modules_Applications_Wizard_SelectMapElementsStep
        Implements System.Web.IHttpHandler

        Private Shared __initialized As Boolean

        Private Shared __stringResource As Object

        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Modules/Applications/Wizard/SelectMapElementsStep.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(3) As String
                dependencies(0) = "~/Modules/Applications/Wizard/SelectMapElementsStep.aspx"
                dependencies(1) = "~/Modules/Applications/Wizard/SelectMapElementsStep.aspx.vb"
                dependencies(2) = "~/Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx"
                dependencies(3) = "~/Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx.vb"
                __fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle
            Dim titleControl As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
            Dim parser As System.Web.UI.IParserAccessor = titleControl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Select Map Elements"))
            Return titleControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
            Dim headControl As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim titleControl As System.Web.UI.HtmlControls.HtmlTitle = __BuildControl__control3()
            Dim parser As System.Web.UI.IParserAccessor = headControl
            parser.AddParsedSubObject(titleControl)
            Return headControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/SelectMapElementsStep.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.ImageFileBrowser.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.TocConfigurator.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.ScaleBarConfigurator.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.OverviewMapConfigurator.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.NavigationConfigurator.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.ZoomLevelConfigurator.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.MapCopyrightTextConfigurator.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.ToolbarConfigurator.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As System.Web.UI.ScriptReferenceCollection)
            Dim stepScript As System.Web.UI.ScriptReference = __BuildControl__control5()
            __ctrl.Add(stepScript)
            Dim imageBrowserScript As System.Web.UI.ScriptReference = __BuildControl__control6()
            __ctrl.Add(imageBrowserScript)
            Dim tocScript As System.Web.UI.ScriptReference = __BuildControl__control7()
            __ctrl.Add(tocScript)
            Dim scaleBarScript As System.Web.UI.ScriptReference = __BuildControl__control8()
            __ctrl.Add(scaleBarScript)
            Dim overviewMapScript As System.Web.UI.ScriptReference = __BuildControl__control9()
            __ctrl.Add(overviewMapScript)
            Dim navigationScript As System.Web.UI.ScriptReference = __BuildControl__control10()
            __ctrl.Add(navigationScript)
            Dim zoomLevelScript As System.Web.UI.ScriptReference = __BuildControl__control11()
            __ctrl.Add(zoomLevelScript)
            Dim copyrightTextScript As System.Web.UI.ScriptReference = __BuildControl__control12()
            __ctrl.Add(copyrightTextScript)
            Dim toolbarScript As System.Web.UI.ScriptReference = __BuildControl__control13()
            __ctrl.Add(toolbarScript)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlScriptManager1() As System.Web.UI.ScriptManager
            Dim manager As System.Web.UI.ScriptManager = New System.Web.UI.ScriptManager()
            ScriptManager1 = manager
            manager.ID = "ScriptManager1"
            manager.AsyncPostBackTimeout = 950000
            manager.EnablePageMethods = True
            __BuildControl__control4(manager.Scripts)
            Return manager
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlwebControlRefreshWorkAround() As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
            Dim refreshButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = New ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton()
            webControlRefreshWorkAround = refreshButton
            refreshButton.ApplyStyleSheetSkin(Me)
            refreshButton.ID = "webControlRefreshWorkAround"
            CType(refreshButton, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none")
            Return refreshButton
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldataSourceDiscovery() As framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx
            Dim discovery As framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx = New framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx()
            dataSourceDiscovery = discovery
            discovery.InitializeAsUserControl(Me.Page)
            discovery.ID = "dataSourceDiscovery"
            discovery.ArcGISServerOnly = False
            discovery.Include_OGC_WMS_DataSources = True
            Return discovery
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMapResourceManager1() As ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager
            Dim resourceManager As ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager = New ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager()
            MapResourceManager1 = resourceManager
            resourceManager.ApplyStyleSheetSkin(Me)
            resourceManager.UseDefaultWebResources = True
            resourceManager.ID = "MapResourceManager1"
            Return resourceManager
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlLabel2() As System.Web.UI.WebControls.Label
            Dim descriptionLabel As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Label2 = descriptionLabel
            descriptionLabel.ApplyStyleSheetSkin(Me)
            descriptionLabel.ID = "Label2"
            descriptionLabel.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MapElementsStepDescription"), System.Globalization.CultureInfo.CurrentCulture)
            Return descriptionLabel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlLabel1() As System.Web.UI.WebControls.Label
            Dim propertiesLabel As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Label1 = propertiesLabel
            propertiesLabel.ApplyStyleSheetSkin(Me)
            propertiesLabel.ID = "Label1"
            propertiesLabel.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "MapElementProperties"), System.Globalization.CultureInfo.CurrentCulture)
            Return propertiesLabel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpageElementsConfigurator() As System.Web.UI.WebControls.Panel
            Dim configuratorPanel As System.Web.UI.WebControls.Panel = New System.Web.UI.WebControls.Panel()
            pageElementsConfigurator = configuratorPanel
            configuratorPanel.ApplyStyleSheetSkin(Me)
            configuratorPanel.CssClass = "panel"
            CType(configuratorPanel, System.Web.UI.IAttributeAccessor).SetAttribute("style", "padding:5px;width: 305px;height:300px;")
            configuratorPanel.ID = "pageElementsConfigurator"
            configuratorPanel.EnableViewState = False
            Dim parser As System.Web.UI.IParserAccessor = configuratorPanel
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                "))
            Return configuratorPanel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnPrevious() As System.Web.UI.WebControls.Button
            Dim previousButton As System.Web.UI.WebControls.Button = New System.Web.UI.WebControls.Button()
            btnPrevious = previousButton
            previousButton.ApplyStyleSheetSkin(Me)
            previousButton.ID = "btnPrevious"
            previousButton.OnClientClick = "if(top.ManagerApplication.IsDisplayingModalPopup)return false;parent.ApplicationBuilderWizard.PreviousWizardStep('SelectMapElementsStep');return false;"
            previousButton.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "PreviousButton"), System.Globalization.CultureInfo.CurrentCulture)
            Return previousButton
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnNext() As System.Web.UI.WebControls.Button
            Dim nextButton As System.Web.UI.WebControls.Button = New System.Web.UI.WebControls.Button()
            btnNext = nextButton
            nextButton.ApplyStyleSheetSkin(Me)
            nextButton.ID = "btnNext"
            nextButton.OnClientClick = "parent.ApplicationBuilderWizard.NextWizardStep('SelectMapElementsStep');return false;"
            nextButton.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "NextButton"), System.Globalization.CultureInfo.CurrentCulture)
            Return nextButton
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnFinish() As System.Web.UI.WebControls.Button
            Dim finishButton As System.Web.UI.WebControls.Button = New System.Web.UI.WebControls.Button()
            btnFinish = finishButton
            finishButton.ApplyStyleSheetSkin(Me)
            finishButton.ID = "btnFinish"
            finishButton.UseSubmitBehavior = False
            finishButton.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "Finish"), System.Globalization.CultureInfo.CurrentCulture)
            Return finishButton
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As System.Web.UI.WebControls.Button
            Dim cancelButton As System.Web.UI.WebControls.Button = New System.Web.UI.WebControls.Button()
            btnCancel = cancelButton
            cancelButton.ApplyStyleSheetSkin(Me)
            cancelButton.ID = "btnCancel"
            cancelButton.UseSubmitBehavior = False
            cancelButton.Text = System.Convert.ToString(MyBase.GetGlobalResourceObject("ManagerResources", "CancelBtn"), System.Globalization.CultureInfo.CurrentCulture)
            Return cancelButton
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim formControl As System.Web.UI.HtmlControls.HtmlForm = New System.Web.UI.HtmlControls.HtmlForm()
            form1 = formControl
            formControl.ID = "form1"
            Dim parser As System.Web.UI.IParserAccessor = formControl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    "))
            Dim manager As System.Web.UI.ScriptManager = __BuildControlScriptManager1()
            parser.AddParsedSubObject(manager)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("        " & vbCrLf & "                            " & vbCrLf & "    <!-- This control is added to workaround the problem that the resource manager cannot" & vbCrLf & "         be the first control on the page -->                            " & vbCrLf & "    "))
            Dim refreshButton As ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = __BuildControlwebControlRefreshWorkAround()
            parser.AddParsedSubObject(refreshButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("    " & vbCrLf & "    "))
            Dim discovery As framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx = __BuildControldataSourceDiscovery()
            parser.AddParsedSubObject(discovery)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("                                                    " & vbCrLf & "    <!-- Used to initialize map resources for the OvMap -->" & vbCrLf & "    "))
            Dim resourceManager As ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager = __BuildControlMapResourceManager1()
            parser.AddParsedSubObject(resourceManager)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(34619, 261, True))
            Dim descriptionLabel As System.Web.UI.WebControls.Label = __BuildControlLabel2()
            parser.AddParsedSubObject(descriptionLabel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(34880, 779, True))
            Dim propertiesLabel As System.Web.UI.WebControls.Label = __BuildControlLabel1()
            parser.AddParsedSubObject(propertiesLabel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("   " & vbCrLf & "                                <br />                                                            " & vbCrLf & "                                "))
            Dim configuratorPanel As System.Web.UI.WebControls.Panel = __BuildControlpageElementsConfigurator()
            parser.AddParsedSubObject(configuratorPanel)
            parser.AddParsedSubObject(MyBase.CreateResourceBasedLiteralControl(35659, 599, True))
            Dim previousButton As System.Web.UI.WebControls.Button = __BuildControlbtnPrevious()
            parser.AddParsedSubObject(previousButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
            Dim nextButton As System.Web.UI.WebControls.Button = __BuildControlbtnNext()
            parser.AddParsedSubObject(nextButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("                    " & vbCrLf & "                    "))
            Dim finishButton As System.Web.UI.WebControls.Button = __BuildControlbtnFinish()
            parser.AddParsedSubObject(finishButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
            Dim cancelButton As System.Web.UI.WebControls.Button = __BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                </div>        " & vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table> " & vbCrLf & "  </div>" & vbCrLf & "         " & vbCrLf & "     " & vbCrLf & "    "))
            Return formControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As modules_applications_wizard_selectmapelementsstep_aspx)
            __ctrl.EnableEventValidation = False
            __ctrl.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim headControl As System.Web.UI.HtmlControls.HtmlHead = __BuildControl__control2()
            parser.AddParsedSubObject(headControl)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body onload=""StartMapPageElementsPanelController(document);$get('form1').setAttribute('autocomplete', 'off');"">" & vbCrLf & "    "))
            Dim formControl As System.Web.UI.HtmlControls.HtmlForm = __BuildControlform1()
            parser.AddParsedSubObject(formControl)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "    <script language=""javascript"" type=""text/javascript"">        " & vbCrLf & "        if(Sys.Browser.agent == Sys.Browser.Firefox) // " & vbCrLf & "            $get('btnNext').focus();" & vbCrLf & "    </script>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            MyBase.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            MyBase.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 455383425
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
