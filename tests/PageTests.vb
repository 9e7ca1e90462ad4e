' Each job of the page, through the host that stubs/start runs. Report 2 is bob's and disabled; 1 and 3 to 25 are alice's.
Public Class PageTests
    Private Const Url As String = "http://127.0.0.1:8080/scheduledreports.aspx"

    Public Sub New()
        Dim creates As New Browser("user") ' the page's first use creates the database
        ' xUnit builds a new PageTests for each Fact, so the four tables are emptied and reseeded
        ' before every test.
        Sql("DELETE FROM ScheduledReports; DELETE FROM ReportTypes; DELETE FROM SecurityAdminRoles; DELETE FROM GridSettings")
        Sql("INSERT INTO SecurityAdminRoles VALUES ($0, $1)", "admin", "PS Reporting")
        Sql("INSERT INTO ReportTypes VALUES ($0, $1), ($2, $3)", 1, "Password Activity", 2, "Expired Passwords")
        For id = 1 To 25
            Sql("INSERT INTO ScheduledReports VALUES ($0, $1, $2, $3, $4, $5, $6, $7)", id, "Report " & id,
                If(id = 2, "bob", "alice"), "About " & id, If(id = 2, 2, 1), If(id = 2, "09:30", "08:00"), If(id = 2, "Daily", "Weekly"), id <> 2)
        Next
    End Sub

    Private Shared Function Sql(text As String, ParamArray values() As Object) As Object
        ' Opens the same reports.db as the site, reached four folders up from the test binary's
        ' folder, so the seeded rows are the ones the running host reads.
        Using connection As New SqliteConnection("Data Source=" & AppContext.BaseDirectory & "../../../../src/App_Data/reports.db")
            connection.Open()
            Dim command = connection.CreateCommand()
            command.CommandText = text
            For i = 0 To values.Length - 1
                ' Names the parameters $0, $1 and so on, unlike the site's @p names; SQLite
                ' accepts both prefixes.
                command.Parameters.AddWithValue("$" & i, values(i))
            Next
            ' Integers come back as Long, and a query that returns no row gives Nothing, which
            ' Assert.Null relies on.
            Return command.ExecuteScalar()
        End Using
    End Function

    ' A signed-in user's session: the page as last received, posted back as the browser does.
    Private Class Browser
        ''' <summary>
        ''' Redirects are not followed, so a test can read the Location header of the redirect
        ''' response itself.
        ''' </summary>
        Private ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
        Public Response As HttpResponseMessage
        Public Page As String

        Public Sub New(user As String)
            ' Sends Basic credentials whose password equals the user name.
            client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Basic", Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(user & ":" & user)))
            Receive(client.GetAsync(Url).Result)
        End Sub

        Private Sub Receive(response As HttpResponseMessage)
            Me.Response = response
            Page = response.Content.ReadAsStringAsync().Result
        End Sub

        Public Sub PostBack(target As String, argument As String, Optional choice As String = Nothing)
            ' Copies each hidden input as rendered, such as the view state, so the post carries
            ' the state the server needs; the pattern only matches the attribute order name, id,
            ' value.
            Dim form = Regex.Matches(Page, "<input type=""hidden"" name=""(\w+)"" id=""\w+"" value=""([^""]*)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) m.Groups(2).Value)
            form("__EVENTTARGET") = target
            form("__EVENTARGUMENT") = argument
            ' Without a choice, the first option marked selected is sent back unchanged, so
            ' LoadPostData sees no change; a choice differing from the current value raises
            ' SelectedIndexChanged.
            form("GridActionsComboBox") = If(choice, Regex.Match(Page, "<option value=""([^""]*)"" selected").Groups(1).Value)
            Receive(client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
        End Sub

        Public Function Rows() As Integer
            ' Counts data rows only: their ids start with the grid's client id, while the header,
            ' filter and pager rows have no id.
            Return Regex.Matches(Page, "<tr id=""RadGrid1_").Count
        End Function
    End Class

    <Fact>
    Public Sub ReportingAdminSeesEveryUsersReports()
        Dim page = New Browser("admin").Page
        For Each expected In {"alice", "bob", "About 2", "Expired Passwords", "09:30", "Daily", "/images/no.png", "/images/yes.png", "<style type=""text/css"">.BaseColor"}
            Assert.Contains(expected, page)
        Next
    End Sub

    <Fact>
    Public Sub UserWithoutRoleIsSentToErrorPage()
        Dim browser As New Browser("user")
        Assert.Equal("/error/nonsecurityadmin.aspx", browser.Response.Headers.Location.OriginalString)
        Assert.DoesNotContain("RadGrid1", browser.Page)
    End Sub

    <Fact>
    Public Sub ToggleFlipsEnabled()
        Dim browser As New Browser("admin")
        ' Path 0:0 is the first submenu item of the menu's first item, and the text after the bar
        ' becomes its value; report 2 starts disabled, so Enabled ends as 1.
        browser.PostBack("RadGrid1$ctl01$RadMenu1", "0:0|2¿2¿False")
        Assert.Equal(1L, Sql("SELECT Enabled FROM ScheduledReports WHERE ReportID = 2"))
        Assert.DoesNotContain("/images/no.png", browser.Page)
    End Sub

    <Fact>
    Public Sub DeleteRemovesThatReportOnly()
        Dim browser As New Browser("admin")
        ' Path 0:1 is the second submenu item; 24 of the 25 seeded reports must remain.
        browser.PostBack("RadGrid1$ctl01$RadMenu1", "0:1|2¿2¿False")
        Assert.Null(Sql("SELECT 1 FROM ScheduledReports WHERE ReportID = 2"))
        Assert.Equal(24L, Sql("SELECT count(*) FROM ScheduledReports"))
    End Sub

    <Fact>
    Public Sub ReportLinkOpensTheReport()
        Dim browser As New Browser("admin")
        browser.PostBack("RadGrid1$ctl01$ReportLinkButton", "")
        Assert.Equal("/edit.aspx?reportid=2", browser.Response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub GridActionsSaveThePageSize()
        Dim browser As New Browser("admin")
        browser.PostBack("GridActionsComboBox", "", "20")
        Assert.Equal(20L, Sql("SELECT PageSize FROM GridSettings"))
        Assert.Equal(20, browser.Rows())
        Assert.Contains("displayPopupMessage('Grid Settings Successfully Saved.');", browser.Page)
        browser.PostBack("GridActionsComboBox", "", "0")
        Assert.Equal(0L, Sql("SELECT PageSize FROM GridSettings"))
        Assert.Equal(25, browser.Rows())
        ' With page size 0 paging is off, so no pager link carrying Page$ is rendered.
        Assert.DoesNotContain("Page$", browser.Page)
        browser.PostBack("GridActionsComboBox", "", "Save")
        Assert.Equal(20L, Sql("SELECT PageSize FROM GridSettings")) ' the page size that paging had
        Assert.Equal(20, New Browser("admin").Rows())
    End Sub

    <Fact>
    Public Sub FilterOffersTheElevenKeptFunctions()
        ' GridFilterMenu starts with 17 names; the assert wants exactly the first 11 in that
        ' order, so the six later ones must be absent from the rendered list.
        Dim choices = Regex.Match(New Browser("admin").Page, "<select name=""RadGrid1\$Function2"".*?</select>").Value
        Assert.Equal({"NoFilter", "Contains", "DoesNotContain", "StartsWith", "EndsWith", "EqualTo", "NotEqualTo", "GreaterThan", "LessThan", "GreaterThanOrEqualTo", "LessThanOrEqualTo"},
                     Regex.Matches(choices, ">(\w+)</option>").Select(Function(m) m.Groups(1).Value))
    End Sub
End Class
