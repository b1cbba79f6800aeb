Imports System.Web.UI.WebControls
Imports System.Globalization
Imports System.Configuration
Imports BackOfficeClass
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System.IO
Imports System.Collections.Generic

Partial Class LinkOtherSystemReports_Report_BZB_Redeem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' objDB and objCnn are shared by every handler on the page. The connection opened in Page_Load
    ''' is the one used by the combo loader, the report builder and the server-date lookup, and
    ''' Page_Unload closes it.
    ''' </summary>
    Dim objDB As New POSMySQL.POSControl.CDBUtil
    Dim objCnn As New MySqlConnection
    ''' <summary>
    ''' invc is the invariant culture, used only for the export file name. displayInvc is built from
    ''' the session language and formats every date shown in titles and in the creation stamp.
    ''' </summary>
    Dim invc As CultureInfo
    Dim displayInvc As CultureInfo
    Dim strCultureString As String
    Dim langID As Integer

    Private getProp As New BackOfficeClass.Configuration.CPreferences
    Private getInfo As New BackOfficeClass.Configuration.CCategory
    Private Util As New POSMySQL.POSControl.UtilityFunction
    Dim dtLangDefault As DataTable
    Dim dtLangData As DataTable
    ''' <summary>
    ''' This is the column read from the page language table for every translated label, and it
    ''' stays "Lang2" whatever langID is.
    ''' </summary>
    Dim strLangColumnName As String = "Lang2"
    Dim FormatObject As New POSMySQL.POSControl.FormatClass

    ''' <summary>
    ''' Runs on every request, postbacks included, so the connection, the cultures and both language
    ''' tables are rebuilt before any click handler reads them. The combos are filled only on the
    ''' first load, so the user's selections survive postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The page opens for an authenticated user whose session carries the BZBReport_Redeem
        ' flag, or for anyone when the ForTestData setting is "1"; otherwise the whole report area
        ' is hidden.
        If (User.Identity.IsAuthenticated = True And Session("BZBReport_Redeem")) Or ConfigurationManager.AppSettings.Item("ForTestData") = "1" Then
            Try
                ' In test mode a staff role of 1 is set, so the shop lookup and the report have a
                ' role to filter by.
                If ConfigurationManager.AppSettings.Item("ForTestData") = 1 Then
                    Session("StaffRole") = 1
                End If
                ' Defaults the language to 1 before langID reads it, so a fresh session still
                ' resolves a culture.
                If Session("LangID") Is Nothing Then Session("LangID") = 1

                objCnn = objDB.EstablishConnection

                langID = Session("LangID")

                strCultureString = POSDBSQLFront.POSUtilSQL.GetCultureStringFromLanguage(objDB, objCnn, langID)
                displayInvc = New CultureInfo(strCultureString)
                invc = CultureInfo.InvariantCulture

                'GetList of language data in one page into datatable object
                dtLangDefault = getProp.GetLangData(999, 2, -1, Request)
                ' Must run before SetTextInLabel, the combo loader and the click handlers, all of
                ' which read dtLangData.
                SetLanguageDataTable()

                If Not (Page.IsPostBack) Then
                    SetTextInLabel()
                    InitialDateCombo()
                    LoadBuzzeBeePromotionAndShopIntoCombo()
                    HeaderResult.InnerHtml = ""
                    CreateReportDate.InnerHtml = ""
                End If
            Catch ex As Exception
                ' Any failure during setup shows the full exception text in the error area.
                errorMsg.InnerHtml = ex.ToString
            End Try
        Else
            showPage.Visible = False
            errorMsg.InnerHtml = "Access Denied"
        End If
    End Sub

    ''' <summary>
    ''' Closes the shared connection at the end of every request, including denied requests where it
    ''' was never opened.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Fills the daily, monthly, range-start and range-end pickers from the default language table
    ''' in the display culture. The monthly picker has no day combo because the report handler
    ''' always starts a month on day 1.
    ''' </summary>
    Private Sub InitialDateCombo()
        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayDayCombo(cboDailDay, dtLangDefault, langID, strCultureString)
        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayMonthCombo(cboDailyMonth, dtLangDefault, langID, strCultureString)
        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayYearCombo(cboDailyYear, dtLangDefault, langID, strCultureString)

        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayMonthCombo(cboMonthlyMonth, dtLangDefault, langID, strCultureString)
        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayYearCombo(cboMonthlyYear, dtLangDefault, langID, strCultureString)

        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayDayCombo(cboRangeStartDay, dtLangDefault, langID, strCultureString)
        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayMonthCombo(cboRangeStartMonth, dtLangDefault, langID, strCultureString)
        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayYearCombo(cboRangeStartYear, dtLangDefault, langID, strCultureString)

        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayDayCombo(cboRangeEndDay, dtLangDefault, langID, strCultureString)
        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayMonthCombo(cboRangeEndMonth, dtLangDefault, langID, strCultureString)
        BackOfficeSettingSQL.BackOfficeSettingWebUtil.SetDisplayYearCombo(cboRangeEndYear, dtLangDefault, langID, strCultureString)
    End Sub

    ''' <summary>
    ''' Loads the texts for page ID 200 from Language01.xml under the application root. The last
    ''' argument is fixed at 1 rather than taken from the session language.
    ''' </summary>
    Private Sub SetLanguageDataTable()
        Dim strAppPath As String = Request.PhysicalApplicationPath
        Dim strFileName As String = "Language01.xml"
        Dim intPageID As Integer = 200

        If Session("LangID") Is Nothing Then Session("LangID") = 1
        dtLangData = POSBackOfficeReport.BackOfficeReport.GetLanguageDataTable(strAppPath, strFileName, intPageID, 1)
    End Sub

    ''' <summary>
    ''' Each label asks for a text ID and falls back to the given English string when no text is
    ''' found.
    ''' </summary>
    Private Sub SetTextInLabel()
        lblHeader.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 1, strLangColumnName, "Report BuzzeBees Redemption Code")
        cmdExportData.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 16, strLangColumnName, "Export To Excel")
        cmdDisplayReport.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 2, strLangColumnName, "Generate Report")
    End Sub

    ''' <summary>
    ''' The first promotion item always uses value 0, and so does the first shop item when there are
    ''' several shops; value 0 means "all", and the report handler expands it into the full ID list.
    ''' </summary>
    Private Sub LoadBuzzeBeePromotionAndShopIntoCombo()
        Dim tblBuzzeBeePromotion As DataTable = POSBackOfficeReport.ReportShareSQL.ListBuzzeBeePromotion(objDB, objCnn)
        Dim i As Integer
        Dim list As ListItem

        cboBuzzeBeePromotion.Items.Clear()
        list = New ListItem
        list.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 3, strLangColumnName, "--- All Promotion ---")
        list.Value = 0
        cboBuzzeBeePromotion.Items.Add(list)

        For i = 0 To tblBuzzeBeePromotion.Rows.Count - 1
            list = New ListItem
            list.Text = tblBuzzeBeePromotion.Rows(i).Item("VoucherTypeName")
            list.Value = tblBuzzeBeePromotion.Rows(i).Item("VoucherTypeID")
            cboBuzzeBeePromotion.Items.Add(list)
        Next
        cboBuzzeBeePromotion.SelectedIndex = 0

        cboShop.Items.Clear()
        Dim tblShop As DataTable = getInfo.GetProductLevelAccess(-999, Session("StaffRole"), objCnn)

        ' With no accessible shop the report button is disabled, so no report can be requested.
        If tblShop.Rows.Count > 0 Then
            If tblShop.Rows.Count > 1 Then
                list = New ListItem
                list.Text = "---- All Shop ----"
                list.Value = 0
                cboShop.Items.Add(list)
            End If

            For i = 0 To tblShop.Rows.Count - 1
                list = New ListItem
                list.Text = tblShop.Rows(i).Item("ProductLevelName")
                list.Value = tblShop.Rows(i).Item("ProductLevelID")
                cboShop.Items.Add(list)
            Next
            ' With several shops the first real shop (index 1) is preselected rather than "All
            ' Shop". With a single shop there is no "all" item, so index 0 is that shop.
            If tblShop.Rows.Count > 1 Then
                cboShop.SelectedIndex = 1
            Else
                cboShop.SelectedIndex = 0
            End If
            cmdDisplayReport.Enabled = True
        Else
            cmdDisplayReport.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the date range, shop list and promotion list, renders the report HTML, stamps the
    ''' creation time, and caches the whole block in Session("ReportResult") for the Excel export.
    ''' </summary>
    Protected Sub cmdDisplayReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDisplayReport.Click
        ' Cleared first, so an export after a failed validation does not resend the previous
        ' report.
        Session("ReportResult") = ""
        Dim dtServerDate As Date
        Dim strLang As String
        Dim dtFromDate, dtToDate As Date
        Dim strShopIdList As String
        Dim strVoucherTypeIDList As String
        Dim i As Integer
        Dim strTitle As String = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 4, strLangColumnName, "Report BuzzeBees Redemption Code ของ")
        Dim ObjReport As POSBackOfficeReport.BackOfficeReport
        Dim strAppPath As String

        If cboShop.SelectedValue = 0 Then
            strTitle = strTitle & " All Shop "
        Else
            strTitle = strTitle & " " & cboShop.SelectedItem.Text & " "
        End If

        ' Dates in the query string take priority over the option buttons, and in that case the
        ' end date is used as given, with no extra day added.
        If Not (Request.QueryString("fromDate") Is Nothing) And Not (Request.QueryString("todate") Is Nothing) Then
            dtFromDate = Request.QueryString("fromdate")
            dtToDate = Request.QueryString("toDate")
            strTitle = strTitle & "(" & dtFromDate.ToString("dd MMMM yyyy", displayInvc) & "-" & dtToDate.ToString("dd MMMM yyyy", displayInvc) & ")"
            'link from welcome page
        ElseIf optDaily.Checked Then
            Try
                ' Building an impossible date such as 31 February throws, and the handler then
                ' shows a message and stops before any query runs.
                dtFromDate = New Date(cboDailyYear.SelectedValue, cboDailyMonth.SelectedValue, cboDailDay.SelectedValue)
            Catch ex As Exception
                cboDailDay.Focus()
                errorMsg.InnerHtml = "Invalid Select Date"
                Exit Sub
            End Try
            strTitle = strTitle & "(" & dtFromDate.ToString("dd MMMM yyyy", displayInvc) & ")"
            ' The end bound is the next midnight, so a daily report for 5 March covers 5 March
            ' 00:00 up to 6 March 00:00.
            dtToDate = dtFromDate.AddDays(1)
        ElseIf optMonthly.Checked Then
            Try
                dtFromDate = New Date(cboMonthlyYear.SelectedValue, cboMonthlyMonth.SelectedValue, 1)
            Catch ex As Exception
                cboMonthlyMonth.Focus()
                errorMsg.InnerHtml = "Invalid Select Date"
                Exit Sub
            End Try
            ' For example, March gives 1 March up to 1 April of the same year.
            dtToDate = dtFromDate.AddMonths(1)
            strTitle = strTitle & "(" & dtFromDate.ToString("MMMM yyyy", displayInvc) & ")"
        Else
            Try
                dtFromDate = New Date(cboRangeStartYear.SelectedValue, cboRangeStartMonth.SelectedValue, cboRangeStartDay.SelectedValue)
            Catch ex As Exception
                cboRangeStartDay.Focus()
                errorMsg.InnerHtml = "Invalid Select Date"
                Exit Sub
            End Try
            Try
                dtToDate = New Date(cboRangeEndYear.SelectedValue, cboRangeEndMonth.SelectedValue, cboRangeEndDay.SelectedValue)
            Catch ex As Exception
                cboRangeEndDay.Focus()
                errorMsg.InnerHtml = "Invalid Select Date"
                Exit Sub
            End Try
            strTitle = strTitle & "(" & dtFromDate.ToString("dd MMMM yyyy", displayInvc) & "-" & dtToDate.ToString("dd MMMM yyyy", displayInvc) & ")"
            ' One day is added after the title is built. A range of 1–3 March is shown with those
            ' dates but queried up to 4 March 00:00, so the whole end day is included.
            dtToDate = dtToDate.AddDays(1)
        End If

        ' A shopId query string overrides the combo and is normalised by TryGetIdList, and a
        ' malformed list stops the report.
        If Not (Request.QueryString("shopId") Is Nothing) Then
            If Not TryGetIdList(Request.QueryString("shopid"), strShopIdList) Then
                errorMsg.InnerHtml = "Invalid Select Shop"
                Exit Sub
            End If
        ElseIf cboShop.SelectedValue = 0 Then 'All shop
            ' For "All Shop", every item after the first is joined; shops 3 and 7 give "3, 7, ",
            ' which is trimmed to "3, 7". If no item follows, "-1" is used so the list is never
            ' empty.
            strShopIdList = ""
            For i = 1 To cboShop.Items.Count - 1
                strShopIdList = strShopIdList & cboShop.Items.Item(i).Value & ", "
            Next
            If strShopIdList = "" Then
                strShopIdList = "-1"
            Else
                strShopIdList = Mid(strShopIdList, 1, Len(strShopIdList) - 2)
            End If
        Else
            strShopIdList = cboShop.SelectedValue
        End If

        ' Promotions follow the same order as shops: the query string first, then "all" expanded
        ' from the combo items after index 0, then the single selection.
        If Not (Request.QueryString("voucherTypeID") Is Nothing) Then
            If Not TryGetIdList(Request.QueryString("voucherTypeID"), strVoucherTypeIDList) Then
                errorMsg.InnerHtml = "Invalid Select Promotion"
                Exit Sub
            End If
        ElseIf cboBuzzeBeePromotion.SelectedValue = 0 Then 'All promotion
            strVoucherTypeIDList = ""
            For i = 1 To cboBuzzeBeePromotion.Items.Count - 1
                strVoucherTypeIDList = strVoucherTypeIDList & cboBuzzeBeePromotion.Items.Item(i).Value & ", "
            Next
            If strVoucherTypeIDList = "" Then
                strVoucherTypeIDList = "-1"
            Else
                strVoucherTypeIDList = Mid(strVoucherTypeIDList, 1, Len(strVoucherTypeIDList) - 2)
            End If
        Else
            strVoucherTypeIDList = cboBuzzeBeePromotion.SelectedValue
        End If

        HeaderResult.InnerHtml = strTitle

        ObjReport = New POSBackOfficeReport.BackOfficeReport
        strAppPath = Util.GetLangPath(Request.PhysicalApplicationPath)
        ' The report method returns ready-made HTML built from the dates, the two ID lists, the
        ' language, the staff role and the two background colours.
        ResultData.InnerHtml = ObjReport.BuzzeBee_RedeemReport(objCnn, BackOfficeSettingSQL.BackOfficeSettingWebUtil.GrayBGColor(), BackOfficeSettingSQL.BackOfficeSettingWebUtil.AdminBGColor(), Session("LangID"), dtFromDate, dtToDate, strShopIdList, strVoucherTypeIDList, strAppPath, Session("StaffRole"))

        strLang = "lang" & Session("LangID").ToString

        ' The creation stamp uses the database server's clock, prefixed by the text in row 2 of
        ' the default language table under the current language column, e.g. "lang1".
        dtServerDate = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(objDB, objCnn)
        CreateReportDate.InnerHtml = dtLangDefault.Rows(2).Item(strLang) & " " & dtServerDate.ToString(FormatObject.FullDateTimeFormat, displayInvc)
        ' Header, stamp and result are wrapped in one table, so the export reproduces the
        ' on-screen layout.
        Session("ReportResult") = "<table><tr><td align=""center"">" & HeaderResult.InnerHtml & "</td></tr><tr><td align=""right"">" & CreateReportDate.InnerHtml & "</td></tr><tr><td>" & ResultData.InnerHtml & "</td></tr></table>"
    End Sub

    ''' <summary>
    ''' Splits a comma list, trims each part and parses it as a signed whole number in the invariant
    ''' culture. Any part that fails, including the empty part in "1,,2", rejects the whole list. On
    ''' success the numbers are rejoined with ", ", so " 05,-3" becomes "5, -3".
    ''' </summary>
    Private Function TryGetIdList(ByVal strValue As String, ByRef strIdList As String) As Boolean
        Dim ids As New List(Of String)
        Dim lngID As Long
        For Each strPart As String In strValue.Split(","c)
            If Not Long.TryParse(strPart.Trim(), NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, lngID) Then Return False
            ids.Add(lngID.ToString(CultureInfo.InvariantCulture))
        Next
        strIdList = String.Join(", ", ids.ToArray())
        Return True
    End Function

    ''' <summary>
    ''' Exports whatever the last report run cached in the session. The file name is
    ''' "BuzzeBees_Redeem" followed by the current local time as yyyyMMdd_HHmmss and ".xls".
    ''' </summary>
    Protected Sub cmdExportData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExportData.Click
        Dim strExportFile As String = "BuzzeBees_Redeem" & Date.Now.ToString("yyyyMMdd_HHmmss", invc) & ".xls"
        Dim strStyleSheet As String
        ' The stylesheet path is built by upper-casing the page's folder, removing
        ' "LINKOTHERSYSTEMREPORTS" from it, and appending StyleSheet\admin.css.
        strStyleSheet = Replace(UCase(System.IO.Path.GetDirectoryName(Request.ServerVariables("PATH_TRANSLATED"))), UCase("LinkOtherSystemReports"), "") & "StyleSheet\admin.css"
        Dim strReportCharSet As String = BackOfficeSettingSQL.BackOfficeSettingWebUtil.GetExportCharSetWhenExportToExcel
        Util.ExportData(Session("ReportResult"), strExportFile, strStyleSheet, strReportCharSet, -1)

    End Sub


End Class
