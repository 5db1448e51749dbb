' Builds an error page in two parts. Page_Load puts an HTML message in lblErrorMsg: the encoded
' error source, then the "errMsg" item from Context.Items, then a resource hint about the server
' application log. Page_PreRender registers the ClientSideMessageDisplay script and a startup call
' that passes the same message, made JavaScript-safe, and an "exceptionJSON" item to
' OnServer_ApplicationError once the client application loads. Both handlers read Context.Items,
' so those values must be stored earlier in the same request. CreateChildControls adds a
' ClientSideMessageDisplay control to the page.
Imports System.Text

Partial Public Class ErrorPage
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        lblErrorMsg.Text = GetErrorMessage()
    End Sub

    Protected Overrides Sub CreateChildControls()
        ' Always call the base class method 
        MyBase.CreateChildControls()

        Me.Controls.Add(New ClientSideMessageDisplay())
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Get our errMsg and exceptionJSON
        Dim errMsg As String = DirectCast(Me.Context.Items("errMsg"), String)
        If (String.IsNullOrEmpty(errMsg)) Then
            errMsg = "Unknown error"
        End If
        errMsg = Utility.MakeStringJavascriptSafe(errMsg)
        Dim exceptionJSON As String = DirectCast(Me.Context.Items("exceptionJSON"), String)
        If (String.IsNullOrEmpty(exceptionJSON)) Then
            exceptionJSON = "{}"
        End If
        ' Doubled braces emit literal braces. exceptionJSON goes in unquoted as an object literal,
        ' which is why an empty value becomes "{}". For example, with neither item set, the call
        ' becomes OnServer_ApplicationError('Unknown error',{}).
        Dim s As String = String.Format("Sys.Application.add_load(function() {{ClientSideMessageDisplay.OnServer_ApplicationError('{0}',{1});}});", errMsg, exceptionJSON)
        System.Web.UI.ScriptManager.RegisterClientScriptInclude(Me, Me.GetType(), "startup", Page.ResolveClientUrl("~/Framework/javascript/ClientSideMessageDisplay.js"))
        System.Web.UI.ScriptManager.RegisterStartupScript(Me, Me.GetType(), "startup", s, True)
    End Sub

    Private Function GetErrorMessage() As String
        Dim sb As New StringBuilder(" ")

        ' Data was passed to this page through the query string
        Dim errSource As String = Request.QueryString("aspxerrorpath")
        ' The query-string path takes precedence, so the Context.Items source is read only when
        ' aspxerrorpath is absent or empty.
        If Not String.IsNullOrEmpty(errSource) Then
            sb.Append(Server.HtmlEncode(errSource))
            sb.Append(", ")
        Else
            ' Data was passed to this page explicitly via Server.Transfer()
            errSource = DirectCast(Me.Context.Items("errSource"), String)
            If Not String.IsNullOrEmpty(errSource) Then
                sb.Append(Server.HtmlEncode(errSource))
                sb.Append(", ")
            End If
        End If

        ' Get our error message
        Dim errorMsg As String = DirectCast(Me.Context.Items("errMsg"), String)
        If Not String.IsNullOrEmpty(errorMsg) Then
            errorMsg = "<br/><br/>" & errorMsg
            sb.Append(errorMsg)
        End If

        sb.Append("<br/><br/>")
        sb.Append(Resources.ManagerResources.CheckServerAppLog)

        Return sb.ToString()
    End Function

End Class
