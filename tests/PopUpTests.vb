Imports Mono.Data.Sqlite

''' <summary>
''' The pop-up's jobs, through the running site on the example data: host 1 has 12 records, host 2
''' has 2 and is the one deleted.
''' </summary>
Public Class PopUpTests
    ''' <summary>
    ''' Host 1's titles in the order the unsorted grid lists them across its pages. The markup,
    ''' ampersand and quotes in one title let the tests check that cells are encoded and that filter
    ''' text is matched as raw text.
    ''' </summary>
    Private Shared ReadOnly Host1Titles As String() = {"Web Server Admin", "Domain Service Account", "IIS Manager", "Backup Agent", "Monitoring", "Old Admin", "SQL Login", "<b>Router</b> & Switch ""core""", "Shared Mailbox", "Deploy Key", "Reporting Service", "Local Guest"}

    ''' <summary>
    ''' Reads one scalar from the site's own SQLite file, found four folders above the test
    ''' binaries, so a test can check that a delete reached the database.
    ''' </summary>
    Private Shared Function Count(sql As String) As Long
        Using connection As New SqliteConnection("Data Source=" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App_Data/Passwords.db"))
            connection.Open()
            Using command As New SqliteCommand(sql, connection)
                Return CLng(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Each linked file is resolved against the pop-up's address, so "../App_Themes" under /hosts/
    ''' is fetched from the site root. The sprite address is taken from the page's CSS url(),
    ''' entity-decoded and prefixed with Site because it is site-rooted. The image/png type is the
    ''' one declared for the embedded sprite by the WebResource attribute. Each header is expected
    ''' inside a link, which means every column is sortable.
    ''' </summary>
    <Fact>
    Public Sub OpensWithItsTitleLinkedFilesSpriteGridHeadersAndFooter()
        Dim popUp As New PopUp("1")
        Assert.Contains("<title>Passwords</title>", popUp.Html)
        Dim linked As String() = Regex.Matches(popUp.Html, "(?:href|src)=""([^""]+\.(?:css|js))""").Cast(Of Match)().Select(Function(link) link.Groups(1).Value).ToArray()
        Assert.Equal({"../App_Themes/stylesheet-8000.css", "../App_Themes/Menu.Metro.css", "/App_JScript/jquery-1.12.4.min.js", "/App_JScript/cs_library-8397.min.js"}, linked)
        For Each address In linked
            Assert.Equal(HttpStatusCode.OK, PopUp.Fetch(New Uri(New Uri(popUp.Url), address).AbsoluteUri).StatusCode)
        Next
        Dim sprite As HttpResponseMessage = PopUp.Fetch(PopUp.Site & WebUtility.HtmlDecode(Regex.Match(popUp.Html, "url\('([^']+)'\)").Groups(1).Value))
        Assert.Equal(HttpStatusCode.OK, sprite.StatusCode)
        Assert.Equal("image/png", sprite.Content.Headers.ContentType.MediaType)
        For Each header In {"TreePath", "Password List", "Title", "User Name", "Domain or Host", "Account Type", "Description", "Dependency Type", "Dependency Name", "Recycle Bin"}
            Assert.Contains(">" & header & "</a></th>", popUp.Html)
        Next
        Assert.Contains(">Yes - Delete All Records</a>", popUp.Html)
        Assert.Contains(">Close</a>", popUp.Html)
    End Sub

    ''' <summary>
    ''' The shared client does not follow redirects, so the 302 itself is seen. Its Location names
    ''' port 8443, which only happens when the site's HttpsPort setting is 8443, since
    ''' CheckPageIsAccessedOverHTTPS falls back to 443. The body lacks the grid because Redirect
    ''' ends the response.
    ''' </summary>
    <Fact>
    Public Sub PlainHttpIsRedirectedToHttpsAndGetsNoPage()
        Dim response As HttpResponseMessage = PopUp.Fetch("http://127.0.0.1:8080/hosts/hostrecordsexist.aspx?HostID=1")
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal(PopUp.Site & "/hosts/hostrecordsexist.aspx?HostID=1", response.Headers.Location.AbsoluteUri)
        Assert.DoesNotContain("RadGrid1", response.Content.ReadAsStringAsync().Result)
    End Sub

    ''' <summary>
    ''' 12 records at 5 a page give Ceiling(12 / 5) = 3 pages of 5, 5 and 2. Pages stops on the
    ''' third page because the Next link is rendered only while the index is below pageCount - 1.
    ''' Prev then moves from index 2 to 1, which shows as "Page 2 of 3". Cell 2 holds the Title.
    ''' </summary>
    <Fact>
    Public Sub ListsExactlyTheHostsRecordsInPagesOf5And5And2()
        Dim popUp As New PopUp("1")
        Assert.Contains("Page 1 of 3", popUp.Html)
        Dim pages As List(Of List(Of String())) = popUp.Pages()
        Assert.Equal({5, 5, 2}, pages.Select(Function(page) page.Count))
        Assert.Contains("Page 3 of 3", popUp.Html)
        Assert.Equal(Host1Titles, pages.SelectMany(Function(page) page).Select(Function(cells) WebUtility.HtmlDecode(cells(2))))
        popUp.PostBack("RadGrid1", "Page$Prev")
        Assert.Contains("Page 2 of 3", popUp.Html)
    End Sub

    ''' <summary>
    ''' An empty or unknown HostID still renders the page, with a grid that has no items.
    ''' </summary>
    <Fact>
    Public Sub AMissingOrUnknownHostIdGivesAnEmptyGrid()
        For Each hostId In {"", "999"}
            Assert.Empty(New PopUp(hostId).Rows())
        Next
    End Sub

    ''' <summary>
    ''' The first Sort$Title finds no stored expression, so it sorts ascending. The second click
    ''' repeats the same expression while the sort is ascending, so it flips to descending. Only the
    ''' first five titles are compared, because paging stays on page 1.
    ''' </summary>
    <Fact>
    Public Sub AHeaderClickSortsAscendingAndTheNextDescending()
        Dim popUp As New PopUp("1")
        popUp.PostBack("RadGrid1", "Sort$Title")
        Assert.Equal(Host1Titles.OrderBy(Function(title) title, StringComparer.CurrentCultureIgnoreCase).Take(5), popUp.Titles())
        popUp.PostBack("RadGrid1", "Sort$Title")
        Assert.Equal(Host1Titles.OrderByDescending(Function(title) title, StringComparer.CurrentCultureIgnoreCase).Take(5), popUp.Titles())
    End Sub

    ''' <summary>
    ''' The filter box's TextChanged handler resets the page index to 0, so the filter moves the
    ''' grid from page 2 back to page 1. Lowercase "web" matching "Web" needs the page to set
    ''' GroupingSettings.CaseSensitive to False, since the stub's default is True. Titles reads only
    ''' the current page, and "Page 1 of 2" shows that more than five records matched. Sending ""
    ''' clears the TreePath filter, because empty boxes are skipped.
    ''' </summary>
    <Fact>
    Public Sub AContainsFilterIgnoresCaseAndGoesBackToTheFirstPage()
        Dim popUp As New PopUp("1")
        popUp.PostBack("RadGrid1", "Page$Next")
        popUp.Filter("TreePath", "web")
        Assert.Contains("Page 1 of 2", popUp.Html)
        Assert.Equal({"Web Server Admin", "Domain Service Account", "IIS Manager", "Old Admin", "Deploy Key"}, popUp.Titles())
        popUp.Filter("TreePath", "")
        popUp.Filter("Title", "admin")
        Assert.Equal({"Web Server Admin", "Old Admin"}, popUp.Titles())
        popUp.Filter("Title", "no such title")
        Assert.Empty(popUp.Rows())
    End Sub

    ''' <summary>
    ''' ContainsExpression brackets "[", "]", "*" and "%" and doubles quotes. So "[50%]" and
    ''' "server's" match literally, and "*" matches only a real asterisk, which no description has.
    ''' "&lt;b&gt;" matches the stored raw text, not its encoded form.
    ''' </summary>
    <Fact>
    Public Sub FilterTextIsMatchedAsWritten()
        Dim popUp As New PopUp("1")
        popUp.Filter("Description", "[50%]")
        Assert.Equal({"Deploy Key"}, popUp.Titles())
        popUp.Filter("Description", "server's")
        Assert.Equal({"Reporting Service"}, popUp.Titles())
        popUp.Filter("Description", "*")
        Assert.Empty(popUp.Rows())
        popUp.Filter("Description", "")
        popUp.Filter("Title", "<b>")
        Assert.Equal({"<b>Router</b> & Switch ""core"""}, popUp.Titles())
    End Sub

    ''' <summary>
    ''' Rows from all pages are keyed by the decoded title and compared as raw HTML. The cell
    ''' indices follow the header order: 3 User Name, 4 Domain or Host, 5 Account Type, 6
    ''' Description, 9 Recycle Bin. The last assertion shows that the title is encoded exactly once.
    ''' </summary>
    <Fact>
    Public Sub CellsFollowTheBindRules()
        Dim rows As Dictionary(Of String, String()) = New PopUp("1").Pages().SelectMany(Function(page) page).ToDictionary(Function(cells) WebUtility.HtmlDecode(cells(2)))
        Assert.Contains("black-hosts-16.png", rows("Web Server Admin")(4))
        Assert.Contains("black-active-directory-16.png", rows("Domain Service Account")(4))
        Assert.Contains("<div style=""margin-right: 16px; float: left;"">" & vbCrLf & "                                    &nbsp;", rows("Shared Mailbox")(3))
        Assert.Equal("&nbsp;", rows("IIS Manager")(6))
        Assert.Contains("title=""Windows Account"" src=""../images/LookupImages/windows.png""", rows("Web Server Admin")(5))
        Assert.Contains("title=""Generic Account"" src=""../images/spacer.gif""", rows("Monitoring")(5))
        Assert.Contains("src=""/images/no.png""", rows("Web Server Admin")(9))
        Assert.Contains("src=""/images/yes.png""", rows("Old Admin")(9))
        Assert.Equal("&lt;b&gt;Router&lt;/b&gt; &amp; Switch &quot;core&quot;", rows("<b>Router</b> & Switch ""core""")(2))
    End Sub

    ''' <summary>
    ''' Only this test changes the database, and it expects host 2 to exist with its 2 records as in
    ''' the example data. The final checks confirm that the delete removed only host 2 and left all
    ''' 12 of host 1's records.
    ''' </summary>
    <Fact>
    Public Sub YesDeletesTheHostAndItsRecordsAndClosesThePopUp()
        Dim popUp As New PopUp("2")
        Assert.Equal(2, popUp.Rows().Count)
        popUp.PostBack("YesButton")
        Assert.Contains("CloseWindowRefreshHosts();", popUp.Html)
        Assert.Empty(New PopUp("2").Rows())
        Assert.Equal(0, Count("SELECT COUNT(*) FROM Hosts WHERE HostID = 2"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM Hosts WHERE HostID = 1"))
        Assert.Equal(12, New PopUp("1").Pages().Sum(Function(page) page.Count))
    End Sub
End Class
