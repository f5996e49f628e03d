Public Class LoginTests

    ''' <summary>
    ''' FindSource runs once, when the class is first used, and both log paths depend on it.
    ''' </summary>
    Private Shared ReadOnly LogFolder As String = FindSource()
    ''' <summary>
    ''' Path.Combine keeps LogFolder only when the second argument isn't rooted, as on a host where
    ''' backslash isn't a separator; there the whole string is one file name inside src/.
    ''' </summary>
    Private Shared ReadOnly LogPath As String = Path.Combine(LogFolder, "c:\hosting\webhost4life\member\demouser1\demowebapp\CYMasterWebAppLog.txt")
    Private Shared ReadOnly OldLogPath As String = Path.Combine(LogFolder, "c:\hosting\webhost4life\member\demouser1\demowebapp\CYMasterWebAppLog_old.txt")
    ''' <summary>
    ''' The tests expect the header to open each new log, followed by one Refusal line for each
    ''' blocked attempt.
    ''' </summary>
    Private Const Header As String = "CYMasterWebApp log Info-", Refusal As String = "User IP=127.0.0.2 Is Blocked"

    ' src/, the host's working directory, where Log's path names a file.
    Private Shared Function FindSource() As String
        Dim folder = AppContext.BaseDirectory
        ' If no ancestor holds src/App.vbproj, GetDirectoryName eventually returns Nothing and
        ' Path.Combine throws.
        Do Until File.Exists(Path.Combine(folder, "src", "App.vbproj"))
            ' Trimming the trailing separator first makes GetDirectoryName return the parent
            ' rather than the same folder.
            folder = Path.GetDirectoryName(Path.TrimEndingDirectorySeparator(folder))
        Loop
        Return Path.Combine(folder, "src")
    End Function

    <Fact>
    Public Async Function RightCredentialsSignInAndLeadToDefault() As Task
        Using client = NewClient()
            Dim response = Await SignIn(client, UserName, RightPassword)
            Assert.Equal(HttpStatusCode.Found, response.StatusCode)
            Assert.Equal("/default.aspx", response.Headers.Location.OriginalString)
            Assert.True(Await IsSignedIn(client))
        End Using
    End Function

    <Fact>
    Public Async Function WrongPasswordOrEmptyUserNameSignsNobodyIn() As Task
        Using client = NewClient()
            Dim html = Await (Await SignIn(client, UserName, "wrong")).Content.ReadAsStringAsync()
            Assert.Contains("Your login attempt was not successful", html)
            Assert.False(Await IsSignedIn(client))

            html = Await (Await SignIn(client, "", RightPassword)).Content.ReadAsStringAsync()
            ' An empty user name fails the required-field check, which renders an asterisk
            ' carrying that title.
            Assert.Matches("title=""User Name is required\.""[^>]*>\*<", html)
            Assert.False(Await IsSignedIn(client))
        End Using
    End Function

    <Fact>
    Public Async Function QueryStringSignInNeedsTheRightPair() As Task
        Using client = NewClient()
            ' A wrong password answers 200 with no redirect, unlike the 302 to default.aspx given
            ' for the right one.
            Dim response = Await client.GetAsync(QueryStringSignIn & "wrong")
            Assert.Equal(HttpStatusCode.OK, response.StatusCode)
            Assert.False(Await IsSignedIn(client))

            response = Await client.GetAsync(QueryStringSignIn & RightPassword)
            Assert.Equal("/default.aspx", response.Headers.Location.OriginalString)
            Assert.True(Await IsSignedIn(client))
        End Using
    End Function

    <Fact>
    Public Async Function OtherAddressIsRefusedAndLogged() As Task
        ' Deleting the log first makes the header and these two refusals the whole file.
        File.Delete(LogPath)
        Using client = NewClient("127.0.0.2")
            Dim html = Await (Await SignIn(client, UserName, RightPassword)).Content.ReadAsStringAsync()
            Assert.Contains("User IP=127.0.0.2 is Blocked", html)
            Assert.False(Await IsSignedIn(client))

            Dim response = Await client.GetAsync(QueryStringSignIn & RightPassword)
            Assert.Contains("User IP=127.0.0.2 is Blocked", Await response.Content.ReadAsStringAsync())
            Assert.False(Await IsSignedIn(client))
        End Using
        ' One Refusal line for each attempt: the Login control post and the query-string request.
        Assert.Equal({Header, Refusal, Refusal}, File.ReadAllLines(LogPath))
    End Function

    <Fact>
    Public Async Function LogPastFourMillionBytesMovesToOld() As Task
        ' 4000001 bytes is one past four million, so the next logged refusal finds the log over
        ' that size.
        File.WriteAllText(LogPath, New String("x"c, 4000001))
        Using client = NewClient("127.0.0.2")
            Await client.GetAsync(QueryStringSignIn & RightPassword)
        End Using
        ' The old file keeps exactly the prefilled bytes, so the refusal was written only to the
        ' fresh log.
        Assert.Equal(4000001, New FileInfo(OldLogPath).Length)
        Assert.Equal({Header, Refusal}, File.ReadAllLines(LogPath))
    End Function

End Class
