Imports System.IO
Imports Npgsql

' Drives the running site (start.sh) over HTTP as a user's browser does; the database is reloaded before each test.
<TestFixture>
Public Class ResultTypeRHTests
    ''' <summary>
    ''' The site must already be serving at this address before any test runs.
    ''' </summary>
    Const Site As String = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' Bill BB2026001, count 1, group BG, test RH. PostBack posts to this same URL, so its query
    ''' string comes along.
    ''' </summary>
    Const Screen As String = "/src/ResultTypeRH.aspx?BmcSlno=BB2026001&bmcCnt=1&Mainpro=BG&Subpro=RH&namemainproc=Blood%20Group&TestName=RH%20Type"
    ''' <summary>
    ''' Four levels up from the test output folder is the folder holding Web.config and db/.
    ''' </summary>
    Private ReadOnly root As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../"))

    Private Function Sql(query As String) As Object
        ' Reads the first <add> element, so Web.config's first connection string must be the lab
        ' database.
        Dim connectionString = XDocument.Load(root & "Web.config").Descendants("add").First().Attribute("connectionString").Value
        Using connection As New NpgsqlConnection(connectionString)
            connection.Open()
            ' Gives the first column of the first row, or Nothing when there is none. count(*)
            ' arrives as a Long, hence 0L in the assertions.
            Return New NpgsqlCommand(query, connection).ExecuteScalar()
        End Using
    End Function

    <SetUp>
    Public Sub ReloadDatabase()
        ' Schema and data go in one command text, so each test starts from the rows in data.sql.
        Sql(File.ReadAllText(root & "db/schema.sql") & File.ReadAllText(root & "db/data.sql"))
    End Sub

    ' Signs in through the stand-in and comes back to the screen: the client and the screen's html.
    Private Function SignIn(userCode As String, Optional query As String = "") As Tuple(Of HttpClient, String)
        ' The cookie container carries the session cookie, so every later request on this client
        ' is signed in. BaseAddress lets the paths stay relative.
        Dim client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(Site)}
        ' The sign-in page fills the session and redirects to ReturnUrl. HttpClient follows the
        ' redirect, so the string is the screen's html, with any query appended to Screen.
        Dim html = client.GetStringAsync("stubs/Login.aspx?UserCode=" & userCode & "&UserName=Tester&HoCode=MH01&LbCode=LB01&OutletCode=OT01&ReturnUrl=" &
            WebUtility.UrlEncode(Screen & query)).Result
        Return Tuple.Create(client, html)
    End Function

    ' Posts the form back with its fields, as the browser does, changed by the given ones.
    Private Function PostBack(client As HttpClient, html As String, ParamArray changes() As String) As String
        Dim fields As New Dictionary(Of String, String)
        ' Buttons, submits and checkboxes are skipped because a browser posts none of them unless
        ' clicked or checked. A checkbox is therefore sent only when changes gives it "on". Hidden
        ' state such as __VIEWSTATE goes along.
        For Each tag As Match In Regex.Matches(html, "<input [^>]*>")
            Dim name = Regex.Match(tag.Value, "name=""([^""]*)""").Groups(1).Value
            If name <> "" AndAlso Not Regex.IsMatch(tag.Value, "type=""(button|submit|checkbox)""") Then
                ' Values are HTML-decoded. An input without a value attribute posts as empty.
                fields(name) = WebUtility.HtmlDecode(Regex.Match(tag.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        ' changes holds name, value pairs, and later pairs overwrite earlier ones. "btnTempSave",
        ' "" posts the button's name, which the page reads as its click.
        For i = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        Return client.PostAsync(Screen, New FormUrlEncodedContent(fields)).Result.Content.ReadAsStringAsync().Result
    End Function

    Private Function Save(client As HttpClient, html As String, rhType As String, ParamArray marks() As String) As String
        ' rhType fills the RH code, the RH name and the remarks text ("checked POS"). marks come
        ' last, so they can override these.
        Return PostBack(client, html, {"btnTempSave", "", "hdnRHCode", rhType, "hdnRHName", rhType, "txtRemarks", "checked " & rhType}.Concat(marks).ToArray())
    End Function

    Private Function Field(html As String, id As String) As String
        ' Group 2 is a value attribute and group 3 is element text up to the next tag. An empty
        ' value="" still counts as a success. If the id is absent, no group succeeds and First
        ' throws.
        Return Regex.Match(html, "id=""" & id & """[^>]*?(value=""([^""]*)""|>([^<]*))").Groups.Cast(Of Group).Skip(2).First(Function(g) g.Success).Value
    End Function

    <Test>
    Public Sub OpenScreen_SignedIn_ShowsHeaderLabTechnicianAndRights()
        Dim html = SignIn("U01").Item2
        Assert.AreEqual("OP/2026/0001", Field(html, "DivBillNo"))
        Assert.AreEqual("Fathima K", Field(html, "DivPtName"))
        Assert.AreEqual("Female/34Y 2M ", Field(html, "DivPtAge"))
        Assert.AreEqual("OP", Field(html, "DivpatType"))
        Assert.AreEqual("City General Hospital", Field(html, "DivHospitalClinic"))
        Assert.AreEqual("Ravi Kumar", Field(html, "txtEnteredBy"))
        Assert.AreEqual("LT01", Field(html, "hdnLabTechCode"))
        Assert.AreEqual("I", Field(html, "hdnRequiredAction"))
        Assert.AreEqual("WL-17", Field(html, "DivworkListNo"))
        StringAssert.Contains("id=""DivSampleTime"" style=""background-color:yellow;""", html)
        StringAssert.DoesNotContain("disabled", Regex.Match(html, "<input[^>]*id=""(txtEnteredBy|chkProvisionalResult)""[^>]*>").Value)
    End Sub

    <Test>
    Public Sub OpenScreen_VipWithoutRightsOrSections_MarksAndLocks()
        ' With worklist and sample sections both off, the screen leaves out the worklist and
        ' sample blocks.
        Sql("UPDATE labparameter SET worklist_required = 'N', sc_required = 'N'")
        Dim html = SignIn("U02", "&ptType=vip").Item2
        StringAssert.Contains("class=""vipStyle Legend"">VIP", html)
        StringAssert.IsMatch("id=""chkHideResult""[^>]*checked", html)
        StringAssert.IsMatch("id=""txtEnteredBy""[^>]*disabled", html)
        StringAssert.IsMatch("id=""chkProvisionalResult""[^>]*disabled", html)
        StringAssert.DoesNotContain("DivworkList", html)
        StringAssert.DoesNotContain("DivSample", html)
    End Sub

    <Test>
    Public Sub OpenScreen_WithoutSession_GoesToSignIn()
        ' Without a cookie container or redirects, the 302 itself is seen.
        Dim client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
        ' Screen starts with "/", so the trailing slash of Site is trimmed.
        Dim response = client.GetAsync(Site.TrimEnd("/"c) & Screen).Result
        Assert.AreEqual(HttpStatusCode.Found, response.StatusCode)
        StringAssert.StartsWith("/stubs/Login.aspx?ReturnUrl=", response.Headers.Location.OriginalString)
    End Sub

    <Test>
    Public Sub Save_FirstInsertsThenSecondUpdatesUnderSameSerial()
        Dim session = SignIn("U01")
        ' The saved row below still holds U01, OT01 and count 1, so these posted user, outlet,
        ' hospital and bill values are not the ones stored.
        Dim html = Save(session.Item1, session.Item2, "POS", "chkProvisionalResult", "on", "hdnUserCode", "U02", "hdnOutletCode", "OT09", "hdnHospitalCode", "XX", "hdnBillNo", "2")
        ' After the reload, no MH01 serial exists for this year, so the first save gets /1.
        Dim serial = "MH01/" & Now.Year & "/1"
        StringAssert.Contains("ShowSuccess();", html)
        Assert.AreEqual("U", Field(html, "hdnRequiredAction"))
        Assert.AreEqual(serial, Field(html, "hdnExistingSerial"))
        Assert.AreEqual("POS", Field(html, "hdnRHCode"))
        Assert.AreEqual("checked POS", Field(html, "txtRemarks"))
        StringAssert.IsMatch("id=""chkProvisionalResult""[^>]*checked", html)
        ' concat_ws prints the booleans as t and f: provisional on, hide off.
        Assert.AreEqual(serial & " POS checked POS LT01 U01 OT01 1 t f", Sql("SELECT concat_ws(' ', ptc_slno, bgc_rhtype, bgc_remarks_type, bgc_done, user_code, outlet_code, bmc_cnt, provisional, hide) FROM rhtyperesult"))
        Assert.AreEqual("P N Y", Sql("SELECT concat_ws(' ', tsc_provisional, tsc_resulthide, tsc_entrystatus) FROM testresult"))

        ' The returned html carries action U and the serial, so this posts an update. The
        ' provisional box is not re-sent, which turns it off and gives "N Y Y".
        html = Save(session.Item1, html, "NEG", "chkHideResult", "on")
        StringAssert.Contains("ShowSuccess();", html)
        ' A count of 1 shows the second save updated the row and did not insert one.
        Assert.AreEqual(serial & " NEG 1", Sql("SELECT concat_ws(' ', max(ptc_slno), max(bgc_rhtype), count(*)) FROM rhtyperesult"))
        Assert.AreEqual("N Y Y", Sql("SELECT concat_ws(' ', tsc_provisional, tsc_resulthide, tsc_entrystatus) FROM testresult"))

        ' A row for another bill under serial MH01/2025/9. Posting that serial makes the update
        ' match nothing, so the save fails and the row is unchanged.
        Sql("INSERT INTO rhtyperesult VALUES ('MH01/2025/9', 'POS', '', 'LT01', 'MH01', 'OT01', now(), 'BB2025009', '1', 'U01', 'BG', 'RH', false, false)")
        StringAssert.Contains("unable to save result", Save(session.Item1, html, "NEG", "hdnExistingSerial", "MH01/2025/9"))
        Assert.AreEqual("BB2025009 POS", Sql("SELECT concat_ws(' ', bmc_slno, bgc_rhtype) FROM rhtyperesult WHERE ptc_slno = 'MH01/2025/9'"))
    End Sub

    <Test>
    Public Sub Save_WithoutRHTypeOrOnVerifiedResult_Refused()
        Dim session = SignIn("U01")
        ' An empty RH type is refused with a warning.
        StringAssert.Contains("ShowError('Warning','RH Type not specified');", Save(session.Item1, session.Item2, ""))
        ' Marking the line verified takes the C path, and the two checks after it show nothing was
        ' written.
        Sql("UPDATE testresult SET tsc_verified = 'Y'")
        StringAssert.Contains("Cannot save the result, RH Type is already verified", Save(session.Item1, session.Item2, "POS"))
        Assert.AreEqual(0L, Sql("SELECT count(*) FROM rhtyperesult"))
        Assert.AreEqual("N", Sql("SELECT tsc_entrystatus FROM testresult"))
    End Sub

    <Test>
    Public Sub PrintAndViewPrevious_NothingEntered_Warn()
        Dim session = SignIn("U01")
        ' Posting __EVENTTARGET acts as the button's postback. Nothing is entry-completed yet, so
        ' both buttons warn.
        StringAssert.Contains("Entry completed results no found", PostBack(session.Item1, session.Item2, "__EVENTTARGET", "btnPrint"))
        StringAssert.Contains("ShowError('Error','no result found ');", PostBack(session.Item1, session.Item2, "__EVENTTARGET", "btnViewpreResult"))
    End Sub

    <Test>
    Public Sub PrintAndViewPrevious_AfterSave_OpenPreviewWithTheResult()
        Dim session = SignIn("U01")
        Dim html = Save(session.Item1, session.Item2, "POS")
        ' After the save the line is entry-completed, so print finds it and points the browser at
        ' the preview page.
        StringAssert.Contains("PrintPreview('ResultPrintPreview.aspx?Page=ResultPrint');", PostBack(session.Item1, html, "__EVENTTARGET", "btnPrint"))
        Dim preview = session.Item1.GetStringAsync("src/ResultPrintPreview.aspx?Page=ResultPrint").Result
        StringAssert.Contains("Result Print", preview)
        ' These consecutive cells match bmc_slno, bmc_cnt, bm_no, pd_code and tsc_pdcodesub in
        ' ResultColumns.
        StringAssert.IsMatch("<td>BB2026001</td><td>1</td><td>OP/2026/0001</td><td>BG</td><td>RH</td>", preview)
        StringAssert.Contains("PrintPreview('ResultPrintPreview.aspx?Page=ResultPreview&PrintStat=N&Mode=P');", PostBack(session.Item1, html, "__EVENTTARGET", "btnViewpreResult"))
        preview = session.Item1.GetStringAsync("src/ResultPrintPreview.aspx?Page=ResultPreview&PrintStat=N&Mode=P").Result
        StringAssert.Contains("Previous Results", preview)
        StringAssert.Contains("<td>RH</td>", preview)
    End Sub

    <Test>
    Public Sub Print_HiddenOnlyWithRightAndBlockedNever()
        Dim session = SignIn("U01")
        ' U01 saves a hidden result. U02 is then refused on print and gets no result on preview,
        ' while U01 may print it.
        Dim html = Save(session.Item1, session.Item2, "POS", "chkHideResult", "on")
        Const noPermission As String = "no permission to view hidden or blocked results"
        Dim other = SignIn("U02")
        StringAssert.Contains(noPermission, PostBack(other.Item1, other.Item2, "__EVENTTARGET", "btnPrint"))
        StringAssert.Contains("no result found", PostBack(other.Item1, other.Item2, "__EVENTTARGET", "btnViewpreResult"))
        StringAssert.Contains("PrintPreview(", PostBack(session.Item1, html, "__EVENTTARGET", "btnPrint"))
        ' tsc_printed 'B' blocks the result, so even U01 is refused after this.
        Sql("UPDATE testresult SET tsc_printed = 'B'")
        StringAssert.Contains(noPermission, PostBack(session.Item1, html, "__EVENTTARGET", "btnPrint"))
        StringAssert.Contains("no result found", PostBack(session.Item1, html, "__EVENTTARGET", "btnViewpreResult"))
    End Sub
End Class
