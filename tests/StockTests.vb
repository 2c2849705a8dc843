Imports System.IO
Imports Xunit

Public Class StockTests

    ''' <summary>
    ''' Shop 1: a stock count (type 10) on 31 Jan, receipts (2, 39) and a sale (5) after it, an older receipt,
    ''' a working (status 1) receipt and a receipt of inventory 2.
    ''' </summary>
    Private Shared Function OpenStock() As MySql.Data.MySqlClient.MySqlConnection
        ' Each document type is seeded for language 2 with its stock direction: +1 for the count
        ' and receipts, -1 for the sale.
        Return Db.Open("DocumentType,document,docdetail",
            "INSERT INTO DocumentType (DocumentTypeID,LangID,ShopID,MovementInStock) VALUES (10,2,1,1),(2,2,1,1),(39,2,1,1),(5,2,1,-1)",
            "INSERT INTO document (DocumentID,ShopID,DocumentTypeID,DocumentDate,DocumentStatus,ProductLevelID) VALUES " &
            "(1,1,10,'2026-01-31',2,1),(2,1,2,'2026-02-05',2,1),(3,1,5,'2026-02-10',2,1),(4,1,2,'2026-01-15',2,1)," &
            "(5,1,2,'2026-02-12',1,1),(6,1,2,'2026-02-06',2,2),(7,1,39,'2026-02-07',2,1)",
            "INSERT INTO docdetail (DocumentID,ShopID,ProductID,UnitSmallAmount,ProductNetPrice) VALUES " &
            "(1,1,100,10,100),(2,1,100,5,50),(2,1,200,3,30),(3,1,100,2,20),(4,1,100,50,500),(5,1,100,7,70),(6,1,100,4,40),(7,1,100,1,11)")
    End Function

    ''' <summary>
    ''' Renders a stock result as productid=qty pairs sorted by product, so the row order from the
    ''' query does not matter.
    ''' </summary>
    Private Shared Function Sums(dt As DataTable) As String
        Return String.Join(",", dt.Rows.Cast(Of DataRow)().OrderBy(Function(r) CInt(r("productid"))).Select(Function(r) r("productid") & "=" & CDec(r("qty")).ToString("0")))
    End Function

    <Fact>
    Public Sub StockSumsCountApprovedMovementsOfTheShop()
        Using cnn = OpenStock()
            Dim startDate As New Date(2026, 1, 1), endDate As New Date(2026, 2, 28)
            ' Current stock starts from the latest count: product 100 is 10 + 5 - 2 + 1 = 14. The
            ' 15 January receipt precedes the count, document 5 is still in status 1 and document
            ' 6 belongs to inventory 2, so none of them add. Product 200 has only its receipt of
            ' 3.
            Assert.Equal("100=14,200=3", Sums(Documents.CurrentStock(Db.Util, cnn, startDate, endDate, 1)))
            ' The material filter is passed as text, and here it keeps only product 100.
            Assert.Equal("100=14", Sums(Documents.CreateDummyCurrentStockByMaterial(Db.Util, cnn, startDate, endDate, 1, "100")))
            ' The ending variant takes the material ID as a number and also counts the approved
            ' receipt from before the count: 10 + 5 - 2 + 1 + 50 = 64. The add-cost variants give
            ' 66 and 56 over the same documents.
            Dim ending = Documents.CreateDummyEndingStockByMaterial(Db.Util, cnn, startDate, endDate, 1, 100)
            Assert.Equal("100=64", Sums(ending))
            Assert.Equal(681D, CDec(ending.Rows(0)("netprice")))
            Assert.Equal("100=66", Sums(Documents.CreateDummyEndingStockAddCostByMaterial(Db.Util, cnn, startDate, endDate, 1, 100)))
            Assert.Equal("100=56", Sums(Documents.CreateDummyCurrentStockAddCostByMaterial(Db.Util, cnn, startDate, endDate, 1, 100)))
        End Using
    End Sub

    <Fact>
    Public Sub CreateDummyCurrentStockFillsNamedTable()
        Using cnn = OpenStock()
            Db.Util.sqlExecute("DROP TABLE IF EXISTS dummystockcard_test", cnn)
            ' The table is dropped first so the named table is built fresh, then filled with the
            ' same sums as CurrentStock.
            Assert.True(Documents.CreateDummyCurrentStock(Db.Util, cnn, New Date(2026, 1, 1), New Date(2026, 2, 28), 1, "dummystockcard_test"))
            Assert.Equal("100=14,200=3", Sums(Db.Util.List("SELECT * FROM dummystockcard_test", cnn)))
        End Using
    End Sub

    <Fact>
    Public Sub InitialStockIsTheStockCountOfThatDateAndShop()
        Using cnn = OpenStock()
            ' Returns True only where a stock-count document exists on exactly that date. 5
            ' February holds a receipt, not a count.
            Assert.True(Documents.Document_CheckInitailStock(Db.Util, cnn, New Date(2026, 1, 31), 1))
            Assert.False(Documents.Document_CheckInitailStock(Db.Util, cnn, New Date(2026, 2, 5), 1))
            ' The same date with 2 as the last argument finds nothing, since the count document
            ' carries 1.
            Assert.False(Documents.Document_CheckInitailStock(Db.Util, cnn, New Date(2026, 1, 31), 2))
        End Using
    End Sub

    <Fact>
    Public Sub StockCountRoundTripThroughFile()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(folder)
        Dim stock As New DataTable
        ' The count-stock table expects these column names; here they are all untyped text
        ' columns.
        For Each column As String In {"materialid", "materialcode", "materialname", "stockcountunitname", "summary", "unitsmallid", "unitlargeid", "unitlargeratio", "unitsmallratio"}
            stock.Columns.Add(column)
        Next
        stock.Rows.Add(100, "M100", "Rice", "Kg", 14, 1, 2, 10, 1)
        stock.Rows.Add(200, "M200", "Sugar", "Kg", 3, 1, 2, 10, 1)
        stock.Rows.Add(300, "M300", "Salt", "Bag", 5, 1, 3, 10, 1)
        Using cnn = Db.Open("ProductLevel", "INSERT INTO ProductLevel (ProductLevelID,ProductLevelCode) VALUES (1,'S01')")
            Dim data As DataTable = Nothing, message As String = ""
            ' The three materials load into the named table and come back in data.
            Assert.True(Documents.Document_CreateTempCountStock(Db.Util, cnn, 1, stock, "countstock_test", data))
            Assert.Equal(3, data.Rows.Count)
            ' Export writes count.txt with one tab-separated line per material: inventory code S01
            ' from ProductLevel, material code, book quantity in 0.0000 format, a counted quantity
            ' of 0, and the unit.
            Assert.True(Documents.Document_ExportBalanceCountStock(Db.Util, cnn, 1, folder, "count", "countstock_test", message), message)
            Dim lines = File.ReadAllLines(folder & "count.txt")
            Assert.Equal({"S01", "M100", CDec(14).ToString("0.0000"), "0", "Kg"}, lines(0).Split(vbTab))
            ' The test fills the counted field (index 3) the way a person would: 16, 3 and 4 for
            ' rice, sugar and salt. This relies on the lines keeping the input order.
            Dim counts = {"16", "3", "4"}
            For i As Integer = 0 To lines.Length - 1
                Dim fields = lines(i).Split(vbTab)
                fields(3) = counts(i)
                lines(i) = String.Join(vbTab, fields)
            Next
            File.WriteAllLines(folder & "count.txt", lines)
            ' Import reads the counts back and sets diffamount to counted minus book: 16 - 14 = 2,
            ' 3 - 3 = 0, 4 - 5 = -1.
            Assert.True(Documents.Document_ImportFileCountStock(Db.Util, cnn, folder, "count", "countstock_test", data, message), message)
            Assert.Equal(New Decimal() {2, 0, -1}, data.Rows.Cast(Of DataRow)().Select(Function(r) CDec(r("diffamount"))).ToArray())
            ' Add picks materials with a positive difference, which is only rice. Reduce picks
            ' negative ones, which is only salt. Sugar, with zero, is in neither.
            Dim added = Documents.Document_GetMaterailForCreateDocumentAddReduce(Db.Util, cnn, "countstock_test", Documents.SearchMaterailFor.Add, message)
            Assert.Equal(100, added.Single().MaterialID)
            Assert.Equal(16D, added.Single().CountAmount)
            Dim reduced = Documents.Document_GetMaterailForCreateDocumentAddReduce(Db.Util, cnn, "countstock_test", Documents.SearchMaterailFor.Reduce, message)
            Assert.Equal(-1D, reduced.Single().DiffAmount)
            stock.Rows.Clear()
            ' An empty stock table makes creation return False.
            Assert.False(Documents.Document_CreateTempCountStock(Db.Util, cnn, 1, stock, "countstock_test", data))
        End Using
    End Sub

    <Fact>
    Public Sub ImportCountStockConfigReplacesShopMaterials()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(folder)
        ' The config file lists a material code and name on each line. M400 has no material row.
        File.WriteAllLines(folder & "config.txt", {"M100" & vbTab & "Rice", "M300" & vbTab & "Salt", "M400" & vbTab & "Oil"})
        Using cnn = Db.Open("materials,stockcountmaterial",
            "INSERT INTO materials VALUES (100,'M100',0),(200,'M200',0),(300,'M300',1)",
            "INSERT INTO stockcountmaterial VALUES (4,1,1,999),(4,2,2,100)")
            Dim message As String = ""
            ' Afterwards shop 1 keeps one row, for material 100, which replaces the 999 entry.
            ' M300, marked 1 in materials' last column, and the unknown M400 are not added. Shop
            ' 2's row is untouched.
            Assert.True(Documents.Document_ImportCountStockConfig(Db.Util, cnn, folder, "config", "countconfig_test", 1, message), message)
            Dim rows = Db.Util.List("SELECT * FROM stockcountmaterial ORDER BY ShopID", cnn).Rows.Cast(Of DataRow)()
            Assert.Equal({"4,1,1,100", "4,2,2,100"}, rows.Select(Function(r) String.Join(",", r.ItemArray)))
        End Using
    End Sub

End Class
