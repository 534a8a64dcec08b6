Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports Xunit

''' <summary>
''' The insurance home page's jobs, through HTTP, as a browser and its page-method calls run them.
''' </summary>
Public Class InsHomeTests
    ''' <summary>
    ''' The tests expect the site to be listening already at this address, and they send every
    ''' request to it.
    ''' </summary>
    Const Site As String = "http://127.0.0.1:8089"
    Const PagePath As String = "/Insurance/InsHome.aspx"
    ''' <summary>
    ''' This resolves four directories up from the test binaries, then into src/App_Data. The tests
    ''' change cas.db and read ErrorLog.txt there, so this has to be the running site's own App_Data
    ''' folder.
    ''' </summary>
    Shared ReadOnly AppData As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App_Data"))

    ''' <summary>A client that keeps its session cookie and shows redirects instead of following them.</summary>
    Private Shared Function NewClient() As HttpClient
        ' Turning off auto-redirect lets tests assert on the 302 and its Location. The cookie
        ' container carries the session cookie between calls; without it, CheckSession would treat
        ' each request as signed out.
        Return New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(Site)}
    End Function

    Private Shared Function SignInForm(ByVal userCode As String) As FormUrlEncodedContent
        ' The user name repeats the user code, and the hospital code is fixed at H01. Menu rights
        ' are matched on both the hospital code and the user code.
        Return New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"HoCode", "H01"}, {"UserCode", userCode}, {"UserName", userCode}})
    End Function

    ''' <summary>Signs in through the sign-in page and follows its redirect back to the page.</summary>
    Private Shared Function SignedIn(ByVal userCode As String) As HttpClient
        Dim client As HttpClient = NewClient()
        ' ReturnUrl is escaped so the sign-in redirect comes back as exactly PagePath.
        ' OriginalString is read because that Location is relative.
        Dim response = client.PostAsync("/Login.aspx?ReturnUrl=" & Uri.EscapeDataString(PagePath), SignInForm(userCode)).Result
        Assert.Equal(PagePath, response.Headers.Location.OriginalString)
        Return client
    End Function

    ''' <summary>
    ''' Page methods are reached by posting JSON to the page path followed by "/method". The raw
    ''' reply, such as {"d":...}, is returned as text so tests can compare whole strings.
    ''' </summary>
    Private Shared Function CallMethod(ByVal client As HttpClient, ByVal method As String, ByVal json As String) As String
        Dim content As New StringContent(json, Encoding.UTF8, "application/json")
        Return client.PostAsync(PagePath & "/" & method, content).Result.Content.ReadAsStringAsync().Result
    End Function

    Private Shared Sub Sql(ByVal statement As String)
        ' The statement is passed to the sqlite3 tool as one double-quoted argument, so statements
        ' here use only single quotes. Waiting for exit makes sure the change is in place before
        ' the next request.
        Using sqlite As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & Path.Combine(AppData, "cas.db") & """ """ & statement & """") With {.UseShellExecute = False})
            sqlite.WaitForExit()
        End Using
    End Sub

    <Fact>
    Public Sub HomePageShowsPeriodRangeDatesMenuAndRequestParts()
        ' The menu value IN reappears in the page script as var val = 'IN'. Today's date is
        ' expected in three formats.
        Dim html As String = SignedIn("ADMIN").GetStringAsync(PagePath & "?menu=IN").Result
        Assert.Contains("id=""hdnPeriodRange"" type=""hidden"" value=""30""", html)
        Assert.Contains("$('#op_Status').focus();", html)
        Assert.Contains("var val = 'IN'", html)
        Assert.Contains("$(""#lblToday"").text('" & DateTime.Today.ToString("dd MMM yyyy") & "')", html)
        Assert.Contains(DateTime.Today.ToString("dd-MM-yyyy"), html)
        Assert.Contains("Date: " & DateTime.Today.ToString("dd/MM/yyyy") & "</span>", html)
        Assert.Contains("value=""Add New Request"" id=""btn_addnewrequest""", html)
        Assert.Contains("<div id=""litData"">", html)
        Assert.Contains("<iframe id=""framerequest""", html)
        Assert.Contains("PageMethods.set_path(""/Insurance/InsHome.aspx"");", html)
    End Sub

    <Fact>
    Public Sub PostBackRendersThePageAgain()
        Dim client As HttpClient = SignedIn("ADMIN")
        Dim html As String = client.GetStringAsync(PagePath & "?menu=IN").Result
        ' Sending back the rendered __VIEWSTATE makes the POST a postback. The assertion below
        ' shows that the focus script is emitted only on first load.
        Dim viewState As String = Text.RegularExpressions.Regex.Match(html, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Dim form As New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"__VIEWSTATE", viewState}})
        Dim response = client.PostAsync(PagePath & "?menu=IN", form).Result
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        html = response.Content.ReadAsStringAsync().Result
        Assert.Contains("id=""hdnPeriodRange"" type=""hidden"" value=""30""", html)
        Assert.DoesNotContain("$('#op_Status').focus();", html)
    End Sub

    <Fact>
    Public Sub PeriodRangeStaysEmptyWithoutRowOrValue()
        Try
            ' With no row, and then with a NULL value, the hidden field renders with no value
            ' attribute.
            Sql("DELETE FROM INS_CONFIG")
            Assert.Contains("id=""hdnPeriodRange"" type=""hidden"" />", SignedIn("ADMIN").GetStringAsync(PagePath).Result)
            Sql("INSERT INTO INS_CONFIG VALUES (NULL)")
            Assert.Contains("id=""hdnPeriodRange"" type=""hidden"" />", SignedIn("ADMIN").GetStringAsync(PagePath).Result)
        Finally
            ' This restores the '30' row that the other tests expect.
            Sql("DELETE FROM INS_CONFIG; INSERT INTO INS_CONFIG VALUES ('30')")
        End Try
    End Sub

    <Fact>
    Public Sub SessionCheckSendsToSignInAndBack()
        Dim client As HttpClient = NewClient()
        Dim response = client.GetAsync(PagePath & "?menu=IN").Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' CheckSession encodes the whole RawUrl, query included, and HttpUtility writes lowercase
        ' hex such as %2f.
        Assert.Equal("/Login.aspx?ReturnUrl=%2fInsurance%2fInsHome.aspx%3fmenu%3dIN", response.Headers.Location.OriginalString)
        ' Posting the form to that Location signs in and returns to the original URL with its
        ' query string.
        response = client.PostAsync(response.Headers.Location.OriginalString, SignInForm("ADMIN")).Result
        Assert.Equal(PagePath & "?menu=IN", response.Headers.Location.OriginalString)
        Assert.Equal(HttpStatusCode.OK, client.GetAsync(PagePath & "?menu=IN").Result.StatusCode)
    End Sub

    <Fact>
    Public Sub AddNewRequestGivesTheUrlOfTheUsersMenuRight()
        Assert.Equal("{""d"":""AddInsPreRequest.aspx?Nsubmenuid=12&Submenuid=3&Module=IN""}", CallMethod(SignedIn("ADMIN"), "geturl", "{}"))
        ' CLERK holds no matching menu right, so the method answers null.
        Assert.Equal("{""d"":null}", CallMethod(SignedIn("CLERK"), "geturl", "{}"))
    End Sub

    <Fact>
    Public Sub ProcedureRequestGivesTheUrlOfTheUsersMenuRight()
        Assert.Equal("{""d"":""Ins_AddProcRequest.aspx?Nsubmenuid=14&Submenuid=3&Module=IN""}", CallMethod(SignedIn("ADMIN"), "geturl_procreq", "{}"))
    End Sub

    <Fact>
    Public Sub PatientNumberCheckConvertsKnownAndRejectsUnknown()
        Dim client As HttpClient = SignedIn("ADMIN")
        ' The input " 1001" is trimmed and padded to eight characters, giving 00001001. The
        ' unknown number 999 gives an empty string.
        Assert.Equal("{""d"":""00001001""}", CallMethod(client, "checkPtID", "{""paramData"":{""type"":"" 1001""}}"))
        Assert.Equal("{""d"":""""}", CallMethod(client, "checkPtID", "{""paramData"":{""type"":""999""}}"))
    End Sub

    <Fact>
    Public Sub PatientNumberCheckWithoutTypeIsLogged()
        Dim log As String = Path.Combine(AppData, "ErrorLog.txt")
        ' Counting lines before and after the call proves that exactly one log line was appended.
        Dim before As Integer = If(File.Exists(log), File.ReadAllLines(log).Length, 0)
        Assert.Equal("{""d"":""""}", CallMethod(SignedIn("ADMIN"), "checkPtID", "{""paramData"":{}}"))
        Dim lines() As String = File.ReadAllLines(log)
        Assert.Equal(before + 1, lines.Length)
        ' A missing type key still returns an empty string, while its exception message goes to
        ' the log.
        Assert.Contains("Method : checkPtID , Exception: The given key 'type' was not present", lines.Last())
    End Sub
End Class
