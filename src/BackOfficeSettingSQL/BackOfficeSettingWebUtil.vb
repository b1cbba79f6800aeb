Namespace BackOfficeSettingSQL
    Public Class BackOfficeSettingWebUtil
        ''' <summary>
        ''' Always lists 1 to 31 whatever the month, so a day such as 31 February can be picked, and
        ''' whatever reads the combos must check the date.
        ''' </summary>
        Public Shared Sub SetDisplayDayCombo(ByVal cboDay As DropDownList, ByVal dtLang As DataTable, ByVal langID As Integer, ByVal strCultureString As String)
            cboDay.Items.Clear()
            For i As Integer = 1 To 31
                cboDay.Items.Add(New ListItem(i.ToString(), i.ToString()))
            Next
            ' Today's day always exists among 1 to 31, so this selection always finds its item.
            cboDay.SelectedValue = Date.Today.Day.ToString()
        End Sub

        Public Shared Sub SetDisplayMonthCombo(ByVal cboMonth As DropDownList, ByVal dtLang As DataTable, ByVal langID As Integer, ByVal strCultureString As String)
            ' Month names come from the given culture, while item values stay 1 to 12.
            Dim displayInvc As New CultureInfo(strCultureString)
            cboMonth.Items.Clear()
            For i As Integer = 1 To 12
                cboMonth.Items.Add(New ListItem(displayInvc.DateTimeFormat.GetMonthName(i), i.ToString()))
            Next
            cboMonth.SelectedValue = Date.Today.Month.ToString()
        End Sub

        Public Shared Sub SetDisplayYearCombo(ByVal cboYear As DropDownList, ByVal dtLang As DataTable, ByVal langID As Integer, ByVal strCultureString As String)
            Dim displayInvc As New CultureInfo(strCultureString)
            cboYear.Items.Clear()
            ' Six years in all, e.g. 2020 to 2025 when today is in 2025, so the current year is
            ' always there for the selection below.
            For i As Integer = Date.Today.Year - 5 To Date.Today.Year
                ' The text uses the culture's calendar, so it can differ from the Gregorian year
                ' kept as the value.
                cboYear.Items.Add(New ListItem(New Date(i, 1, 1).ToString("yyyy", displayInvc), i.ToString()))
            Next
            cboYear.SelectedValue = Date.Today.Year.ToString()
        End Sub

        Public Shared Function GrayBGColor() As String
            Return "#EEEEEE"
        End Function

        Public Shared Function AdminBGColor() As String
            Return "#B0C4DE"
        End Function

        ''' <summary>
        ''' The export writes its content type and meta tag with this charset; the tests expect
        ''' utf-8.
        ''' </summary>
        Public Shared Function GetExportCharSetWhenExportToExcel() As String
            Return "UTF-8"
        End Function
    End Class
End Namespace
