Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class notauthorized_aspx
    Inherits Global.NotAuthorized

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/NotAuthorized.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/NotAuthorized.aspx"
            dependencies(1) = "~/NotAuthorized.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlTitle
        Dim titleControl As New HtmlTitle()
        Dim parser As IParserAccessor = titleControl
        parser.AddParsedSubObject(New LiteralControl("Untitled Page"))
        Return titleControl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim titleControl As HtmlTitle = __BuildControl__control3()
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(titleControl)
        Return head
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel1() As Label
        Dim sorryLabel As New Label()
        Label1 = sorryLabel
        sorryLabel.ApplyStyleSheetSkin(Me)
        sorryLabel.ID = "Label1"
        sorryLabel.Font.Bold = True
        sorryLabel.Font.Size = New FontUnit(New Unit(1.5, UnitType.Em))
        sorryLabel.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Sorry"), CultureInfo.CurrentCulture)
        Return sorryLabel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel2() As Label
        Dim forbiddenLabel As New Label()
        Label2 = forbiddenLabel
        forbiddenLabel.ApplyStyleSheetSkin(Me)
        forbiddenLabel.ID = "Label2"
        forbiddenLabel.Width = New Unit(75.0, UnitType.Percentage)
        forbiddenLabel.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Forbidden"), CultureInfo.CurrentCulture)
        Return forbiddenLabel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPanel1() As Panel
        Dim messagePanel As New Panel()
        Panel1 = messagePanel
        messagePanel.ApplyStyleSheetSkin(Me)
        messagePanel.ID = "Panel1"
        messagePanel.Height = New Unit(192.0, UnitType.Pixel)
        messagePanel.Width = New Unit(961.0, UnitType.Pixel)
        CType(messagePanel, IAttributeAccessor).SetAttribute("style", "left: 6px; position: relative")
        Dim parser As IParserAccessor = messagePanel
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <br />" & vbCrLf & "            "))
        Dim sorryLabel As Label = __BuildControlLabel1()
        parser.AddParsedSubObject(sorryLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <br />" & vbCrLf & "            <br />" & vbCrLf & "            "))
        Dim forbiddenLabel As Label = __BuildControlLabel2()
        parser.AddParsedSubObject(forbiddenLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <br />" & vbCrLf & "            <br />  " & vbCrLf & "        "))
        Return messagePanel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim pageForm As New HtmlForm()
        form1 = pageForm
        pageForm.ID = "form1"
        Dim messagePanel As Panel = __BuildControlPanel1()
        Dim parser As IParserAccessor = pageForm
        parser.AddParsedSubObject(messagePanel)
        pageForm.SetRenderMethodDelegate(New RenderMethod(AddressOf __Renderform1))
        Return pageForm
    End Function

    Private Sub __Renderform1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf & "     ")
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write("    " & vbCrLf & "        <script language=""javascript"">" & vbCrLf & "            if(top.ManagerApplication)" & vbCrLf & "                top.ManagerApplication.SetPageTitle('")
        __w.Write(Global.Resources.ManagerResources.LogLevelError)
        __w.Write("');" & vbCrLf & "        </script>" & vbCrLf & "    ")
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As notauthorized_aspx)
        __ctrl.Theme = "SiteBuilder"
        InitializeCulture()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        Dim head As HtmlHead = __BuildControl__control2()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        Dim pageForm As HtmlForm = __BuildControlform1()
        parser.AddParsedSubObject(pageForm)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
        Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 562541923
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
