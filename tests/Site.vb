<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'The running site (bash start.sh tests/data.sql) and its database.
Public Module Site
    ''' <summary>
    ''' The trailing slash lets relative paths such as "default.aspx?..." resolve under the site
    ''' root.
    ''' </summary>
    Public Const BaseUrl As String = "http://127.0.0.1:8088/"
    Private Const ConnectionString As String = "Server=127.0.0.1;Port=3307;Database=inventory;Uid=inventory;Pwd=inventory;SslMode=Disabled"

    Public Function NewClient() As HttpClient
        ' Each client has its own CookieContainer, so a new client starts signed out and keeps its
        ' sign-in cookie across its own requests.
        Return New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(BaseUrl)}
    End Function

    ''' <summary>
    ''' Always signs in as user "staff"; only the password varies, so "wrong" fails and "staff"
    ''' succeeds. The return URL "default.aspx" is sent as "%2Fdefault.aspx".
    ''' </summary>
    Public Function SignIn(client As HttpClient, password As String, Optional returnUrl As String = "default.aspx") As HttpResponseMessage
        Dim form As New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"UserName", "staff"}, {"Password", password}})
        Return client.PostAsync("login.aspx?ReturnUrl=" & Uri.EscapeDataString("/" & returnUrl), form).Result
    End Function

    'The page of a signed-in staff member, with the query string given.
    Public Function Page(query As String) As String
        Dim client As HttpClient = NewClient()
        SignIn(client, "staff")
        Dim response As HttpResponseMessage = client.GetAsync("default.aspx?" & query).Result
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Public Function Sql(statement As String, ParamArray values() As Object) As Object
        Using cnn As New MySql.Data.MySqlClient.MySqlConnection(ConnectionString), cmd As New MySql.Data.MySqlClient.MySqlCommand(statement, cnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cnn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Counts non-overlapping matches from the characters removed, e.g. text "abab" and part "ab"
    ''' give (4 - 0) \ 2 = 2.
    ''' </summary>
    Public Function Count(text As String, part As String) As Integer
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function
End Module
