<%@ Page Language="VB" AutoEventWireup="false" Inherits="LinkOtherSystemReports_Report_BZB_Redeem" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Report BuzzeBees Redemption Code</title>
    <link href="../StyleSheet/admin.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <div id="showPage" runat="server">
    <form id="form1" runat="server">
        <h3><asp:Label ID="lblHeader" runat="server" /></h3>
        <table id="tbCondition" runat="server" class="text">
            <tr>
                <td colspan="2"><asp:DropDownList ID="cboShop" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:RadioButton ID="optDaily" runat="server" GroupName="ReportType" Checked="true" Text="Daily" /></td>
                <td>
                    <asp:DropDownList ID="cboDailDay" runat="server" />
                    <asp:DropDownList ID="cboDailyMonth" runat="server" />
                    <asp:DropDownList ID="cboDailyYear" runat="server" />
                </td>
                <td><asp:DropDownList ID="cboBuzzeBeePromotion" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:RadioButton ID="optMonthly" runat="server" GroupName="ReportType" Text="Monthly" /></td>
                <td>
                    <asp:DropDownList ID="cboMonthlyMonth" runat="server" />
                    <asp:DropDownList ID="cboMonthlyYear" runat="server" />
                </td>
                <td><asp:Button ID="cmdDisplayReport" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:RadioButton ID="optDateRange" runat="server" GroupName="ReportType" Text="Date Range" /></td>
                <td colspan="2">
                    <asp:DropDownList ID="cboRangeStartDay" runat="server" />
                    <asp:DropDownList ID="cboRangeStartMonth" runat="server" />
                    <asp:DropDownList ID="cboRangeStartYear" runat="server" />
                    -
                    <asp:DropDownList ID="cboRangeEndDay" runat="server" />
                    <asp:DropDownList ID="cboRangeEndMonth" runat="server" />
                    <asp:DropDownList ID="cboRangeEndYear" runat="server" />
                </td>
            </tr>
        </table>
        <div id="HeaderResult" runat="server" class="header"></div>
        <div id="CreateReportDate" runat="server" class="text"></div>
        <asp:LinkButton ID="cmdExportData" runat="server" />
        <div id="ResultData" runat="server"></div>
    </form>
    </div>
    <div id="errorMsg" runat="server" class="error"></div>
</body>
</html>
