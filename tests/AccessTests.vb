''' <summary>
''' Checks that an anonymous request for default.aspx gets a 302 redirect whose Location starts at
''' login.aspx instead of the page.
''' </summary>
Public Class AccessTests

    <Fact>
    Public Async Function AnonymousRequestForDefaultIsSentToLogin() As Task
        Using client = NewClient()
            Dim response = Await client.GetAsync("default.aspx")
            Assert.Equal(HttpStatusCode.Found, response.StatusCode)
            Assert.StartsWith("/login.aspx", response.Headers.Location.OriginalString)
        End Using
    End Function

End Class
