''' <summary>
''' Exercises default.aspx as a signed-in user by replaying its postbacks through PostBack. Each
''' step feeds the html it gets back into the next, so the hidden fields posted match the page last
''' shown. Rows scrapes a grid's Edit links for each row's id and name, and Update uses a row's
''' position there to open it for editing, fill the edit row's inputs and post its Update link. The
''' tests save and restore the site ID list, move a row between the two grids and back, and compare
''' an export against every page of a grid.
''' </summary>
Public Class DefaultTests

    ''' <summary>
    ''' The client keeps the sign-in cookie, and the redirect that answers is discarded because the
    ''' client doesn't follow redirects.
    ''' </summary>
    Private Shared Async Function SignedIn() As Task(Of HttpClient)
        Dim client = NewClient()
        Await client.GetAsync(QueryStringSignIn & RightPassword)
        Return client
    End Function

    ''' <summary>
    ''' Returns the body of the answering page, which the next Post must be given so its form fields
    ''' are current.
    ''' </summary>
    Private Shared Async Function Post(client As HttpClient, html As String, changes As IDictionary(Of String, String)) As Task(Of String)
        Return Await (Await PostBack(client, "default.aspx", html, changes)).Content.ReadAsStringAsync()
    End Function

    ''' <summary>
    ''' These two fields are what __doPostBack fills in, so posting them stands in for clicking a
    ''' link such as Edit$2 or Page$3.
    ''' </summary>
    Private Shared Function EventFields(target As String, argument As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{"__EVENTTARGET", target}, {"__EVENTARGUMENT", argument}}
    End Function

    ' The id and name of each row that grid shows in html, in order.
    Private Shared Function Rows(html As String, grid As String) As List(Of (Id As String, Name As String))
        ' The row index in each Edit link is matched but not captured, and only the id and name
        ' cells after it are kept; the name is HTML-decoded so it compares with plain text.
        Return Regex.Matches(html, "&#39;" & grid & "&#39;,&#39;Edit\$\d+&#39;\)"">Edit</a></td><td>(\d+)</td><td>([^<]*)</td>").
            Select(Function(row) (row.Groups(1).Value, WebUtility.HtmlDecode(row.Groups(2).Value))).ToList()
    End Function

    ' Edits the row of grid that shows id, and updates it with name and commissioned.
    Private Shared Async Function Update(client As HttpClient, html As String, grid As String, id As String, name As String, commissioned As Boolean) As Task(Of String)
        ' The Edit argument is the row's position in the grid as currently shown, so an id that
        ' isn't shown gives -1.
        Dim index = Rows(html, grid).FindIndex(Function(shown) shown.Id = id)
        html = Await Post(client, html, EventFields(grid, "Edit$" & index))
        ' The capture is the postback target of the first Update link, and the lazy match stops at
        ' that row's closing tr so its inputs can be read from row.Value.
        Dim row = Regex.Match(html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">Update<.*?</tr>", RegexOptions.Singleline)
        Dim changes = EventFields(row.Groups(1).Value, "")
        changes(Attribute(Regex.Match(row.Value, "<input type=""text""[^>]*>").Value, "name")) = name
        ' Nothing makes PostBack drop the check box, which is how an unchecked box is posted,
        ' while on posts it checked.
        changes(Attribute(Regex.Match(row.Value, "<input [^>]*type=""checkbox""[^>]*>").Value, "name")) = If(commissioned, "on", Nothing)
        Return Await Post(client, html, changes)
    End Function

    <Fact>
    Public Async Function SavedSiteIDListShowsOnAFreshLoad() As Task
        Using client = Await SignedIn()
            Dim html = Await client.GetStringAsync("default.aspx")
            Dim listBox = Function(page As String) If(Attribute(Regex.Match(page, "<input [^>]*name=""txtSiteIDList""[^>]*>").Value, "value"), "")
            ' Environment.TickCount makes the list differ on each run, so the assertion can't pass
            ' on a value left by an earlier run.
            Dim saved = listBox(html), list = "101;" & Environment.TickCount
            ' FormFields leaves out submit inputs, so the button's name and value are added to say
            ' which button was clicked.
            Await Post(client, html, New Dictionary(Of String, String) From {{"txtSiteIDList", list}, {"Button1", "Save"}})
            Assert.Equal(list, listBox(Await client.GetStringAsync("default.aspx")))
            ' Saves the earlier value back so later runs start from the same list.
            Await Post(client, html, New Dictionary(Of String, String) From {{"txtSiteIDList", saved}, {"Button1", "Save"}})
        End Using
    End Function

    <Theory>
    <InlineData("GridView1", "GridView2", False)>
    <InlineData("GridView2", "GridView1", True)>
    Public Async Function UpdatedRowMovesToTheOtherGrid(grid As String, other As String, commissioned As Boolean) As Task
        Using client = Await SignedIn()
            Dim html = Await client.GetStringAsync("default.aspx")
            ' Takes the first row shown, so the test needs the grid to show at least one.
            Dim first = Rows(html, grid)(0)
            ' With the commissioned flag from InlineData, the update takes the row out of grid and
            ' into other under its new name.
            html = Await Update(client, html, grid, first.Id, first.Name & " moved", commissioned)
            Assert.DoesNotContain(first.Id, Rows(html, grid).Select(Function(row) row.Id))
            Assert.Contains((first.Id, first.Name & " moved"), Rows(html, other))

            ' Restoring the name and flipping the flag back returns the row to grid as it first
            ' appeared.
            html = Await Update(client, html, other, first.Id, first.Name, Not commissioned)
            Assert.Contains(first, Rows(html, grid))
        End Using
    End Function

    <Theory>
    <InlineData("GridView1", "Button2", 11)>
    <InlineData("GridView2", "Button3", 1)>
    Public Async Function ExportHoldsEveryRowOfItsGrid(grid As String, button As String, fewestRows As Integer) As Task
        Using client = Await SignedIn()
            Dim html = Await client.GetStringAsync("default.aspx")
            ' Posting the Export button's name and value is the click, and the response is the
            ' file rather than a page.
            Dim response = Await PostBack(client, "default.aspx", html, New Dictionary(Of String, String) From {{button, "Export"}})
            Assert.Equal("FileName.xls", response.Content.Headers.ContentDisposition.FileName)
            Dim exported = Rows(Await response.Content.ReadAsStringAsync(), grid)

            ' Starts from page 1 and follows Page$n links for as long as the current page offers
            ' the next number.
            Dim shown = Rows(html, grid), page = 2
            Do While html.Contains("&#39;" & grid & "&#39;,&#39;Page$" & page & "&#39;")
                html = Await Post(client, html, EventFields(grid, "Page$" & page))
                shown.AddRange(Rows(html, grid))
                page += 1
            Loop
            ' The export must hold the same rows, in the same order, as all pages joined together.
            Assert.Equal(shown, exported)
            Assert.True(exported.Count >= fewestRows)
        End Using
    End Function

End Class
