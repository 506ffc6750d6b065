' Runs against the site and database that "bash site.sh test" brings up.
Public Class PageTests
    Implements IDisposable

    Private Const Site As String = "http://127.0.0.1:8080"
    Private Const PagePath As String = "/LabResult/LabDashboardTestDetails.aspx"
    ''' <summary>
    ''' xUnit builds a new instance per test, so each test gets its own hospital codes ("T" plus ten
    ''' hex digits) and its rows cannot mix with other runs.
    ''' </summary>
    Private ReadOnly HoCode As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 10)
    ''' <summary>
    ''' A second hospital, for rows the page must not show.
    ''' </summary>
    Private ReadOnly OtherHoCode As String = "U" & Guid.NewGuid().ToString("N").Substring(0, 10)

    Private Sub Sql(ByVal text As String, ByVal ParamArray values() As Object)
        Using connection As New NpgsqlConnection("Host=127.0.0.1;Database=labdash;Username=labdash;Password=labdash")
            connection.Open()
            Using command As New NpgsqlCommand(text, connection)
                For i = 0 To values.Length - 1
                    command.Parameters.AddWithValue("p" & i, values(i))
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' Adds a test accepted the given minutes ago by the database's clock.
    Private Sub AddTest(ByVal hospital As String, ByVal bmNo As String, ByVal minutesAgo As Double, ByVal resulted As Boolean)
        ' The test number is reused for patient number and name, so "IN" gives "PT-IN" and "Name
        ' IN"; the CASE has no ELSE, so an unresulted test gets a null RESULTDATE.
        Sql("INSERT INTO LAB_TEST (HO_CODE, BM_NO, PT_NO, PTC_PTNAME, PDC_DESC, ACCPTDATE, RESULTDATE) VALUES (@p0, @p1, 'PT-' || @p1, " &
            "'Name ' || @p1, 'CBC', LOCALTIMESTAMP - @p2 * INTERVAL '1 minute', CASE WHEN @p3 THEN LOCALTIMESTAMP END)", hospital, bmNo, minutesAgo, resulted)
    End Sub

    ' Opens the page as a user does: sent to the stand-in's sign-in form, then back to the page.
    Private Function Open(ByVal type As String) As String
        ' The cookie container keeps the session cookie between the GET and the POST.
        Dim client As New HttpClient(New HttpClientHandler With {.CookieContainer = New System.Net.CookieContainer()})
        ' The GET follows the redirect, so the final request URI is the sign-in form, with
        ' ReturnUrl still in its query.
        Dim signIn = client.GetAsync(Site & PagePath & "?Type=" & type).Result.RequestMessage.RequestUri
        ' Posting the code stores it in the session, and the redirect back to ReturnUrl lands on
        ' the page; the assertion checks that landing.
        Dim response = client.PostAsync(signIn, New FormUrlEncodedContent({New KeyValuePair(Of String, String)("HoCode", HoCode)})).Result
        Assert.Equal(PagePath & "?Type=" & type, response.RequestMessage.RequestUri.PathAndQuery)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Private Function Cells(ByVal html As String) As String()
        ' Only attribute-free td cells match, across line breaks, so th header cells are never
        ' counted.
        Return Text.RegularExpressions.Regex.Matches(html, "<td\s*>\s*(.*?)\s*</td>", Text.RegularExpressions.RegexOptions.Singleline).
            Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub BandListsOnlyTheHospitalsUnresultedTestsInIt()
        ' Only IN should be listed: DONE has a result, OTHER belongs to the other hospital, and
        ' LATER, at 210 minutes, falls outside the gtTwoHrs band.
        AddTest(HoCode, "IN", 150, False)
        AddTest(HoCode, "DONE", 150, True)
        AddTest(OtherHoCode, "OTHER", 150, False)
        AddTest(HoCode, "LATER", 210, False)
        Dim html = Open("gtTwoHrs")
        Dim row = Cells(html)
        ' Cell 1 is the row number; cell 5, the acceptance time, depends on the clock and is not
        ' checked.
        Assert.Equal({"1", "IN", "PT-IN", "Name IN", "CBC"}, row.Take(5))
        ' 150 minutes is 2.5 hours, shown as 2 hours and 30 minutes.
        Assert.Equal("2 hr 30 m", row(6))
        Assert.Equal(7, row.Length)
        Assert.Contains("window.print()", html)
    End Sub

    <Fact>
    Public Sub DelayRoundingUpToAWholeHourCarriesIntoTheHour()
        ' 179.7 minutes is 2.995 hours, whose minutes round to 60 and must carry into the hour
        ' rather than show "2 hr 60 m".
        AddTest(HoCode, "EDGE", 179.7, False)
        Assert.Equal("3 hr 0 m", Cells(Open("gtTwoHrs"))(6))
    End Sub

    <Fact>
    Public Sub NoSessionIsSentToSignIn()
        ' Without redirects or cookies the 302 and its Location stay visible.
        Dim client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
        Dim response = client.GetAsync(Site & PagePath & "?Type=gtOneHrs").Result
        Assert.Equal(Net.HttpStatusCode.Found, response.StatusCode)
        ' Location carries ReturnUrl encoded, so it is unescaped before comparing.
        Assert.Equal("/Login.aspx?ReturnUrl=" & PagePath & "?Type=gtOneHrs", Uri.UnescapeDataString(response.Headers.Location.OriginalString))
    End Sub

    <Fact>
    Public Sub UnknownTypeShowsTheHeaderAndNoRows()
        AddTest(HoCode, "IN", 150, False)
        Dim html = Open("gtSixHrs")
        Assert.Contains("<th>Delay</th>", html)
        ' An unknown Type still renders the header but no data cells.
        Assert.Empty(Cells(html))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after each test, removing rows for both hospitals.
        Sql("DELETE FROM LAB_TEST WHERE HO_CODE IN (@p0, @p1)", HoCode, OtherHoCode)
    End Sub
End Class
