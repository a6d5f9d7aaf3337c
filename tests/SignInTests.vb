''' <summary>
''' Drives the site's sign-in gate over HTTP with a client that keeps cookies but does not follow
''' redirects, so each 302 Location can be checked. The first test follows an unsigned request to
''' login, through a failed and a successful sign-in, back to the page. The theory shows that a
''' missing or malformed parameter sends a signed-in user to logout, which ends the session.
''' </summary>
Public Class SignInTests
    <Fact>
    Public Sub PageSendsToSignIn_AndBackAfterIt()
        Dim client As HttpClient = NewClient()
        Dim query As String = "default.aspx?LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"
        Dim response As HttpResponseMessage = client.GetAsync(query).Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.StartsWith("/login.aspx?ReturnUrl=", response.Headers.Location.OriginalString)

        ' A failed sign-in answers 200 with the form shown again instead of redirecting.
        Dim wrong As HttpResponseMessage = SignIn(client, "wrong", query)
        Assert.Equal(HttpStatusCode.OK, wrong.StatusCode)
        Assert.Contains("Wrong user name or password.", wrong.Content.ReadAsStringAsync().Result)

        response = SignIn(client, "staff", query)
        ' SignIn prefixes "/" to the return URL, so success redirects to exactly the requested
        ' query.
        Assert.Equal("/" & query, response.Headers.Location.OriginalString)
        response = client.GetAsync(query).Result
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Assert.Contains("id=""cpanel""", response.Content.ReadAsStringAsync().Result)
    End Sub

    <Theory>
    <InlineData("StaffID=1&StaffRoleID=1&InvenID=1")>
    <InlineData("LangID=1&StaffID=x&StaffRoleID=1&InvenID=1")>
    <InlineData("LangID=1&StaffID=1&StaffRoleID=&InvenID=1")>
    Public Sub BadParameter_SendsToLogout_WhichSignsOut(query As String)
        Dim client As HttpClient = NewClient()
        SignIn(client, "staff")
        Dim response As HttpResponseMessage = client.GetAsync("default.aspx?" & query).Result
        Assert.Equal("/logout.aspx", response.Headers.Location.OriginalString)
        response = client.GetAsync("logout.aspx").Result
        Assert.Equal("/login.aspx", response.Headers.Location.OriginalString)
        ' After logout the cookie no longer signs in, so a valid query is sent back to login.
        response = client.GetAsync("default.aspx?LangID=1&StaffID=1&StaffRoleID=1&InvenID=1").Result
        Assert.StartsWith("/login.aspx?ReturnUrl=", response.Headers.Location.OriginalString)
    End Sub
End Class
