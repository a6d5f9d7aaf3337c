'Stand-in for the sign-in and sign-out pages of the larger program, which are not part of this project.
'login.aspx checks a user name and password against the credentials in web.config and goes back to ReturnUrl;
'logout.aspx signs out and goes to login.aspx.
Public Class SignInStandIn
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.Path.EndsWith("logout.aspx", StringComparison.OrdinalIgnoreCase) Then
            Web.Security.FormsAuthentication.SignOut()
            context.Response.Redirect("login.aspx")
            Return
        End If
        Dim message As String = ""
        If context.Request.HttpMethod = "POST" Then
            Dim userName As String = If(context.Request.Form("UserName"), "")
            If Web.Security.FormsAuthentication.Authenticate(userName, If(context.Request.Form("Password"), "")) Then
                Web.Security.FormsAuthentication.RedirectFromLoginPage(userName, False)
                Return
            End If
            message = "<p>Wrong user name or password.</p>"
        End If
        context.Response.ContentType = "text/html"
        context.Response.Write("<html><body><form method=""post"">" & message &
                               "User name <input name=""UserName""> Password <input name=""Password"" type=""password""> <input type=""submit"" value=""Sign in""></form></body></html>")
    End Sub
End Class
