Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class login_aspx
    Inherits Global.Login

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Login.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Login.aspx"
            dependencies(1) = "~/Login.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlTitle
        Dim titleControl As New HtmlTitle()
        Dim parser As IParserAccessor = titleControl
        parser.AddParsedSubObject(New LiteralControl("ArcIMS Web Manager"))
        Return titleControl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlHead1() As HtmlHead
        Dim head As New HtmlHead("head")
        Head1 = head
        head.ID = "Head1"
        Dim titleControl As HtmlTitle = __BuildControl__control2()
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(titleControl)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7108, 563, True))
        Return head
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlHyperLink2() As HyperLink
        Dim link As New HyperLink()
        HyperLink2 = link
        link.ApplyStyleSheetSkin(Me)
        link.ID = "HyperLink2"
        link.NavigateUrl = "~/Help/index.htm"
        link.Target = "help"
        link.CssClass = "text-link light"
        link.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "Help"), CultureInfo.CurrentCulture)
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As Label
        Dim loginLabel As New Label()
        loginLabel.TemplateControl = Me
        loginLabel.ApplyStyleSheetSkin(Me)
        loginLabel.ID = "LoginLabel"
        loginLabel.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "LogIn"), CultureInfo.CurrentCulture)
        Return loginLabel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Label
        Dim userNameLabel As New Label()
        userNameLabel.TemplateControl = Me
        userNameLabel.ApplyStyleSheetSkin(Me)
        userNameLabel.ID = "UserNameLabel"
        userNameLabel.AssociatedControlID = "UserName"
        userNameLabel.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "UserNamePrompt"), CultureInfo.CurrentCulture)
        Return userNameLabel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As TextBox
        Dim userNameBox As New TextBox()
        userNameBox.TemplateControl = Me
        userNameBox.ApplyStyleSheetSkin(Me)
        userNameBox.ID = "UserName"
        userNameBox.Width = New Unit(150.0, UnitType.Pixel)
        Return userNameBox
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As RequiredFieldValidator
        Dim userNameRequired As New RequiredFieldValidator()
        userNameRequired.TemplateControl = Me
        userNameRequired.ApplyStyleSheetSkin(Me)
        userNameRequired.ID = "UserNameRequired"
        userNameRequired.ControlToValidate = "UserName"
        userNameRequired.ValidationGroup = "Login1"
        Dim parser As IParserAccessor = userNameRequired
        parser.AddParsedSubObject(New LiteralControl("*"))
        userNameRequired.ErrorMessage = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "UserNameRequired"), CultureInfo.CurrentCulture)
        userNameRequired.ToolTip = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "UserNameRequired"), CultureInfo.CurrentCulture)
        Return userNameRequired
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As Label
        Dim exampleLabel As New Label()
        exampleLabel.TemplateControl = Me
        exampleLabel.ApplyStyleSheetSkin(Me)
        exampleLabel.ID = "Label2"
        exampleLabel.Font.Size = FontUnit.XSmall
        exampleLabel.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "LoginUserNameExample"), CultureInfo.CurrentCulture)
        Return exampleLabel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As Label
        Dim passwordLabel As New Label()
        passwordLabel.TemplateControl = Me
        passwordLabel.ApplyStyleSheetSkin(Me)
        passwordLabel.ID = "PasswordLabel"
        passwordLabel.AssociatedControlID = "Password"
        passwordLabel.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "PasswordPrompt"), CultureInfo.CurrentCulture)
        Return passwordLabel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As TextBox
        Dim passwordBox As New TextBox()
        passwordBox.TemplateControl = Me
        passwordBox.ApplyStyleSheetSkin(Me)
        passwordBox.ID = "Password"
        passwordBox.TextMode = TextBoxMode.Password
        passwordBox.Width = New Unit(150.0, UnitType.Pixel)
        Return passwordBox
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As RequiredFieldValidator
        Dim passwordRequired As New RequiredFieldValidator()
        passwordRequired.TemplateControl = Me
        passwordRequired.ApplyStyleSheetSkin(Me)
        passwordRequired.ID = "PasswordRequired"
        passwordRequired.ControlToValidate = "Password"
        passwordRequired.ValidationGroup = "Login1"
        Dim parser As IParserAccessor = passwordRequired
        parser.AddParsedSubObject(New LiteralControl("*"))
        passwordRequired.ErrorMessage = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "PasswordRequired"), CultureInfo.CurrentCulture)
        passwordRequired.ToolTip = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "PasswordRequired"), CultureInfo.CurrentCulture)
        Return passwordRequired
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As Literal
        Dim failureText As New Literal()
        failureText.TemplateControl = Me
        failureText.ID = "FailureText"
        failureText.EnableViewState = False
        Return failureText
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As Button
        Dim loginButton As New Button()
        loginButton.TemplateControl = Me
        loginButton.ApplyStyleSheetSkin(Me)
        loginButton.ID = "LoginButton"
        loginButton.CommandName = "Login"
        loginButton.ValidationGroup = "Login1"
        loginButton.Text = Convert.ToString(Me.GetGlobalResourceObject("ManagerResources", "LogIn"), CultureInfo.CurrentCulture)
        Return loginButton
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7671, 452, True))
        Dim loginLabel As Label = __BuildControl__control6()
        parser.AddParsedSubObject(loginLabel)
        parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                  <td style=""text-align:right; vertical-align:top""> " & vbCrLf & "                                    <br />" & vbCrLf & "                                    "))
        Dim userNameLabel As Label = __BuildControl__control7()
        parser.AddParsedSubObject(userNameLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                  </td>" & vbCrLf & "                                  <td style=""padding-top: 0px; text-align:left; vertical-align:top;"">" & vbCrLf & "                                    <br />" & vbCrLf & "                                    "))
        Dim userNameBox As TextBox = __BuildControl__control8()
        parser.AddParsedSubObject(userNameBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Dim userNameRequired As RequiredFieldValidator = __BuildControl__control9()
        parser.AddParsedSubObject(userNameRequired)
        parser.AddParsedSubObject(New LiteralControl("                                                                                " & vbCrLf & "                                      <br />"))
        Dim exampleLabel As Label = __BuildControl__control10()
        parser.AddParsedSubObject(exampleLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                  </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                  <td align=""right"">" & vbCrLf & "                                    "))
        Dim passwordLabel As Label = __BuildControl__control11()
        parser.AddParsedSubObject(passwordLabel)
        parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                  <td style=""text-align:left;"">" & vbCrLf & "                                    "))
        Dim passwordBox As TextBox = __BuildControl__control12()
        parser.AddParsedSubObject(passwordBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Dim passwordRequired As RequiredFieldValidator = __BuildControl__control13()
        parser.AddParsedSubObject(passwordRequired)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8123, 311, True))
        Dim failureText As Literal = __BuildControl__control14()
        parser.AddParsedSubObject(failureText)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                  </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                  <td align=""right"" colspan=""2"" style=""padding-right: 20px;"">" & vbCrLf & "                                    "))
        Dim loginButton As Button = __BuildControl__control15()
        parser.AddParsedSubObject(loginButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                  </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                              </table>" & vbCrLf & "                            </td>" & vbCrLf & "                          </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                      "))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control16(ByVal __ctrl As TableItemStyle)
        __ctrl.BackColor = System.Drawing.Color.FromArgb(80, 124, 209)
        __ctrl.Font.Bold = True
        __ctrl.ForeColor = System.Drawing.Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlLogin1() As System.Web.UI.WebControls.Login
        Dim loginControl As New System.Web.UI.WebControls.Login()
        Login1 = loginControl
        loginControl.ApplyStyleSheetSkin(Me)
        loginControl.LayoutTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control5))
        loginControl.ID = "Login1"
        loginControl.DisplayRememberMe = False
        loginControl.BackColor = System.Drawing.Color.FromArgb(239, 243, 251)
        loginControl.BorderColor = System.Drawing.Color.FromArgb(181, 199, 222)
        loginControl.BorderStyle = System.Web.UI.WebControls.BorderStyle.Solid
        loginControl.BorderWidth = New Unit(1.0, UnitType.Pixel)
        Dim loginFont As FontInfo = loginControl.Font
        Dim fontNames(0) As String
        fontNames(0) = "Verdana"
        loginFont.Names = fontNames
        loginControl.Font.Size = New FontUnit(New Unit(10.0, UnitType.Point))
        __BuildControl__control16(loginControl.TitleTextStyle)
        Return loginControl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        cell.VAlign = "top"
        cell.RowSpan = 1
        cell.ColSpan = 1
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <table width=""100%"">" & vbCrLf & "                  <tr>" & vbCrLf & "                    <td align=""center"" style=""padding-top: 150px;"">" & vbCrLf & "                    "))
        Dim loginControl As System.Web.UI.WebControls.Login = __BuildControlLogin1()
        parser.AddParsedSubObject(loginControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                  </tr>" & vbCrLf & "                </table>" & vbCrLf & "            "))
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As HtmlTableCellCollection)
        Dim cell As HtmlTableCell = __BuildControl__control4()
        __ctrl.Add(cell)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlcontentRow() As HtmlTableRow
        Dim row As New HtmlTableRow()
        contentRow = row
        row.ID = "contentRow"
        CType(row, IAttributeAccessor).SetAttribute("style", "height: 100%")
        __BuildControl__control3(row.Cells)
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim pageForm As New HtmlForm()
        form1 = pageForm
        pageForm.ID = "form1"
        Dim parser As IParserAccessor = pageForm
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8434, 943, True))
        Dim link As HyperLink = __BuildControlHyperLink2()
        parser.AddParsedSubObject(link)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(9377, 942, True))
        Dim row As HtmlTableRow = __BuildControlcontentRow()
        parser.AddParsedSubObject(row)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </table>" & vbCrLf & "    "))
        Return pageForm
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As login_aspx)
        __ctrl.Theme = "SiteBuilder"
        InitializeCulture()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        Dim head As HtmlHead = __BuildControlHead1()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body onload=""onLoad()"">" & vbCrLf & "    "))
        Dim pageForm As HtmlForm = __BuildControlform1()
        parser.AddParsedSubObject(pageForm)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
        Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1214308173
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
