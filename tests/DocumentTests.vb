Imports Xunit

''' <summary>
''' These tests seed the document tables and check how documents are numbered, how new IDs are
''' drawn, and how template settings and type lists are read and written.
''' </summary>
Public Class DocumentTests

    <Fact>
    Public Sub NewDocumentsAreNumberedByTypeAndMonth()
        Using cnn = Db.Open("document")
            ' The third argument is the document type, 2, 2, 5 and then 2, and the dates fall in
            ' March, March, March and April.
            Assert.True(Documents.Document_CreateNewDocument(Db.Util, cnn, 1, 1, 2, New Date(2026, 3, 4), 9, 9))
            Assert.True(Documents.Document_CreateNewDocument(Db.Util, cnn, 2, 1, 2, New Date(2026, 3, 20), 9, 9))
            Assert.True(Documents.Document_CreateNewDocument(Db.Util, cnn, 3, 1, 5, New Date(2026, 3, 20), 9, 9))
            Assert.True(Documents.Document_CreateNewDocument(Db.Util, cnn, 4, 1, 2, New Date(2026, 4, 1), 9, 9))
            ' Numbering restarts for each type and month. The two type 2 documents in March get 1
            ' and 2, the type 5 document gets 1, and the April type 2 document gets 1 again.
            Assert.Equal({1, 2, 1, 1}, Db.Column(cnn, "SELECT DocumentNumber FROM document ORDER BY DocumentID"))
            Dim row = Db.Util.List("SELECT * FROM document WHERE DocumentID=2", cnn).Rows(0)
            Assert.Equal(New Date(2026, 3, 20), CDate(row("DocumentDate")))
            ' A new document keeps the date it was given and starts with DocumentStatus 1.
            Assert.Equal(1, CInt(row("DocumentStatus")))
        End Using
    End Sub

    <Fact>
    Public Sub NewDocumentIdCountsOnFromHighestAndIsStored()
        ' Shop 1 holds document IDs 1 and 3, so the first call returns 4. The second call returns
        ' 5, and MaxDocumentID then holds 5 for shop 1 with IsDocumentOrBatch 0.
        Using cnn = Db.Open("document,MaxDocumentID", "INSERT INTO document (DocumentID,ShopID,DocumentTypeID) VALUES (1,1,2),(3,1,2)")
            Assert.Equal(4, Documents.Document_GetNewDocumentIDFromMaxDocumentID(Db.Util, cnn, 1, 0, 0))
            Assert.Equal(5, Documents.Document_GetNewDocumentIDFromMaxDocumentID(Db.Util, cnn, 1, 0, 0))
            Assert.Equal({5}, Db.Column(cnn, "SELECT MaxDocumentID FROM MaxDocumentID WHERE ShopID=1 AND IsDocumentOrBatch=0"))
        End Using
    End Sub

    <Fact>
    Public Sub BranchIdRangesAndBatchesAreKeptApart()
        Using cnn = Db.Open("document,documentbatch,MaxDocumentID",
            "INSERT INTO document (DocumentID,ShopID,DocumentTypeID) VALUES (12,2,2),(500000,2,2),(500001,2,2)",
            "INSERT INTO documentbatch (DocumentBatchID,ShopID) VALUES (7,1)")
            ' Shop 2 has IDs below and from 500000. With middle argument 0, shop 3 starts at
            ' 500000 and shop 2 continues to 500002. With 1, shop 2 continues from 12 to 13 and
            ' shop 4 starts at 1.
            Assert.Equal(500000, Documents.Document_GetNewDocumentIDFromMaxDocumentID(Db.Util, cnn, 3, 0, 0))
            Assert.Equal(1, Documents.Document_GetNewDocumentIDFromMaxDocumentID(Db.Util, cnn, 4, 1, 0))
            Assert.Equal(500002, Documents.Document_GetNewDocumentIDFromMaxDocumentID(Db.Util, cnn, 2, 0, 0))
            Assert.Equal(13, Documents.Document_GetNewDocumentIDFromMaxDocumentID(Db.Util, cnn, 2, 1, 0))
            ' A last argument of 1 numbers from documentbatch: shop 1's batch 7 gives 8. The next
            ' document call for shop 1 still returns 1, so the batch does not affect document IDs.
            Assert.Equal(8, Documents.Document_GetNewDocumentIDFromMaxDocumentID(Db.Util, cnn, 1, 0, 1))
            Assert.Equal(1, Documents.Document_GetNewDocumentIDFromMaxDocumentID(Db.Util, cnn, 1, 0, 0))
        End Using
    End Sub

    <Fact>
    Public Sub RequestOnlineModeIsStoredModeOrOne()
        ' Type 2 stores mode 0 and gets 0. Type 5 stores NULL and type 8 has no row, and both of
        ' these get 1.
        Using cnn = Db.Open("DocumentTypeProperty", "INSERT INTO DocumentTypeProperty (DocumentTypeID,RequestOnlineMode) VALUES (2,0),(5,NULL)")
            Assert.Equal(0, Documents.CheckRequestOnlineMode(Db.Util, cnn, 2))
            Assert.Equal(1, Documents.CheckRequestOnlineMode(Db.Util, cnn, 5))
            Assert.Equal(1, Documents.CheckRequestOnlineMode(Db.Util, cnn, 8))
        End Using
    End Sub

    <Fact>
    Public Sub TemplateOrderingChangesOnlyTheLineNamed()
        ' Only the row whose three keys match the call (1, 1, 2) takes ordering 9. The rows
        ' (1,1,1) and (1,2,1) keep 1 and 3.
        Using cnn = Db.Open("documenttemplatedetail", "INSERT INTO documenttemplatedetail VALUES (1,1,1,1),(1,1,2,2),(1,2,1,3)")
            Assert.True(Documents.SetDocumentTemplateOrdering(Db.Util, cnn, 1, 1, 2, 9))
            Assert.Equal({1, 9, 3}, Db.Column(cnn, "SELECT TemplateOrdering FROM documenttemplatedetail ORDER BY TemplateShopID, TemplateDetailID"))
        End Using
    End Sub

    ''' <summary>
    ''' Types 1, 39, 46 and the add/reduce type 60 may have a setting; 3 has one, 5 may not.
    ''' </summary>
    Private Shared Function OpenTemplateSettings() As MySql.Data.MySqlClient.MySqlConnection
        ' Type 1 has a second row for LangID 2, so lists for language 1 must not show it twice.
        ' Type 60 is the only type marked IsAddReduceDoc.
        Return Db.Open("DocumentType,DocumentTemplateSetting",
            "INSERT INTO DocumentType (DocumentTypeID,LangID,ShopID,DocumentTypeName,IsAddReduceDoc) VALUES " &
            "(1,1,1,'Receive',0),(3,1,1,'Transfer',0),(5,1,1,'Sale',0),(39,1,1,'Other receive',0),(46,1,1,'Purchase',0),(60,1,1,'Adjust',1),(1,2,1,'รับสินค้า',0)",
            "INSERT INTO DocumentTemplateSetting VALUES (3,1,0,1,5)")
    End Function

    <Fact>
    Public Sub TemplateSettingsAreListedAddedAndUpdated()
        Using cnn = OpenTemplateSettings()
            ' Only type 3 has a setting, so the list holds one entry, named from its LangID 1 type
            ' row.
            Dim setting = Documents.GetDocumentTemplateSetting(Db.Util, cnn, 1).Single()
            Assert.Equal("Transfer", setting.DocumentTypeName)
            Assert.Equal({1, 0, 1, 5}, {setting.RemoveZeroAmount, setting.UsePrice, setting.UseQuantity, setting.MaxLenTemplatecode})
            ' Types 1, 39, 46 and 60 can still get a setting. Type 3 is left out because it
            ' already has one, and type 5 is never offered.
            Assert.Equal({1, 39, 46, 60}, Documents.GetDocumentTypeForAddNewTemplateSetting(Db.Util, cnn, 1).Select(Function(t) t.DocumentTypeID))
            Documents.AddNewDocumentTemplateSetting(Db.Util, cnn, 1, 8)
            Documents.UpdateDocumentTemplateSetting(Db.Util, cnn, 3, 12)
            setting = Documents.GetDocumentTemplateSettingForDocumentType(Db.Util, cnn, 1, 1)
            ' The new setting for type 1 gets UsePrice 1, UseQuantity 1 and the length 8 it was
            ' given. The update changes only type 3's length, to 12.
            Assert.Equal({1, 1, 8}, {setting.UsePrice, setting.UseQuantity, setting.MaxLenTemplatecode})
            Assert.Equal(12, Documents.GetDocumentTemplateSettingForDocumentType(Db.Util, cnn, 3, 1).MaxLenTemplatecode)
            Assert.Equal(1, Documents.IsDocumentTemplateUsePriceColumn(Db.Util, cnn, 1, 1))
        End Using
    End Sub

    <Fact>
    Public Sub NewTemplateSettingUsesPriceOnlyForPurchaseTypesAndKeepsExisting()
        Using cnn = OpenTemplateSettings()
            ' A new setting turns UsePrice on for type 46 but not for the add/reduce type 60. Type
            ' 39, which has no setting, reads 0.
            Documents.AddNewDocumentTemplateSetting(Db.Util, cnn, 46, 4)
            Documents.AddNewDocumentTemplateSetting(Db.Util, cnn, 60, 4)
            Documents.AddNewDocumentTemplateSetting(Db.Util, cnn, 3, 9)
            Assert.Equal(1, Documents.IsDocumentTemplateUsePriceColumn(Db.Util, cnn, 1, 46))
            Assert.Equal(0, Documents.IsDocumentTemplateUsePriceColumn(Db.Util, cnn, 1, 60))
            Assert.Equal(0, Documents.IsDocumentTemplateUsePriceColumn(Db.Util, cnn, 1, 39))
            Dim existing = Documents.GetDocumentTemplateSettingForDocumentType(Db.Util, cnn, 3, 1)
            ' Adding again for type 3 keeps its RemoveZeroAmount of 1 and takes the new length 9.
            Assert.Equal({1, 9}, {existing.RemoveZeroAmount, existing.MaxLenTemplatecode})
            ' After 46 and 60 get settings, only 1 and 39 remain on offer.
            Assert.Equal({1, 39}, Documents.GetDocumentTypeForAddNewTemplateSetting(Db.Util, cnn, 1).Select(Function(t) t.DocumentTypeID))
            ' A type with no setting gets a record whose DocumentTypeName is Nothing, rather than
            ' Nothing for the whole record.
            Assert.Null(Documents.GetDocumentTemplateSettingForDocumentType(Db.Util, cnn, 39, 1).DocumentTypeName)
        End Using
    End Sub

    <Fact>
    Public Sub DocumentTypeGroupsInOrder()
        ' The third column orders the groups: Stock comes first, then Purchase, then the group
        ' whose name is NULL, read as "".
        Using cnn = Db.Open("documenttypegroup", "INSERT INTO documenttypegroup VALUES (1,'Purchase',2),(2,'Stock',1),(3,NULL,3)")
            Dim groups As List(Of DocumentTypeGroup_Data) = Nothing, message As String = Nothing
            Assert.True(Documents.GetDocumentTypeGroup(Db.Util, cnn, groups, message))
            Assert.Equal({"Stock", "Purchase", ""}, groups.Select(Function(g) g.DocumentTypeGroupName))
        End Using
    End Sub

    <Fact>
    Public Sub StockCountRequestSettings()
        Using cnn = Db.Open("DocumentStockCountRequestSetting", "INSERT INTO DocumentStockCountRequestSetting VALUES (1,'Monthly',10,30),(2,'Daily',11,31)")
            ' The settings come back in the order of their IDs, 1 and then 2.
            Dim settings = Documents.GetDocumentStockCountRequestSetting(Db.Util, cnn)
            Assert.Equal({"Monthly", "Daily"}, settings.Select(Function(s) s.StockRequestName))
            Assert.Equal({10, 30}, {settings(0).StockDocumentTypeID, settings(0).RequestDocumentTypeID})
        End Using
    End Sub

End Class
