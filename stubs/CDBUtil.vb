' Stand-in for the maker's POSMySQL library, which no registry serves: only the members that
' ClsWebInventory calls, doing their work through MySql.Data on the caller's open connection.
Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl
    Public Class CDBUtil

        ''' <summary>
        ''' Runs the query on objCnn and returns its rows.
        ''' </summary>
        Public Function List(ByVal sql As String, ByVal objCnn As MySqlConnection) As DataTable
            Dim dt As New DataTable
            Using adapter As New MySqlDataAdapter(sql, objCnn)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Runs one statement, or several separated by ';', on objCnn.
        ''' </summary>
        Public Sub sqlExecute(ByVal sql As String, ByVal objCnn As MySqlConnection)
            Using cmd As New MySqlCommand(sql, objCnn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class
End Namespace
