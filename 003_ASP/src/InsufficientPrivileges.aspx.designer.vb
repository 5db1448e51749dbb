Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Partial Public Class InsufficientPrivileges

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''Label2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Application property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class

Namespace ASP
    Public Class insufficientprivileges_aspx
        Inherits Global.InsufficientPrivileges

        Private Shared _initialized As Boolean
        Private Shared _fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/InsufficientPrivileges.aspx"
            If Not _initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/InsufficientPrivileges.aspx"
                dependencies(1) = "~/InsufficientPrivileges.aspx.vb"
                _fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
        End Sub

        Private Function BuildControlTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Untitled Page"))
            Return title
        End Function

        Private Function BuildControlHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = BuildControlTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Return head
        End Function

        Private Function BuildControlScriptManager1() As Global.System.Web.UI.ScriptManager
            Dim manager As New Global.System.Web.UI.ScriptManager()
            ScriptManager1 = manager
            manager.ID = "ScriptManager1"
            Return manager
        End Function

        Private Function BuildControlLabel2() As Label
            Dim lbl As New Label()
            Label2 = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "Label2"
            lbl.Width = New Unit(75.0, UnitType.Percentage)
            lbl.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "InsufficientPrivileges"), System.Globalization.CultureInfo.CurrentCulture)
            Return lbl
        End Function

        Private Function BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim manager As Global.System.Web.UI.ScriptManager = BuildControlScriptManager1()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(manager)
            Dim messageLabel As Label = BuildControlLabel2()
            parser.AddParsedSubObject(messageLabel)
            form.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderForm1))
            Return form
        End Function

        Private Sub RenderForm1(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            writer.Write(vbCrLf & "    ")
            parameterContainer.Controls(0).RenderControl(writer)
            writer.Write(vbCrLf & "    <div style=""padding-left:15px"">" & vbCrLf & "        ")
            parameterContainer.Controls(1).RenderControl(writer)
            writer.Write(vbCrLf & "    </div>" & vbCrLf & "        <script language=""javascript"" type=""text/javascript"">" & vbCrLf & "            if(top.ManagerApplication)" & vbCrLf & "                top.ManagerApplication.SetPageTitle('")
            writer.Write(Resources.ManagerResources.LogLevelError)
            writer.Write("');" & vbCrLf & "        </script>" & vbCrLf & "    ")
        End Sub

        Private Sub BuildControlTree(ByVal ctrl As insufficientprivileges_aspx)
            ctrl.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim head As HtmlHead = BuildControlHead()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            Dim form As HtmlForm = BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(_fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -319161705
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
