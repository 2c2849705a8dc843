' Stand-in for the maker's pRoMiSeUtil library, which no registry serves: only the member that
' ClsWebInventory calls, handing the work on to MySql.Data.
Imports MySql.Data.MySqlClient

Namespace pRoMiSeUtil
    Public Class pRoMiSeUtil

        ''' <summary>
        ''' Makes text safe to stand inside a '...' MySQL string literal.
        ''' </summary>
        Public Shared Function ReplaceSuitableStringForSQL(ByVal text As String) As String
            Return MySqlHelper.EscapeString(text)
        End Function

    End Class
End Namespace
