Imports MySql.Data.MySqlClient

''' <summary>
''' The library's example: opens the database that the INVENTORY_DB_* settings name and calls a few
''' jobs as a web page would, printing what the database holds.
''' </summary>
Module Program

    ''' <summary>
    ''' Setting treats an unset variable and one set to the empty string alike. Both fall back to
    ''' defaultValue, so with no INVENTORY_DB_* variables the example connects to a local server as
    ''' inventory/inventory.
    ''' </summary>
    Function Setting(name As String, defaultValue As String) As String
        Dim value As String = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(value), defaultValue, value)
    End Function

    Sub Main()
        Dim objDB As New POSMySQL.POSControl.CDBUtil
        Dim message As String = ""
        ' The Using block closes the connection when Main leaves it, even when one of the calls
        ' throws.
        Using objCnn As New MySqlConnection(String.Format("Server={0};Port={1};Database={2};Uid={3};Pwd={4};SslMode=None", _
                Setting("INVENTORY_DB_SERVER", "127.0.0.1"), Setting("INVENTORY_DB_PORT", "3306"), Setting("INVENTORY_DB_NAME", "inventory"), _
                Setting("INVENTORY_DB_USER", "inventory"), Setting("INVENTORY_DB_PASSWORD", "inventory")))
            objCnn.Open()

            Dim companyData As Company_Data = Nothing
            ' CompanyInfo reports failure through its Boolean result and the text in message. The
            ' tests show that an ID matching no row still returns True with a fresh record, so
            ' CompanyName can be Nothing here, which is why "(none)" is printed.
            If Company.CompanyInfo(objDB, objCnn, 1, 1, companyData, message) Then
                Console.WriteLine("Company 1: " & If(companyData.CompanyName, "(none)"))
            Else
                Console.WriteLine("Company 1: " & message)
            End If

            Dim staffList As List(Of Staff_Data) = Nothing
            ' ListStaffInfo fills staffList through its ByRef argument, and message is reused from
            ' the company call.
            Staffs.ListStaffInfo(objDB, objCnn, staffList, message)
            Console.WriteLine("Staff: " & staffList.Count)
            For Each staff As Staff_Data In staffList
                Console.WriteLine("  " & staff.StaffCode & " " & staff.StaffFirstName & " " & staff.StaffLastName)
            Next

            Dim inventories As List(Of Shop_Data) = Nothing
            ' InventoryDefault fills inventories the same way, and the loop below marks each entry
            ' whose IsDefault is True.
            Shops.InventoryDefault(objDB, objCnn, inventories, message)
            Console.WriteLine("Inventories: " & inventories.Count)
            For Each inventory As Shop_Data In inventories
                Console.WriteLine("  " & inventory.ProductLevelCode & " " & inventory.ProductLevelName & If(inventory.IsDefault, " (default)", ""))
            Next

            ' Each status item is printed as its Value, a space and its Text, and the items are
            ' joined with ", " onto one line.
            Console.WriteLine("Document status: " & String.Join(", ", Documents.Status(1).Select(Function(item) item.Value & " " & item.Text)))
        End Using
    End Sub

End Module
