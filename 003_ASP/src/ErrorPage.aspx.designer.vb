Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Partial Public Class ErrorPage

    '''<summary>
    '''Head1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''ScriptManager control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ScriptManager As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''lblSorry control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSorry As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblErrorMsg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblErrorMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Panel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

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
    Public Class errorpage_aspx
        Inherits Global.ErrorPage

        Private Shared _initialized As Boolean
        Private Shared _fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/ErrorPage.aspx"
            If Not _initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/ErrorPage.aspx"
                dependencies(1) = "~/ErrorPage.aspx.vb"
                _fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
        End Sub

        Private Function BuildControlTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Error page"))
            Return title
        End Function

        Private Function BuildControlHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim title As HtmlTitle = BuildControlTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Return head
        End Function

        Private Function BuildControlScriptManager() As Global.System.Web.UI.ScriptManager
            Dim manager As New Global.System.Web.UI.ScriptManager()
            ScriptManager = manager
            manager.ID = "ScriptManager"
            Return manager
        End Function

        Private Function BuildControllblSorry() As Label
            Dim lbl As New Label()
            lblSorry = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSorry"
            lbl.Font.Bold = True
            lbl.Font.Size = New FontUnit(New Unit(1.5, UnitType.Em))
            lbl.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Sorry"), System.Globalization.CultureInfo.CurrentCulture)
            Return lbl
        End Function

        Private Function BuildControllblErrorMsg() As Label
            Dim lbl As New Label()
            lblErrorMsg = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblErrorMsg"
            lbl.Width = New Unit(75.0, UnitType.Percentage)
            lbl.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "ErrorLabel1"), System.Globalization.CultureInfo.CurrentCulture)
            Return lbl
        End Function

        Private Function BuildControlPanel1() As Panel
            Dim pnl As New Panel()
            Panel1 = pnl
            pnl.ApplyStyleSheetSkin(Me)
            pnl.ID = "Panel1"
            pnl.Height = New Unit(192.0, UnitType.Pixel)
            pnl.Width = New Unit(961.0, UnitType.Pixel)
            DirectCast(pnl, IAttributeAccessor).SetAttribute("style", "left: 6px; position: relative")
            Dim parser As IParserAccessor = pnl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <br />" & vbCrLf & "            "))
            Dim sorryLabel As Label = BuildControllblSorry()
            parser.AddParsedSubObject(sorryLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <br />" & vbCrLf & "            <br />" & vbCrLf & "            "))
            Dim errorLabel As Label = BuildControllblErrorMsg()
            parser.AddParsedSubObject(errorLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <br />" & vbCrLf & "            <br />  " & vbCrLf & "        "))
            Return pnl
        End Function

        Private Function BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            DirectCast(form, IAttributeAccessor).SetAttribute("style", "height: 100%")
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       "))
            Dim manager As Global.System.Web.UI.ScriptManager = BuildControlScriptManager()
            parser.AddParsedSubObject(manager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       "))
            Dim pnl As Panel = BuildControlPanel1()
            parser.AddParsedSubObject(pnl)
            parser.AddParsedSubObject(New LiteralControl("              " & vbCrLf & "    "))
            Return form
        End Function

        Private Sub BuildControlTree(ByVal ctrl As errorpage_aspx)
            ctrl.Theme = "SiteBuilder"
            Me.InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            Dim head As HtmlHead = BuildControlHead1()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            Dim form As HtmlForm = BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf))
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
            Return -1165011353
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
