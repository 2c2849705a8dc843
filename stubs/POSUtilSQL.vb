' Stand-in for the maker's POSDBSQLFront library, which no registry serves: only the member that
' ClsWebInventory calls, asking the server through MySql.Data.
Imports MySql.Data.MySqlClient

Namespace POSDBSQLFront
    Public Class POSUtilSQL

        ''' <summary>
        ''' True when tableName in the connection's database has a column fieldName.
        ''' </summary>
        Public Shared Function IsFieldNameExist(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                ByVal tableName As String, ByVal fieldName As String) As Boolean
            Using cmd As New MySqlCommand("SELECT COUNT(*) FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE()" & _
                                          " AND TABLE_NAME = @tableName AND COLUMN_NAME = @fieldName", objCnn)
                cmd.Parameters.AddWithValue("@tableName", tableName)
                cmd.Parameters.AddWithValue("@fieldName", fieldName)
                Return CLng(cmd.ExecuteScalar()) > 0
            End Using
        End Function

    End Class
End Namespace
