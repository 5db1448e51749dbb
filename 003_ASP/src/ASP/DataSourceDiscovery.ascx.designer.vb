Namespace ASP
    Public Class framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx
        Inherits Global.Manager_Framework_DataSourceDiscovery

        Private Shared initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx"
            If Not initialized Then
                initialized = True
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildServicesBrowserScriptReference() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Framework/javascript/ESRI.ADF.UI.ServicesBrowser.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildDataSourceDiscoveryScriptReference() As System.Web.UI.ScriptReference
            Dim reference As System.Web.UI.ScriptReference = New System.Web.UI.ScriptReference()
            reference.Path = "~/Framework/javascript/DataSourceDiscovery.js"
            Return reference
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildScripts(ByVal scripts As System.Web.UI.ScriptReferenceCollection)
            Dim browserScript As System.Web.UI.ScriptReference = BuildServicesBrowserScriptReference()
            scripts.Add(browserScript)
            Dim discoveryScript As System.Web.UI.ScriptReference = BuildDataSourceDiscoveryScriptReference()
            scripts.Add(discoveryScript)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildScriptManagerProxy1() As System.Web.UI.ScriptManagerProxy
            Dim proxy As System.Web.UI.ScriptManagerProxy = New System.Web.UI.ScriptManagerProxy()
            ScriptManagerProxy1 = proxy
            proxy.ID = "ScriptManagerProxy1"
            BuildScripts(proxy.Scripts)
            Return proxy
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildDataSourceDiscoveryDialog() As System.Web.UI.WebControls.Panel
            Dim panel As System.Web.UI.WebControls.Panel = New System.Web.UI.WebControls.Panel()
            DataSourceDiscoveryDialog = panel
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.BackColor = System.Drawing.Color.White
            panel.ID = "DataSourceDiscoveryDialog"
            CType(panel, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none")
            Dim parser As System.Web.UI.IParserAccessor = panel
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("    " & vbCrLf & "    " & vbCrLf))
            Return panel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildLaunchButton() As System.Web.UI.WebControls.Button
            Dim button As System.Web.UI.WebControls.Button = New System.Web.UI.WebControls.Button()
            btnLaunchDatasourceModalPopup = button
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "btnLaunchDatasourceModalPopup"
            button.EnableViewState = False
            CType(button, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none")
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildLaunchDatasourceModalPopupExtender() As AjaxControlToolkit.ModalPopupExtender
            Dim extender As AjaxControlToolkit.ModalPopupExtender = New AjaxControlToolkit.ModalPopupExtender()
            LaunchDatasourceModalPopupExtender = extender
            extender.ApplyStyleSheetSkin(Me.Page)
            extender.ID = "LaunchDatasourceModalPopupExtender"
            extender.EnableViewState = False
            extender.BackgroundCssClass = "modalBackClass"
            extender.X = 20
            extender.Y = 0
            extender.TargetControlID = "btnLaunchDatasourceModalPopup"
            extender.PopupControlID = "DataSourceDiscoveryDialog"
            Return extender
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildControlTree(ByVal control As framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx)
            Dim proxy As System.Web.UI.ScriptManagerProxy = BuildScriptManagerProxy1()
            Dim parser As System.Web.UI.IParserAccessor = control
            parser.AddParsedSubObject(proxy)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
            Dim dialog As System.Web.UI.WebControls.Panel = BuildDataSourceDiscoveryDialog()
            parser.AddParsedSubObject(dialog)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("    " & vbCrLf & vbCrLf & vbCrLf))
            Dim launchButton As System.Web.UI.WebControls.Button = BuildLaunchButton()
            parser.AddParsedSubObject(launchButton)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim extender As AjaxControlToolkit.ModalPopupExtender = BuildLaunchDatasourceModalPopupExtender()
            parser.AddParsedSubObject(extender)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(Space(84) & vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
