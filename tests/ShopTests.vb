Imports Xunit

Public Class ShopTests

    ''' <summary>
    ''' Reduces a result to its ProductLevelID values, so order and membership are compared in one
    ''' assertion.
    ''' </summary>
    Private Shared Function Ids(shops As List(Of Shop_Data)) As Integer()
        Return shops.Select(Function(s) s.ProductLevelID).ToArray()
    End Function

    <Fact>
    Public Sub InventoryViewListsAllOwnAndDestinationViews()
        Using cnn = Db.Open("inventoryview,staffroleaccessinventory",
            "INSERT INTO inventoryview VALUES (1,'Head Office',1),(2,'Branch A',1),(3,'Branch B',1),(2,'Branch A',2)",
            "INSERT INTO staffroleaccessinventory VALUES (7,1),(7,2)")
            ' Rows with 1 in the third column come back sorted by name (Branch A, Branch B, Head
            ' Office). Asking with 2 returns only the row that has 2 there.
            Assert.Equal(New Integer() {2, 3, 1}, Ids(Shops.GetInventoryView(Db.Util, cnn, 1)))
            Assert.Equal("Branch A", Shops.GetInventoryView(Db.Util, cnn, 2).Single().ProductLevelName)
            ' Adding role 7 keeps only the inventories staffroleaccessinventory lists for that
            ' role, 1 and 2, still sorted by name.
            Assert.Equal(New Integer() {2, 1}, Ids(Shops.GetInventoryView(Db.Util, cnn, 1, 7)))
            ' The destination list leaves out inventory 1, and with role 7 it shrinks to inventory
            ' 2.
            Assert.Equal(New Integer() {2, 3}, Ids(Shops.GetToInventoryView(Db.Util, cnn, 1)))
            Assert.Equal(New Integer() {2}, Ids(Shops.GetToInventoryView(Db.Util, cnn, 1, 7)))
        End Using
    End Sub

    ''' <summary>
    ''' Groups 10 (MasterShop 1) and 11 (MasterShop 2); inventories 2 and 3 link to 1, 4 to 2 and 5 to none.
    ''' </summary>
    Private Shared Function OpenStockInventories() As MySql.Data.MySqlClient.MySqlConnection
        Return Db.Open("ProductLevel,staffroleviewinventory,inventoryview",
            "INSERT INTO ProductLevel (ProductLevelID,ProductLevelName,IsInv,MasterShop,MasterShopLink) VALUES " &
            "(10,'North',0,1,0),(11,'South',0,2,0),(2,'Chiang Mai',1,0,1),(3,'Lampang',1,0,1),(4,'Phuket',1,0,2),(5,'Hat Yai',1,0,0)",
            "INSERT INTO staffroleviewinventory VALUES (7,2,1),(7,3,1),(7,4,1),(7,5,1),(8,2,1)",
            "INSERT INTO inventoryview VALUES (2,'Chiang Mai',1),(3,'Lampang',1),(4,'Phuket',1),(5,'Hat Yai',1)")
    End Function

    <Fact>
    Public Sub InventoriesForStockByRoleAndMasterShop()
        Using cnn = OpenStockInventories()
            ' Role 7 sees every inventory, ordered by name: Chiang Mai, Hat Yai, Lampang, Phuket.
            Assert.Equal(New Integer() {2, 5, 3, 4}, Ids(Shops.GetInventoryViewForStock(Db.Util, cnn, 7)))
            Assert.Equal(New Integer() {2, 10, 11}, Ids(Shops.GetInventoryGroupFromMasterShopForStock(Db.Util, cnn, 7)))
            ' The id text "10" names a group. Its MasterShop 1 selects the inventories whose
            ' MasterShopLink is 1, which are Chiang Mai and Lampang.
            Assert.Equal(New Integer() {2, 3}, Ids(Shops.GetInventoryFromMasterShopForStock(Db.Util, cnn, 7, "10")))
        End Using
    End Sub

    <Fact>
    Public Sub StockListsIgnoreUnsafeOrderingAndIdListsWithoutNumbers()
        Using cnn = OpenStockInventories()
            ' A plain column with DESC is honoured and reverses the name order.
            Assert.Equal(New Integer() {4, 3, 5, 2}, Ids(Shops.GetInventoryViewForStock(Db.Util, cnn, 7, "b.inventoryname DESC")))
            ' Order text holding a second statement is not applied, and the default name order
            ' comes back.
            Assert.Equal(New Integer() {2, 5, 3, 4}, Ids(Shops.GetInventoryViewForStock(Db.Util, cnn, 7, "inventoryid DESC; SELECT 'x'")))
            ' An id list with no numbers does not filter. All four inventories return, in the
            ' order Hat Yai, Chiang Mai, Lampang, Phuket.
            Assert.Equal(New Integer() {5, 2, 3, 4}, Ids(Shops.GetInventoryFromMasterShopForStock(Db.Util, cnn, 7, "x, y")))
        End Using
    End Sub

    <Fact>
    Public Sub ShopInfoAndInventoryViewReadOneInventory()
        Using cnn = Db.Open("ProductLevel,inventoryview",
            "INSERT INTO ProductLevel (ProductLevelID,ProductLevelCode,ProductLevelName) VALUES (2,'B01','Branch A')",
            "INSERT INTO inventoryview VALUES (2,'Branch A view',1)")
            Dim shop As Shop_Data = Nothing, message As String = Nothing
            ' ShopInfo reads ProductLevel into the ByRef shop and returns True on success.
            Assert.True(Shops.ShopInfo(Db.Util, cnn, 2, shop, message))
            Assert.Equal("B01", shop.ProductLevelCode)
            Assert.Equal("Branch A", shop.ProductLevelName)
            ' The inventory-view overload fills shop from inventoryview, which has no code.
            ' ProductLevelCode therefore ends empty rather than keeping B01 from the previous
            ' call.
            Assert.True(Shops.GetInventoryView(Db.Util, cnn, 2, shop, message))
            Assert.Equal("Branch A view", shop.ProductLevelName)
            Assert.Equal("", shop.ProductLevelCode)
        End Using
    End Sub

    Private Shared Function OpenDefaultInventories(headOrBranch As Integer) As MySql.Data.MySqlClient.MySqlConnection
        ' The single property row sets head office (0) or branch (1). Inventory 4 has IsInv 0 and
        ' is absent from every expected list. Role 7 may access inventories 1 and 3.
        Return Db.Open("ProductLevel,property,staffroleaccessinventory",
            "INSERT INTO ProductLevel (ProductLevelID,ProductLevelCode,ProductLevelName,IsInv) VALUES (1,'H','Head Office',1),(2,'A','Branch A',1),(3,'B','Branch B',1),(4,'G','Group',0)",
            "INSERT INTO property VALUES (" & headOrBranch & ")",
            "INSERT INTO staffroleaccessinventory VALUES (7,1),(7,3)")
    End Function

    <Fact>
    Public Sub InventoryDefaultMarksHeadOffice()
        Using cnn = OpenDefaultInventories(0)
            Dim list As List(Of Shop_Data) = Nothing, message As String = Nothing
            Assert.True(Shops.InventoryDefault(Db.Util, cnn, list, message))
            ' As head office, inventory 1 is the default and only inventories 1 to 3 are listed.
            Assert.Equal(New Integer() {1, 2, 3}, Ids(list))
            Assert.Equal(New Boolean() {True, False, False}, list.Select(Function(s) s.IsDefault).ToArray())
            ' The role overload narrows the list to role 7's inventories 1 and 3, and inventory 1
            ' stays default.
            Assert.True(Shops.InventoryDefault(Db.Util, cnn, 7, list, message))
            Assert.Equal(New Integer() {1, 3}, Ids(list))
            Assert.True(list(0).IsDefault)
        End Using
    End Sub

    <Fact>
    Public Sub InventoryDefaultOfBranchIsFirstOtherInventory()
        Using cnn = OpenDefaultInventories(1)
            Dim list As List(Of Shop_Data) = Nothing, message As String = Nothing
            Assert.True(Shops.InventoryDefault(Db.Util, cnn, list, message))
            ' As a branch, the default moves off inventory 1 to the next listed inventory, 2, and
            ' every entry reports HeadOrBranch 1.
            Assert.Equal(New Boolean() {False, True, False}, list.Select(Function(s) s.IsDefault).ToArray())
            Assert.All(list, Sub(s) Assert.Equal(1, s.HeadOrBranch))
            Assert.True(Shops.InventoryDefault(Db.Util, cnn, 7, list, message))
            ' For role 7 the list is 1 and 3, so 3 becomes the default.
            Assert.Equal(New Boolean() {False, True}, list.Select(Function(s) s.IsDefault).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PropertyValuesAndStockCountSetting()
        Using cnn = Db.Open("ProgramPropertyValue",
            "INSERT INTO ProgramPropertyValue (ProgramTypeID,PropertyID,KeyID,PropertyValue) VALUES " &
            "(3,3,1,1),(3,4,1,2),(3,9,1,3),(3,11,1,4),(3,12,1,5),(3,13,1,6),(3,15,1,7),(3,21,1,1),(3,4,2,9)")
            Dim values = Shops.GetPropertyValue(Db.Util, cnn)
            ' Property IDs 3, 4, 9, 11, 12, 13 and 15 map in that order to the seven fields. They
            ' are given the values 1 to 7 so any mix-up shows.
            Assert.Equal(New Integer() {1, 2, 3, 4, 5, 6, 7}, New Integer() {values.HasTemplateFeature, values.PrintDefaultCystalOrPrintOtherCystal,
                values.HasPrefinishFeature, values.ReceiveFromPage, values.CanEditMaterialAmount, values.DisplayStockCard, values.CreateConnectionDatabasePODocument})
            ' Property 21 holding 1 turns on stock counts from auto-create.
            Assert.True(Shops.IsStockCountFromAutoCreate(Db.Util, cnn))
        End Using
    End Sub

    <Fact>
    Public Sub StockCountFromAutoCreateOnlyForValueOne()
        Using cnn = Db.Open("ProgramPropertyValue", "INSERT INTO ProgramPropertyValue (ProgramTypeID,PropertyID,KeyID,PropertyValue) VALUES (3,21,1,2)")
            ' Value 2 counts as off, and so does an absent property after the delete.
            Assert.False(Shops.IsStockCountFromAutoCreate(Db.Util, cnn))
            Db.Util.sqlExecute("DELETE FROM ProgramPropertyValue", cnn)
            Assert.False(Shops.IsStockCountFromAutoCreate(Db.Util, cnn))
        End Using
    End Sub

    <Fact>
    Public Sub IPConnectionsAndPing()
        Using cnn = Db.Open("ProductLevel",
            "INSERT INTO ProductLevel (ProductLevelID,ProductLevelCode,ProductLevelName,DatabaseName,IPAddress) VALUES (1,'H','Head Office','inv_head','127.0.0.1'),(2,'A','Branch A',NULL,NULL)")
            Dim message As String = Nothing
            ' -1 asks for every inventory, and message stays empty on success.
            Dim all = Shops.GetIPConnection(Db.Util, cnn, -1, message)
            Assert.Equal("", message)
            Assert.Equal(2, all.Count)
            Assert.Equal("inv_head", all(0).DatabaseName)
            ' NULL DatabaseName and IPAddress come back as empty strings.
            Assert.Equal("", Shops.GetIPConnection(Db.Util, cnn, 2, message).Single().IPConnection)
            ' Pinging the loopback address taken from inventory 1 must succeed.
            Assert.True(Shops.PingHost(all(0).IPConnection))
        End Using
    End Sub

    <Fact>
    Public Sub PingFailsForUnknownHost()
        ' The .invalid top-level name is reserved and never resolves, so the ping must return
        ' False without an exception escaping.
        Assert.False(Shops.PingHost("no-such-host.invalid"))
    End Sub

    <Fact>
    Public Sub ClearStaffAccessReleasesOnlyThatStaffsLocks()
        Using cnn = Db.Open("document,documentbatch",
            "INSERT INTO document (DocumentID,ShopID,DocumentTypeID,CurrentAccessStaff) VALUES (1,1,5,3),(2,1,6,3),(3,1,5,4),(4,1,6,3)",
            "INSERT INTO documentbatch VALUES (1,1,3),(2,1,4)")
            ' Reads one table's lock holders sorted by value. The results show how many locks each
            ' staff member keeps, not which document holds them.
            Dim locks = Function(table As String) Db.Column(cnn, "SELECT CurrentAccessStaff FROM " & table & " ORDER BY 1")
            ' Documents 1, 2 and 4 are locked by staff 3 and document 3 by staff 4, and only
            ' documents 1 and 3 have type 5. Staff 3 with type 5 frees only document 1, so the
            ' sorted holders become 0,3,3,4.
            Assert.True(Shops.ClearCurrentStaffAccessDocument(Db.Util, cnn, 3, 5))
            Assert.Equal(New Integer() {0, 3, 3, 4}, locks("document"))
            ' Without a type, all of staff 3's locks go, while staff 4's lock on document 3 stays.
            Assert.True(Shops.ClearCurrentStaffAccessDocument(Db.Util, cnn, 3))
            Assert.Equal(New Integer() {0, 0, 0, 4}, locks("document"))
            ' Batches follow the same rule: staff 3's batch is released and staff 4's is kept.
            Assert.True(Shops.ClearCurrentStaffAccessDocumentBatch(Db.Util, cnn, 3))
            Assert.Equal(New Integer() {0, 4}, locks("documentbatch"))
        End Using
    End Sub

End Class
