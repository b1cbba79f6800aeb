'Drives the report page over HTTP as a browser does; needs the site started by start.sh.
Public Class ReportPageTests
    Const PageUrl As String = "http://127.0.0.1:8080/LinkOtherSystemReports/Report_BZB_Redeem.aspx"
    Const DbConnection As String = "Server=127.0.0.1;Port=3307;Database=bzb;Uid=bzb;Pwd=bzb;SslMode=None;CharSet=utf8mb4"
    Const Title As String = "Report BuzzeBees Redemption Code ของ"
    ''' <summary>
    ''' These are all the seeded codes; AssertCodes checks that each one is shown exactly when
    ''' expected.
    ''' </summary>
    Shared ReadOnly AllCodes() As String = {"D14", "D15A", "D15B", "D16", "SHOPC", "CASH", "FEB", "APR"}
    ''' <summary>
    ''' Seed dates use the current year so they fall within the year combos, which list only the
    ''' last six years.
    ''' </summary>
    ReadOnly Year As Integer = Date.Today.Year
    ''' <summary>
    ''' The cookie container keeps the session cookie between requests, so postbacks continue the
    ''' same session.
    ''' </summary>
    ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.Timeout = TimeSpan.FromSeconds(15)}
    ''' <summary>
    ''' Holds the last page received. Post reads the form state from it, so Open must run before
    ''' Generate.
    ''' </summary>
    Dim html As String

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from this same seed.
    ''' </summary>
    Public Sub New()
        'Role 1 sees shops 1 and 2; voucher types 1 and 2 are BuzzeBees promotions
        Sql("DELETE FROM BuzzeBeeRedeem; DELETE FROM StaffRoleAccessProductLevel; DELETE FROM ProductLevel; DELETE FROM VoucherType;" &
            "INSERT INTO ProductLevel VALUES (1, 'Shop A'), (2, 'Shop B'), (3, 'Shop C');" &
            "INSERT INTO StaffRoleAccessProductLevel VALUES (1, 1), (1, 2), (2, 3);" &
            "INSERT INTO VoucherType VALUES (1, 'BZB Coffee', 1), (2, 'BZB Cake', 1), (3, 'Cash Voucher', 0)")
        ' One second before 15 March, just outside the daily 15 March report.
        Redeem("D14", 1, 1, New Date(Year, 3, 14, 23, 59, 59))
        Redeem("D15A", 1, 1, New Date(Year, 3, 15, 10, 0, 0))
        ' Last second of 15 March, at shop B with voucher type 2.
        Redeem("D15B", 2, 2, New Date(Year, 3, 15, 23, 59, 59))
        ' Midnight of 16 March, which is outside the 15 March day but inside the 15 to 16 March
        ' range.
        Redeem("D16", 1, 1, New Date(Year, 3, 16))
        ' Shop 3 is linked only to role 2, so role 1 never sees it.
        Redeem("SHOPC", 3, 1, New Date(Year, 3, 15, 12, 0, 0))
        ' Voucher type 3 is not a BuzzeBees promotion.
        Redeem("CASH", 1, 3, New Date(Year, 3, 15, 12, 0, 0))
        ' FEB and APR lie just outside March for the monthly report.
        Redeem("FEB", 1, 1, New Date(Year, 2, 28, 23, 59, 59))
        Redeem("APR", 1, 1, New Date(Year, 4, 1))
    End Sub

    <Fact>
    Public Sub OpenPage_ShowsTextsDatesAndTheRolesShopsAndPromotions()
        Open()
        Assert.Contains("<span id=""lblHeader"">Report BuzzeBees Redemption Code</span>", html)
        Assert.Equal(Date.Today.Day.ToString(), Selected("cboDailDay"))
        Assert.Equal(Date.Today.Month.ToString(), Selected("cboRangeEndMonth"))
        Assert.Equal(Year.ToString(), Selected("cboMonthlyYear"))
        Assert.Equal({"January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"}, Options("cboDailyMonth"))
        Assert.Equal({"---- All Shop ----", "Shop A", "Shop B"}, Options("cboShop"))
        Assert.Equal({"--- All Promotion ---", "BZB Coffee", "BZB Cake"}, Options("cboBuzzeBeePromotion"))
        Assert.Contains("<input type=""submit"" name=""cmdDisplayReport"" value=""Generate Report"" id=""cmdDisplayReport"" />", html)
        Assert.Contains(">Export To Excel</a>", html)

        ' With no shops left, role 1 has nothing to report on.
        Sql("DELETE FROM StaffRoleAccessProductLevel WHERE StaffRoleID = 1")
        Open()
        Assert.Empty(Options("cboShop"))
        Assert.Matches("name=""cmdDisplayReport""[^>]*disabled=""disabled""", html)
    End Sub

    <Fact>
    Public Sub OpenPage_WithoutSignInOrTestData_IsDenied()
        ' Walks four levels up from the test output folder to the site's Web.config.
        Dim strConfig As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "Web.config")
        Dim strOriginal As String = File.ReadAllText(strConfig)
        Try
            ' With ForTestData set to 0 and no sign-in, the page is expected to deny access.
            File.WriteAllText(strConfig, strOriginal.Replace("key=""ForTestData"" value=""1""", "key=""ForTestData"" value=""0"""))
            OpenUntil(Function(s) s.Contains("Access Denied"))
            Assert.DoesNotContain("cboShop", html)
        Finally
            ' Restores the file even when an assert fails, then waits for the restarted site to
            ' show the page again so later tests are not hit by the restart.
            File.WriteAllText(strConfig, strOriginal)
            OpenUntil(Function(s) s.Contains("cboShop"))
        End Try
    End Sub

    <Fact>
    Public Sub Generate_ByDayMonthAndRange_ShowsTheMatchingRedemptions()
        Open()
        ' cboShop=0 selects all shops; fields not given keep what the page shows.
        Generate("", "ReportType=optDaily", "cboDailDay=15", "cboDailyMonth=3", "cboDailyYear=" & Year, "cboShop=0")
        Assert.Contains(Title & " All Shop (15 March " & Year & ")", html)
        Assert.Matches("<div id=""CreateReportDate"" class=""text"">Report Date \d\d \w+ \d{4} \d\d:\d\d:\d\d</div>", html)
        Assert.Contains("<tr bgcolor=""#B0C4DE""><th>No.</th><th>Date Time</th><th>Shop</th><th>Promotion</th><th>Redemption Code</th><th>Receipt No.</th></tr>", html)
        ' Rows sort by time, so D15A comes first without colour and the second row is gray.
        Assert.Contains("<tr><td align=""center"">1</td><td>15/03/" & Year & " 10:00:00</td><td>Shop A</td><td>BZB Coffee</td><td>D15A</td><td>R-D15A</td></tr>" &
                        "<tr bgcolor=""#EEEEEE""><td align=""center"">2</td>", html)
        ' D14 and D16 fall one second either side of the day, while SHOPC and CASH are filtered
        ' out by role and by promotion.
        AssertCodes("D15A", "D15B")

        ' Shop 1 with promotion 1 across March keeps D14, D15A and D16 but drops D15B, FEB and
        ' APR.
        Generate("", "ReportType=optMonthly", "cboMonthlyMonth=3", "cboMonthlyYear=" & Year, "cboShop=1", "cboBuzzeBeePromotion=1")
        Assert.Contains(Title & " Shop A (March " & Year & ")", html)
        AssertCodes("D14", "D15A", "D16")

        ' The end day counts in full, so D16 at midnight is included.
        Generate("", "ReportType=optDateRange", "cboShop=0", "cboBuzzeBeePromotion=0", "cboRangeStartDay=15", "cboRangeStartMonth=3", "cboRangeStartYear=" & Year,
                 "cboRangeEndDay=16", "cboRangeEndMonth=3", "cboRangeEndYear=" & Year)
        Assert.Contains(Title & " All Shop (15 March " & Year & "-16 March " & Year & ")", html)
        AssertCodes("D15A", "D15B", "D16")
    End Sub

    <Fact>
    Public Sub Generate_FromLink_UsesTheQueryStringWithinTheRolesShops()
        ' shopId names shop 3, but role 1 cannot see it, so only Shop A remains.
        Dim strQuery As String = "?fromDate=" & Year & "-03-15&toDate=" & Year & "-03-16&shopId=1,3&voucherTypeID=1"
        ' The page is opened with the same query so the postback carries matching state.
        Open(strQuery)
        Generate(strQuery)
        Assert.Contains(Title & " Shop A (15 March " & Year & "-16 March " & Year & ")", html)
        AssertCodes("D15A")
    End Sub

    <Fact>
    Public Sub Generate_WithWrongInput_ShowsTheError()
        Open()
        Generate("", "ReportType=optDaily", "cboDailDay=31", "cboDailyMonth=2")
        Assert.Contains(">Invalid Select Date</div>", html)
        Generate("", "ReportType=optDateRange", "cboRangeEndDay=31", "cboRangeEndMonth=2")
        Assert.Contains(">Invalid Select Date</div>", html)

        ' The link carries a non-numeric shop ID.
        Open("?fromDate=2026-03-15&toDate=2026-03-16&shopId=1,x")
        Generate("?fromDate=2026-03-15&toDate=2026-03-16&shopId=1,x")
        Assert.Contains(">Invalid Select Shop</div>", html)
        Open("?fromDate=2026-03-15&toDate=2026-03-16&voucherTypeID=a")
        Generate("?fromDate=2026-03-15&toDate=2026-03-16&voucherTypeID=a")
        Assert.Contains(">Invalid Select Promotion</div>", html)
        ' After an error, no report table is rendered.
        Assert.DoesNotContain("Redemption Code</th>", html)
    End Sub

    <Fact>
    Public Sub ExportData_DownloadsTheReportAsExcel()
        Open()
        Generate("", "ReportType=optDaily", "cboDailDay=15", "cboDailyMonth=3", "cboDailyYear=" & Year, "cboShop=0")
        ' Posting __EVENTTARGET imitates a click on the export link.
        Dim objResponse As HttpResponseMessage = Post("", "__EVENTTARGET=cmdExportData")
        Dim strBody As String = objResponse.Content.ReadAsStringAsync().Result
        Assert.Equal("application/vnd.ms-excel", objResponse.Content.Headers.ContentType.MediaType)
        Assert.Equal("utf-8", objResponse.Content.Headers.ContentType.CharSet.ToLower())
        ' The file name ends in eight date digits and six time digits.
        Assert.Matches("^attachment; filename=BuzzeBees_Redeem\d{8}_\d{6}\.xls$", String.Join("", objResponse.Content.Headers.GetValues("Content-Disposition")))
        Assert.Contains(Title & " All Shop (15 March " & Year & ")", strBody)
        Assert.Contains("<td>D15A</td>", strBody)
        Assert.Contains("<td>D15B</td>", strBody)
        ' No page markup such as view state leaks into the download.
        Assert.DoesNotContain("__VIEWSTATE", strBody)
    End Sub

    Private Sub Open(Optional ByVal strQuery As String = "")
        ' A failing status makes Result throw an AggregateException, which OpenUntil catches.
        html = client.GetStringAsync(PageUrl & strQuery).Result
    End Sub

    'Mono restarts the application when Web.config changes; a request that comes meanwhile may get no answer
    Private Sub OpenUntil(ByVal isShown As Func(Of String, Boolean))
        ' Makes up to 20 tries, one second apart, giving the restart about 20 seconds.
        For i As Integer = 1 To 20
            Threading.Thread.Sleep(1000)
            Try
                Open()
                If isShown(html) Then Return
            Catch ex As AggregateException
            End Try
        Next
        ' After the last try, the assert fails with the last page as its message.
        Assert.True(isShown(html), html)
    End Sub

    Private Sub Generate(ByVal strQuery As String, ParamArray fields() As String)
        ' Adding the submit button's name and value makes the server treat the post as a click on
        ' it.
        html = Post(strQuery, fields.Concat({"cmdDisplayReport=Generate Report"}).ToArray()).Content.ReadAsStringAsync().Result
    End Sub

    'Posts the form back with what the page shows, changed by fields (name=value)
    Private Function Post(ByVal strQuery As String, ParamArray fields() As String) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        ' Matches hidden inputs in the attribute order the page renders. Values are decoded
        ' because FormUrlEncodedContent encodes them again.
        For Each m As Match In Regex.Matches(html, "<input type=""hidden"" name=""(\w+)"" id=""\w+"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each m As Match In Regex.Matches(html, "<select name=""(\w+)""")
            ' Each select keeps its current choice, or an empty value when none is marked.
            form(m.Groups(1).Value) = Selected(m.Groups(1).Value)
        Next
        ' The checked radio decides the report type unless a field overrides it.
        form("ReportType") = Regex.Match(html, "name=""ReportType"" value=""(\w+)"" checked").Groups(1).Value
        For Each strField As String In fields
            ' Given fields replace scraped values and may add names the page lacks.
            form(strField.Split("="c)(0)) = strField.Split("="c)(1)
        Next
        Return client.PostAsync(PageUrl & strQuery, New FormUrlEncodedContent(form)).Result
    End Function

    Private Function SelectHtml(ByVal strName As String) As String
        ' The lazy match ends at the first closing tag after this select; an absent select gives
        ' an empty string.
        Return Regex.Match(html, "<select name=""" & strName & """[\s\S]*?</select>").Value
    End Function

    Private Function Selected(ByVal strName As String) As String
        ' Relies on selected coming before value in each option tag.
        Return Regex.Match(SelectHtml(strName), "selected=""selected"" value=""([^""]*)""").Groups(1).Value
    End Function

    Private Function Options(ByVal strName As String) As String()
        ' Returns option texts in page order; an absent select yields an empty array.
        Return Regex.Matches(SelectHtml(strName), "<option[^>]*>([^<]*)</option>").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Sub AssertCodes(ParamArray expected() As String)
        For Each strCode As String In AllCodes
            Assert.True(html.Contains("<td>" & strCode & "</td>") = expected.Contains(strCode), strCode)
        Next
        ' The total cell must equal the number of expected codes.
        Assert.Contains("<td align=""right"">" & expected.Length & "</td></tr></table>", html)
    End Sub

    Private Shared Sub Redeem(ByVal strCode As String, ByVal intShopID As Integer, ByVal intVoucherTypeID As Integer, ByVal dtTime As Date)
        ' The receipt is R- plus the code, e.g. R-D15A, as the row check expects.
        Sql("INSERT INTO BuzzeBeeRedeem (RedeemCode, ReceiptNumber, ShopID, VoucherTypeID, RedeemDateTime) VALUES (@p0, CONCAT('R-', @p0), @p1, @p2, @p3)",
            strCode, intShopID, intVoucherTypeID, dtTime)
    End Sub

    Private Shared Sub Sql(ByVal strSql As String, ParamArray values() As Object)
        Using objCnn As New MySqlConnection(DbConnection)
            objCnn.Open()
            Dim objCmd As New MySqlCommand(strSql, objCnn)
            For i As Integer = 0 To values.Length - 1
                objCmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            objCmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
