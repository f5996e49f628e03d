' Drives the running site (./run.sh) over HTTP the way a browser does: posts a page's form back with its fields.
Public Module Site

    Public Const Root As String = "http://127.0.0.1:8080/"
    ' The user in src/web.config's forms credentials, which both sign-ins accept.
    Public Const UserName As String = "user", RightPassword As String = "CHANGE_ME_PASSWORD"
    ' login.aspx's query-string sign-in for that user, waiting for its password.
    Public Const QueryStringSignIn As String = "login.aspx?UserID=" & UserName & "&Password="

    ' A client that keeps its cookies and doesn't follow redirects, its socket bound to fromAddress.
    Public Function NewClient(Optional fromAddress As String = "127.0.0.1") As HttpClient
        Dim handler As New SocketsHttpHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}
        handler.ConnectCallback = Function(context, token) New ValueTask(Of Stream)(ConnectFrom(fromAddress, context.DnsEndPoint, token))
        Return New HttpClient(handler) With {.BaseAddress = New Uri(Root)}
    End Function

    Private Async Function ConnectFrom(fromAddress As String, target As DnsEndPoint, token As CancellationToken) As Task(Of Stream)
        Dim socket As New Socket(SocketType.Stream, ProtocolType.Tcp)
        socket.Bind(New IPEndPoint(IPAddress.Parse(fromAddress), 0))
        Await socket.ConnectAsync(target, token)
        Return New NetworkStream(socket, True)
    End Function

    ' What a browser would post from the page's form: hidden, text and password inputs, and checked check boxes, not disabled.
    Public Function FormFields(html As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(html, "<input [^>]*>")
            Dim type = Attribute(input.Value, "type"), name = Attribute(input.Value, "name")
            If name Is Nothing OrElse type = "submit" OrElse input.Value.Contains("disabled") OrElse
                (type = "checkbox" AndAlso Not input.Value.Contains("checked")) Then Continue For
            fields(name) = If(type = "checkbox", "on", If(Attribute(input.Value, "value"), ""))
        Next
        Return fields
    End Function

    Public Function Attribute(tag As String, name As String) As String
        Dim found = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    ' Posts the form of html, read from page, back with the given fields changed (removed where the value is Nothing).
    Public Function PostBack(client As HttpClient, page As String, html As String, changes As IDictionary(Of String, String)) As Task(Of HttpResponseMessage)
        Dim fields = FormFields(html)
        For Each change In changes
            If change.Value Is Nothing Then fields.Remove(change.Key) Else fields(change.Key) = change.Value
        Next
        Return client.PostAsync(page, New FormUrlEncodedContent(fields))
    End Function

    ' Posts login.aspx's Login control with the given user name and password.
    Public Async Function SignIn(client As HttpClient, userName As String, password As String) As Task(Of HttpResponseMessage)
        Dim html = Await client.GetStringAsync("login.aspx")
        Return Await PostBack(client, "login.aspx", html, New Dictionary(Of String, String) From {
            {"Login1$UserName", userName}, {"Login1$Password", password}, {"Login1$LoginButton", "Log In"}})
    End Function

    Public Async Function IsSignedIn(client As HttpClient) As Task(Of Boolean)
        Return (Await client.GetAsync("default.aspx")).StatusCode = HttpStatusCode.OK
    End Function

End Module
