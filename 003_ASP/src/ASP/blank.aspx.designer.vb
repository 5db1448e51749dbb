Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace ASP
Public Class modules_applications_wizard_blank_aspx
    Inherits Global.Modules_Applications_Wizard_blank
    Implements System.Web.IHttpHandler

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Modules/Applications/Wizard/blank.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Modules/Applications/Wizard/blank.aspx"
            dependencies(1) = "~/Modules/Applications/Wizard/blank.aspx.cs"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle
        Dim ctrl As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Untitled Page"))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
        Dim ctrl As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
        Dim title As System.Web.UI.HtmlControls.HtmlTitle = __BuildControl__control3()
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(title)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control4() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.Font.Bold = True
        ctrl.Text = System.Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Loading"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
        Dim ctrl As System.Web.UI.HtmlControls.HtmlForm = New System.Web.UI.HtmlControls.HtmlForm()
        form1 = ctrl
        ctrl.ID = "form1"
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18658, 267, True))
        Dim loadingLabel As System.Web.UI.WebControls.Label = __BuildControl__control4()
        parser.AddParsedSubObject(loadingLabel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>        " & vbCrLf & "    </div>" & vbCrLf & "    "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As modules_applications_wizard_blank_aspx)
        __ctrl.Theme = "SiteBuilder"
        InitializeCulture()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        Dim head As System.Web.UI.HtmlControls.HtmlHead = __BuildControl__control2()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        Dim form As System.Web.UI.HtmlControls.HtmlForm = __BuildControlform1()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & vbTab & "<script type=""text/javascript"" language=""javascript"">" & vbCrLf & vbTab & vbTab & "if(top.ManagerApplication)" & vbCrLf & vbTab & vbTab & vbTab & "top.ManagerApplication.StopModalPopUp();" & vbCrLf & vbTab & "</script>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
        Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 811019769
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
