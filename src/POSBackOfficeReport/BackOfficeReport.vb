Namespace POSBackOfficeReport
    Public Class BackOfficeReport
        'Rows of one page of a language file, in the file's order
        Public Shared Function GetLanguageDataTable(ByVal strPath As String, ByVal strFileName As String, ByVal intPageID As Integer, ByVal intOption As Integer) As DataTable
            Dim dsLang As New DataSet
            ' ReadXml infers the schema, so every column is text and the filter below quotes the
            ' number, e.g. PageID = '200'.
            dsLang.ReadXml(Path.Combine(strPath, strFileName))
            ' An empty sort keeps file order, and ToTable copies the matching rows into a
            ' standalone table.
            Return New DataView(dsLang.Tables(0), "PageID = '" & intPageID & "'", "", DataViewRowState.CurrentRows).ToTable()
        End Function

        Public Shared Function GetLanguageText(ByVal dtLang As DataTable, ByVal intTextID As Integer, ByVal strColumnName As String, ByVal strDefault As String) As String
            Dim drText() As DataRow = dtLang.Select("TextID = '" & intTextID & "'")
            ' Falls back to strDefault when the text ID is absent, when the file has no column for
            ' that language, or when the cell is empty.
            If drText.Length = 0 OrElse Not dtLang.Columns.Contains(strColumnName) OrElse drText(0).IsNull(strColumnName) Then Return strDefault
            Return drText(0).Item(strColumnName)
        End Function

        Public Function BuzzeBee_RedeemReport(ByVal objCnn As MySqlConnection, ByVal strGrayColor As String, ByVal strAdminColor As String, ByVal langID As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal strShopIDList As String, ByVal strVoucherTypeIDList As String, ByVal strLangPath As String, ByVal intStaffRoleID As Integer) As String
            Dim dtLang As DataTable = GetLanguageDataTable(strLangPath, "Language01.xml", 200, 1)
            ' Language columns are named Lang plus the ID, e.g. langID 1 reads column Lang1.
            Dim strLang As String = "Lang" & langID
            ' The join to StaffRoleAccessProductLevel drops shops the role may not see, even if
            ' they are listed. The date window includes FromDate and excludes ToDate, so a single
            ' day needs ToDate at the next midnight. That keeps 23:59:59 and drops 00:00:00 of the
            ' next day.
            Dim objCmd As New MySqlCommand("SELECT r.RedeemDateTime, p.ProductLevelName, v.VoucherTypeName, r.RedeemCode, r.ReceiptNumber FROM BuzzeBeeRedeem r " &
                "INNER JOIN ProductLevel p ON p.ProductLevelID = r.ShopID " &
                "INNER JOIN StaffRoleAccessProductLevel a ON a.ProductLevelID = r.ShopID AND a.StaffRoleID = @StaffRoleID " &
                "INNER JOIN VoucherType v ON v.VoucherTypeID = r.VoucherTypeID " &
                "WHERE r.RedeemDateTime >= @FromDate AND r.RedeemDateTime < @ToDate " &
                "AND FIND_IN_SET(r.ShopID, @ShopIDList) > 0 AND FIND_IN_SET(r.VoucherTypeID, @VoucherTypeIDList) > 0 " &
                "ORDER BY r.RedeemDateTime, r.RedeemID", objCnn)
            objCmd.Parameters.AddWithValue("@StaffRoleID", intStaffRoleID)
            objCmd.Parameters.AddWithValue("@FromDate", dtFromDate)
            objCmd.Parameters.AddWithValue("@ToDate", dtToDate)
            ' FIND_IN_SET matches exact comma-separated items, so spaces are stripped; otherwise
            ' '1, 2' would hold ' 2' and never match shop 2.
            objCmd.Parameters.AddWithValue("@ShopIDList", strShopIDList.Replace(" ", ""))
            objCmd.Parameters.AddWithValue("@VoucherTypeIDList", strVoucherTypeIDList.Replace(" ", ""))
            Dim dtData As New DataTable
            Call New MySqlDataAdapter(objCmd).Fill(dtData)

            Dim sbResult As New StringBuilder("<table class=""text"" border=""1"" cellpadding=""3"" cellspacing=""0"" width=""100%"">")
            sbResult.Append("<tr bgcolor=""" & strAdminColor & """>")
            Dim strDefaultTitle() As String = {"No.", "Date Time", "Shop", "Promotion", "Redemption Code", "Receipt No."}
            For i As Integer = 0 To strDefaultTitle.Length - 1
                ' Header texts use IDs 5 to 10 in column order, e.g. i = 0 reads ID 5 for No. and
                ' i = 5 reads ID 10 for Receipt No.
                sbResult.Append("<th>" & GetLanguageText(dtLang, 5 + i, strLang, strDefaultTitle(i)) & "</th>")
            Next
            sbResult.Append("</tr>")
            For i As Integer = 0 To dtData.Rows.Count - 1
                Dim drData As DataRow = dtData.Rows(i)
                ' Odd indexes, meaning the second, fourth and later even-numbered rows, get the
                ' gray background.
                sbResult.Append(If(i Mod 2 = 1, "<tr bgcolor=""" & strGrayColor & """>", "<tr>"))
                sbResult.Append("<td align=""center"">" & (i + 1) & "</td>")
                ' Invariant culture gives a fixed form such as 15/03/2025 10:00:00 whatever the
                ' page language.
                sbResult.Append("<td>" & CDate(drData("RedeemDateTime")).ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "</td>")
                For Each strColumn As String In {"ProductLevelName", "VoucherTypeName", "RedeemCode", "ReceiptNumber"}
                    ' Data values are HTML-encoded; the header and total texts from the language
                    ' file are not.
                    sbResult.Append("<td>" & HttpUtility.HtmlEncode(drData(strColumn).ToString()) & "</td>")
                Next
                sbResult.Append("</tr>")
            Next
            ' The label spans the first five columns and the count fills the sixth. With no rows,
            ' the table holds only the header and a total of 0.
            sbResult.Append("<tr bgcolor=""" & strAdminColor & """><td colspan=""5"" align=""right"">" & GetLanguageText(dtLang, 11, strLang, "Total") &
                "</td><td align=""right"">" & dtData.Rows.Count & "</td></tr></table>")
            Return sbResult.ToString()
        End Function
    End Class
End Namespace
