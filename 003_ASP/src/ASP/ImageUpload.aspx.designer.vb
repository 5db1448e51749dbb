Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class modules_applications_wizard_imageupload_aspx
    Inherits Global.Modules_Applications_Wizard_MapPageElements_ImageUpload

    Private Shared pageInitialized As Boolean
    Private Shared pageStringResource As Object
    Private Shared pageFileDependencies As Object

    <DebuggerNonUserCode()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Modules/Applications/Wizard/ImageUpload.aspx"
        If Not pageInitialized Then
            pageStringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Modules/Applications/Wizard/ImageUpload.aspx"
            dependencies(1) = "~/Modules/Applications/Wizard/ImageUpload.aspx.vb"
            pageFileDependencies = GetWrappedFileDependencies(dependencies)
            pageInitialized = True
        End If
    End Sub

    <DebuggerNonUserCode()> _
    Private Function BuildTitleControl() As HtmlTitle
        Dim title As New HtmlTitle()
        Dim parser As IParserAccessor = title
        parser.AddParsedSubObject(New LiteralControl("Untitled Page"))
        Return title
    End Function

    <DebuggerNonUserCode()> _
    Private Function BuildHeadControl() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim title As HtmlTitle = BuildTitleControl()
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(title)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18925, 354, True))
        Return head
    End Function

    <DebuggerNonUserCode()> _
    Private Function BuildUploadImageControl() As FileUpload
        Dim upload As New FileUpload()
        uploadImage = upload
        upload.ApplyStyleSheetSkin(Me)
        upload.ID = "uploadImage"
        upload.BackColor = System.Drawing.Color.White
        upload.BorderColor = System.Drawing.Color.FromArgb(80, 124, 209)
        upload.BorderStyle = BorderStyle.Solid
        upload.BorderWidth = New Unit(1.0, UnitType.Pixel)
        Dim font As FontInfo = upload.Font
        Dim fontNames(3) As String
        fontNames(0) = "Verdana"
        fontNames(1) = "Geneva"
        fontNames(2) = "Arial"
        fontNames(3) = "Sans-Serif"
        font.Names = fontNames
        upload.ForeColor = System.Drawing.Color.Black
        upload.Width = New Unit(235.0, UnitType.Pixel)
        Return upload
    End Function

    <DebuggerNonUserCode()> _
    Private Function BuildUploadButtonControl() As Button
        Dim button As New Button()
        btnUpload = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnUpload"
        button.Height = New Unit(20.0, UnitType.Pixel)
        button.CssClass = "btnUpload"
        button.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Upload"), CultureInfo.CurrentCulture)
        button.ToolTip = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Upload"), CultureInfo.CurrentCulture)
        AddHandler button.Click, AddressOf btnUpload_Click
        Return button
    End Function

    <DebuggerNonUserCode()> _
    Private Function BuildDirectoryPhysicalPathControl() As HiddenField
        Dim field As New HiddenField()
        directoryPhysicalPath = field
        field.ID = "directoryPhysicalPath"
        field.EnableViewState = True
        Return field
    End Function

    <DebuggerNonUserCode()> _
    Private Function BuildImagesSubFolderControl() As HiddenField
        Dim field As New HiddenField()
        imagesSubFolder = field
        field.ID = "imagesSubFolder"
        field.EnableViewState = True
        Return field
    End Function

    <DebuggerNonUserCode()> _
    Private Function BuildFormControl() As HtmlForm
        Dim form As New HtmlForm()
        form1 = form
        form.ID = "form1"
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""UploadTool"">" & vbCrLf & "        "))
        Dim upload As FileUpload = BuildUploadImageControl()
        parser.AddParsedSubObject(upload)
        Dim button As Button = BuildUploadButtonControl()
        parser.AddParsedSubObject(button)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Dim pathField As HiddenField = BuildDirectoryPhysicalPathControl()
        parser.AddParsedSubObject(pathField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Dim subFolderField As HiddenField = BuildImagesSubFolderControl()
        parser.AddParsedSubObject(subFolderField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    "))
        Return form
    End Function

    <DebuggerNonUserCode()> _
    Private Sub BuildControlTree(ByVal ctrl As modules_applications_wizard_imageupload_aspx)
        ctrl.Theme = "SiteBuilder"
        InitializeCulture()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        Dim head As HtmlHead = BuildHeadControl()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        Dim form As HtmlForm = BuildFormControl()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(pageStringResource, 0)
        BuildControlTree(Me)
        AddWrappedFileDependencies(pageFileDependencies)
        Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1298617968
    End Function

    <DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
