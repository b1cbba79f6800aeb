Namespace BackOfficeClass.Configuration
    ''' <summary>
    ''' Reads shop access from the StaffRoleAccessProductLevel link table. The caller supplies the
    ''' connection and keeps ownership of it.
    ''' </summary>
    Public Class CCategory
        'Shops (product levels) that the staff role may see
        Public Function GetProductLevelAccess(ByVal intProductLevelID As Integer, ByVal intStaffRoleID As Integer, ByVal objCnn As MySqlConnection) As DataTable
            ' The inner join keeps only the levels linked to the role, so a role with no links
            ' yields an empty table. Rows are sorted by level ID.
            Dim objCmd As New MySqlCommand("SELECT p.ProductLevelID, p.ProductLevelName FROM ProductLevel p " &
                "INNER JOIN StaffRoleAccessProductLevel a ON a.ProductLevelID = p.ProductLevelID " &
                "WHERE a.StaffRoleID = @StaffRoleID ORDER BY p.ProductLevelID", objCnn)
            objCmd.Parameters.AddWithValue("@StaffRoleID", intStaffRoleID)
            Dim dtResult As New DataTable
            Call New MySqlDataAdapter(objCmd).Fill(dtResult)
            Return dtResult
        End Function
    End Class
End Namespace
