Namespace POSBackOfficeReport
    Public Class ReportShareSQL
        Public Shared Function ListBuzzeBeePromotion(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
            Dim dtResult As New DataTable
            ' Lists only voucher types flagged IsBuzzeBee = 1, ordered by ID. A type flagged 0,
            ' such as the cash voucher in the tests, never appears.
            Call New MySqlDataAdapter("SELECT VoucherTypeID, VoucherTypeName FROM VoucherType WHERE IsBuzzeBee = 1 ORDER BY VoucherTypeID", objCnn).Fill(dtResult)
            Return dtResult
        End Function
    End Class
End Namespace
