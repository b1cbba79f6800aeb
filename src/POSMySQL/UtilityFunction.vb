Namespace POSMySQL.POSControl
    Public Class UtilityFunction
        'Language files are kept in the application's folder
        Public Function GetLangPath(ByVal strAppPath As String) As String
            Return strAppPath
        End Function

        Public Sub ExportData(ByVal strData As String, ByVal strFileName As String, ByVal strStyleSheet As String, ByVal strCharSet As String, ByVal intOption As Integer)
            Dim objResponse As HttpResponse = HttpContext.Current.Response
            Dim strStyle As String = ""
            ' A missing style sheet file simply leaves the export unstyled.
            If File.Exists(strStyleSheet) Then strStyle = "<style type=""text/css"">" & File.ReadAllText(strStyleSheet) & "</style>"

            ' Clear drops the page markup already buffered, so only the report goes out.
            objResponse.Clear()
            objResponse.ContentType = "application/vnd.ms-excel"
            objResponse.Charset = strCharSet
            ' GetEncoding throws for a charset name it does not know.
            objResponse.ContentEncoding = Encoding.GetEncoding(strCharSet)
            objResponse.AddHeader("Content-Disposition", "attachment; filename=" & strFileName)
            ' The meta tag repeats the charset so the spreadsheet program decodes the HTML the
            ' same way as the header says.
            objResponse.Write("<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=" & strCharSet & """ />" & strStyle & "</head><body>" & strData & "</body></html>")
            ' End stops the request here, so no page markup follows the file.
            objResponse.End()
        End Sub
    End Class
End Namespace
