Imports MySql.Data.MySqlClient
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens the database that the INVENTORY_DB_* settings name (services.sh makes it) and runs the
''' test's own statements on it, as a web page would hand the library a connection and a CDBUtil.
''' </summary>
Friend Module Db
    Friend ReadOnly Util As New POSMySQL.POSControl.CDBUtil

    Friend Function Setting(name As String, defaultValue As String) As String
        Dim value As String = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(value), defaultValue, value)
    End Function

    ''' <summary>
    ''' Opens a connection, empties the tables named and runs the statements given.
    ''' </summary>
    Friend Function Open(tables As String, ParamArray statements As String()) As MySqlConnection
        Dim cnn As New MySqlConnection(String.Format("Server={0};Port={1};Database={2};Uid={3};Pwd={4};SslMode=None", _
            Setting("INVENTORY_DB_SERVER", "127.0.0.1"), Setting("INVENTORY_DB_PORT", "3306"), Setting("INVENTORY_DB_NAME", "inventory"), _
            Setting("INVENTORY_DB_USER", "inventory"), Setting("INVENTORY_DB_PASSWORD", "inventory")))
        cnn.Open()
        For Each table As String In tables.Split(","c)
            If table.Trim() <> "" Then Util.sqlExecute("DELETE FROM " & table.Trim(), cnn)
        Next
        For Each statement As String In statements
            Util.sqlExecute(statement, cnn)
        Next
        Return cnn
    End Function

    ''' <summary>
    ''' The first column of the query's rows, as integers.
    ''' </summary>
    Friend Function Column(cnn As MySqlConnection, sql As String) As Integer()
        Return Util.List(sql, cnn).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray()
    End Function
End Module
