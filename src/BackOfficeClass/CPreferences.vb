Namespace BackOfficeClass.Configuration
    Public Class CPreferences
        'Texts of one page from Language<file number>.xml in the application's folder
        Public Function GetLangData(ByVal intPageID As Integer, ByVal intFileNo As Integer, ByVal intOption As Integer, ByVal objRequest As HttpRequest) As DataTable
            Return POSBackOfficeReport.BackOfficeReport.GetLanguageDataTable(objRequest.PhysicalApplicationPath, "Language" & intFileNo.ToString("00") & ".xml", intPageID, 1)
        End Function
    End Class
End Namespace
