Namespace POSDBSQLFront
    Public Class POSUtilSQL
        Public Shared Function GetCultureStringFromLanguage(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer) As String
            Dim objCmd As New MySqlCommand("SELECT CultureString FROM Languages WHERE LangID = @LangID", objCnn)
            objCmd.Parameters.AddWithValue("@LangID", langID)
            ' ExecuteScalar returns the first column of the first row, or Nothing when no language
            ' has that ID.
            Return objCmd.ExecuteScalar()
        End Function

        Public Shared Function GetServerCurrentDateTime(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As Date
            ' NOW() reads the database server's clock, not the web server's. The connection must
            ' already be open.
            Return New MySqlCommand("SELECT NOW()", objCnn).ExecuteScalar()
        End Function
    End Class
End Namespace
