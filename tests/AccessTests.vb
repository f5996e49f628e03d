Public Class AccessTests

    <Fact>
    Public Async Function AnonymousRequestForDefaultIsSentToLogin() As Task
        Using client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
            Dim response = Await client.GetAsync("http://127.0.0.1:8080/default.aspx")
            Assert.Equal(HttpStatusCode.Found, response.StatusCode)
            Assert.StartsWith("/login.aspx", response.Headers.Location.OriginalString)
        End Using
    End Function

End Class
