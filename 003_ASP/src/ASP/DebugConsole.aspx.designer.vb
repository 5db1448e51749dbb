Namespace ASP
    Public Class debugconsole_aspx
        Inherits Global.DebugConsole

        Private Shared initialized As Boolean
        Private Shared stringResource As Object
        Private Shared fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/DebugConsole.aspx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/DebugConsole.aspx"
                dependencies(1) = "~/DebugConsole.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildTitle() As System.Web.UI.HtmlControls.HtmlTitle
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
            Dim parser As System.Web.UI.IParserAccessor = title
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Debug Window"))
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildHead() As System.Web.UI.HtmlControls.HtmlHead
            Dim head As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = BuildTitle()
            Dim parser As System.Web.UI.IParserAccessor = head
            parser.AddParsedSubObject(title)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1059, True))
            Return head
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildButton1() As System.Web.UI.WebControls.Button
            Dim button As System.Web.UI.WebControls.Button = New System.Web.UI.WebControls.Button()
            Button1 = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "Button1"
            button.OnClientClick = "ClearTrace();return false;"
            button.Text = "Clear Trace"
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildLabel1() As System.Web.UI.WebControls.Label
            Dim label As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Label1 = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "Label1"
            label.Font.Bold = True
            label.Text = "Debug Window"
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildForm1() As System.Web.UI.HtmlControls.HtmlForm
            Dim form As System.Web.UI.HtmlControls.HtmlForm = New System.Web.UI.HtmlControls.HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As System.Web.UI.IParserAccessor = form
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    <div>" & vbCrLf & "        <table id=""toolBar"" style=""width:100%"">" & vbCrLf & "            <tbody>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td align=""right"">" & vbCrLf & "                        "))
            Dim button As System.Web.UI.WebControls.Button = BuildButton1()
            parser.AddParsedSubObject(button)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1059, 333, True))
            Dim label As System.Web.UI.WebControls.Label = BuildLabel1()
            parser.AddParsedSubObject(label)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </thead>" & vbCrLf & "            <tbody>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </tbody>" & vbCrLf & "        </table>" & vbCrLf & "    </div>" & vbCrLf & "    "))
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildControlTree(ByVal page As debugconsole_aspx)
            page.Theme = "SiteBuilder"
            InitializeCulture()
            Dim parser As System.Web.UI.IParserAccessor = page
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim head As System.Web.UI.HtmlControls.HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            Dim form As System.Web.UI.HtmlControls.HtmlForm = BuildForm1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -324718635
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
