Imports Microsoft.VisualBasic
Imports System
Imports System.Net
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Globalization
Imports MySql.Data.MySqlClient

''' <summary>
''' Shared helpers for an inventory web application: they total signed stock movement from approved
''' documents, run a stock-count round trip, move files over FTP, allocate document IDs and numbers,
''' and build setting and status lists for the UI. The stock count centres on one working table.
''' Document_CreateTempCountStock fills it with balances, and Document_ExportBalanceCountStock
''' writes it to a tab-separated file. Document_ImportFileCountStock stores the counted amounts and
''' their differences, and Document_GetMaterailForCreateDocumentAddReduce splits the rows by the
''' sign of the difference. No instance state exists; every database method takes the helper and an
''' open connection from its caller.
''' </summary>
<Serializable()> _
Public Class Documents


#Region "  =====  Document Enum  ========================"
    ''' <summary>
    ''' Chooses which rows of the stock-count working table
    ''' Document_GetMaterailForCreateDocumentAddReduce returns: Add picks rows whose difference is
    ''' above zero and Reduce those below zero, so rows with no difference match neither.
    ''' </summary>
    Public Enum SearchMaterailFor
        Add = 1
        Reduce = 2
    End Enum
    ''' <summary>
    ''' Uses the same numbers as SearchMaterailFor, 1 for Add and 2 for Reduce, so a value cast from
    ''' one enum to the other keeps its meaning.
    ''' </summary>
    Public Enum AddReduceDocType
        Add = 1
        Reduce = 2
    End Enum
    ''' <summary>
    ''' Selects the action in Document_GetFileFromFTP and Document_GetFileFromFTPSysaria; those
    ''' methods test for these three values only, so any other number sends no request and still
    ''' reports success.
    ''' </summary>
    Public Enum FTPOption
        UploadFile = 1
        DownloadFile = 2
        DeleteFile = 3
    End Enum
    ''' <summary>
    ''' Picks the label set in the Status overload that takes an action: SearchPRForCreatePO gets
    ''' the PR wording, and every other value, this one included, gets the PO wording.
    ''' </summary>
    Public Enum ActionForm
        SearchPurchaseForCreateROPO = 1
        SearchPRForCreatePO = 2
    End Enum
#End Region

    ''' <summary>
    ''' Returns at most one row with productid, the signed quantity and the summed net price and tax
    ''' of one material's lines in status 2 documents dated from startDate to endDate inclusive;
    ''' shopId is compared with document.productlevelid. Each line adds unitsmallamount times its
    ''' type's movementinstock, so with multipliers 1 and -1 a receipt of 10 and an issue of 4 give
    ''' 6. No matching lines give an empty table, not a zero row.
    ''' </summary>
    Public Shared Function CreateDummyEndingStockByMaterial(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal startDate As Date, _
                                                       ByVal endDate As Date, ByVal shopId As Integer, ByVal materialId As Integer) As DataTable
        Dim strSQL As String = ""

        ' Each detail is tied to its header by both documentid and shopid, and each header to its
        ' type row in the same shop; if documenttype holds one row per language, the langid filter
        ' is what keeps each detail line from being counted once per language.
        strSQL = "SELECT dd.productid, SUM(dd.unitsmallamount * dt.movementinstock) AS qty" & _
        ",SUM(dd.ProductNetPrice)AS netprice,SUM(dd.ProductTax)AS tax " & _
        "FROM document d, docdetail dd, documenttype dt WHERE d.documentid=dd.documentid AND " & _
        "d.shopid=dd.shopid AND d.documentdate>=" & CLRUtility.Utilitys.FormatDate(startDate) & " AND d.documentdate<=" & CLRUtility.Utilitys.FormatDate(endDate) & " AND d.documentstatus=2 AND d.productlevelid= " & shopId & " AND dt.shopid=d.shopid" & _
        " AND dt.documenttypeid = d.documenttypeid And dt.langid = 2 AND dd.productid=" & materialId & "" & _
        " GROUP BY dd.productid"

        Return objDB.List(strSQL, objCnn)
    End Function
    ''' <summary>
    ''' Same totals as CreateDummyEndingStockByMaterial, except that only lines of documents whose
    ''' type is one of the five listed IDs enter the quantity, net price and tax sums.
    ''' </summary>
    Public Shared Function CreateDummyEndingStockAddCostByMaterial(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal startDate As Date, _
                                                       ByVal endDate As Date, ByVal shopId As Integer, ByVal materialId As Integer) As DataTable
        Dim strSQL As String = ""

        strSQL = "SELECT dd.productid, SUM(dd.unitsmallamount * dt.movementinstock) AS qty" & _
        ",SUM(dd.ProductNetPrice)AS netprice,SUM(dd.ProductTax)AS tax " & _
        "FROM document d, docdetail dd, documenttype dt WHERE d.documentid=dd.documentid AND " & _
        "d.shopid=dd.shopid AND dt.documenttypeid IN(2,10,39,47,50) AND d.documentdate>=" & CLRUtility.Utilitys.FormatDate(startDate) & " AND d.documentdate<=" & CLRUtility.Utilitys.FormatDate(endDate) & " AND d.documentstatus=2 AND d.productlevelid= " & shopId & " AND dt.shopid=d.shopid" & _
        " AND dt.documenttypeid = d.documenttypeid And dt.langid = 2 AND dd.productid=" & materialId & "" & _
        " GROUP BY dd.productid"

        Return objDB.List(strSQL, objCnn)
    End Function
    ''' <summary>
    ''' Returns the signed quantity per product for the comma-separated material IDs in materialId,
    ''' over approved documents of inventory invID from the date of its latest approved type 10
    ''' document through endDate.
    ''' </summary>
    Public Shared Function CreateDummyCurrentStockByMaterial(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal startDate As Date, _
                                                           ByVal endDate As Date, ByVal invID As Integer, ByVal materialId As String) As DataTable
        Dim strSQL As String = ""
        Dim dtb As New DataTable
        'Goto check max date of Ending Transfer or Stock Auditing
        strSQL = "SELECT MAX(documentdate) AS maxtransferdate FROM document WHERE documenttypeid=10 AND productlevelid=" & invID & " AND documentstatus=2"

        ' MAX over no rows still yields one row holding NULL, so the IsDBNull branch is the one
        ' taken when the inventory has no approved type 10 document; the Rows.Count test also
        ' covers an empty result.
        dtb = objDB.List(strSQL, objCnn)
        Dim transferDate As Date
        If dtb.Rows.Count > 0 Then
            If Not IsDBNull(dtb.Rows(0)("maxtransferdate")) Then
                transferDate = dtb.Rows(0)("maxtransferdate")
            Else
                ' With no type 10 document the range starts five years before the current time, so
                ' movements older than that are not counted.
                transferDate = DateTime.Now.AddYears(-5)
            End If
        Else
            transferDate = DateTime.Now.AddYears(-5)
        End If

        ' The >= test includes the type 10 document's own date, so movements posted on that same
        ' day count toward the total.
        strSQL = " SELECT dd.productid, SUM(dd.unitsmallamount * dt.movementinstock) AS qty" & _
        " FROM document d, docdetail dd, documenttype dt WHERE d.documentid=dd.documentid AND" & _
        " d.shopid=dd.shopid AND  d.documentdate>=" & CLRUtility.Utilitys.FormatDate(transferDate) & " AND d.documentdate<=" & CLRUtility.Utilitys.FormatDate(endDate) & " AND d.documentstatus=2 AND d.productlevelid= " & invID & " AND dt.shopid=d.shopid" & _
        " AND dt.documenttypeid = d.documenttypeid And dt.langid = 2 AND dd.productid IN (" & ToIdList(materialId) & ")" & _
        "  GROUP BY dd.productid"

        Return objDB.List(strSQL, objCnn)
    End Function
    ''' <summary>
    ''' Normalises a comma-separated list for an IN clause: each part is trimmed and parsed as a
    ''' whole number, so " 12, 7,30" becomes "12,7,30". A blank part, an empty input or non-numeric
    ''' text makes Long.Parse throw a FormatException, and a value past the Long range throws an
    ''' OverflowException, so in those cases the query never runs.
    ''' </summary>
    Private Shared Function ToIdList(ByVal values As String) As String
        Dim ids As New List(Of String)
        For Each part As String In values.Split(","c)
            ' Writing with the invariant culture keeps a negative value's minus sign plain
            ' whatever the thread culture is.
            ids.Add(Long.Parse(part.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture))
        Next
        Return String.Join(",", ids.ToArray())
    End Function
    ''' <summary>
    ''' Same as CreateDummyEndingStockAddCostByMaterial except that type 10 is not in the listed
    ''' document types, so type 10 lines in the range add nothing to quantity, price or tax.
    ''' </summary>
    Public Shared Function CreateDummyCurrentStockAddCostByMaterial(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal startDate As Date, _
                                                      ByVal endDate As Date, ByVal shopId As Integer, ByVal materialId As Integer) As DataTable
        Dim strSQL As String = ""

        strSQL = "SELECT dd.productid, SUM(dd.unitsmallamount * dt.movementinstock) AS qty" & _
        ",SUM(dd.ProductNetPrice)AS netprice,SUM(dd.ProductTax)AS tax " & _
        "FROM document d, docdetail dd, documenttype dt WHERE d.documentid=dd.documentid AND " & _
        "d.shopid=dd.shopid AND dt.documenttypeid IN(2,39,47,50) AND d.documentdate>=" & CLRUtility.Utilitys.FormatDate(startDate) & " AND d.documentdate<=" & CLRUtility.Utilitys.FormatDate(endDate) & " AND d.documentstatus=2 AND d.productlevelid= " & shopId & " AND dt.shopid=d.shopid" & _
        " AND dt.documenttypeid = d.documenttypeid And dt.langid = 2 AND dd.productid=" & materialId & "" & _
        " GROUP BY dd.productid"

        Return objDB.List(strSQL, objCnn)
    End Function
    ''' <summary>
    ''' Returns one row per product with its signed quantity for all approved documents of the
    ''' inventory, from its latest approved type 10 document through endDate; only when no such
    ''' document exists does startDate become the lower bound.
    ''' </summary>
    Public Shared Function CurrentStock(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal startDate As Date, _
                                        ByVal endDate As Date, ByVal shopID As Integer) As DataTable
        Dim strSQL As String = ""
        Dim dtb As New DataTable

        'Goto check max date of Ending Transfer or Stock Auditing
        strSQL = "SELECT MAX(documentdate) AS maxtransferdate FROM document WHERE documenttypeid=10 AND productlevelid=" & shopID & " AND documentstatus=2"

        dtb = objDB.List(strSQL, objCnn)
        Dim transferDate As Date
        If dtb.Rows.Count > 0 Then
            If Not IsDBNull(dtb.Rows(0)("maxtransferdate")) Then
                transferDate = dtb.Rows(0)("maxtransferdate")
            Else
                transferDate = startDate
            End If
        Else
            transferDate = startDate
        End If

        ' Unlike the by-material queries there is no product filter, so every product that moved
        ' in the range appears, including those whose movements net to zero.
        strSQL = " SELECT dd.productid, SUM(dd.unitsmallamount * dt.movementinstock) AS qty" & _
        " FROM document d, docdetail dd, documenttype dt WHERE d.documentid=dd.documentid AND" & _
        " d.shopid=dd.shopid AND  d.documentdate>=" & CLRUtility.Utilitys.FormatDate(transferDate) & " AND d.documentdate<=" & CLRUtility.Utilitys.FormatDate(endDate) & " AND d.documentstatus=2 AND d.productlevelid= " & shopID & " AND dt.shopid=d.shopid" & _
        " AND dt.documenttypeid = d.documenttypeid And dt.langid = 2 " & _
        " GROUP BY dd.productid"

        Return objDB.List(strSQL, objCnn)
    End Function
    ''' <summary>
    ''' Writes the per-product signed quantity, over the same range CurrentStock uses, into the
    ''' table named by dummyStockcard instead of returning it. Returns True when all three
    ''' statements run and False on any exception, whether it came from the date lookup, the CREATE
    ''' or the INSERT.
    ''' </summary>
    Public Shared Function CreateDummyCurrentStock(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal startDate As Date, _
                                             ByVal endDate As Date, ByVal shopID As Integer, ByVal dummyStockcard As String) As Boolean
        Dim transferDate As Date
        Dim strSQL As String = ""
        Dim dtb As New DataTable

        Try
            'Goto check max date of Ending Transfer or Stock Auditing
            strSQL = "SELECT MAX(documentdate) AS maxtransferdate FROM document WHERE documenttypeid=10 AND ProductLevelID = " & shopID & "  AND documentstatus=2"

            dtb = objDB.List(strSQL, objCnn)

            If dtb.Rows.Count > 0 Then
                If Not IsDBNull(dtb.Rows(0)("maxtransferdate")) Then
                    transferDate = dtb.Rows(0)("maxtransferdate")
                Else
                    transferDate = startDate
                End If
            Else
                transferDate = startDate
            End If

            'create dummy stockcard processing to show some query information
            strSQL = "CREATE TABLE IF NOT EXISTS " & dummyStockcard & "(productid INT(11) NOT NULL DEFAULT '0',qty DECIMAL(18,4) NOT NULL DEFAULT '0');"


            ' CREATE TABLE IF NOT EXISTS leaves an existing table and its rows in place and the
            ' insert below adds to them, so two calls with the same name give each product two
            ' rows unless the caller empties the table in between.
            objDB.sqlExecute(strSQL, objCnn)

            ' The insert names only productid and qty, so the select must return exactly these two
            ' values in this order.
            strSQL = "INSERT INTO " & dummyStockcard & " (productid,qty)" & _
             " SELECT dd.productid, SUM(dd.unitsmallamount * dt.movementinstock)" & _
             " FROM document d, docdetail dd, documenttype dt WHERE d.documentid=dd.documentid AND" & _
             " d.shopid=dd.shopid AND  d.documentdate>=" & CLRUtility.Utilitys.FormatDate(transferDate) & " AND d.documentdate<=" & CLRUtility.Utilitys.FormatDate(endDate) & " AND d.documentstatus=2 AND d.productlevelid= " & shopID & " AND dt.shopid=d.shopid" & _
             " AND dt.documenttypeid = d.documenttypeid And dt.langid = 2" & _
             " GROUP BY dd.productid"

            objDB.sqlExecute(strSQL, objCnn)


            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Sets up an HTML button so that one click posts the page only once. Client validation runs
    ''' first when the page has it, and a failed check returns false so the button stays usable.
    ''' Otherwise the button is relabelled and disabled, and the script itself fires the postback.
    ''' </summary>
    Public Shared Sub ClickOnceButton(ByRef page As Page, ByRef b As System.Web.UI.HtmlControls.HtmlButton)
        Dim sb As New StringBuilder()

        ' Disable button
        sb.Append("if (typeof(Page_ClientValidate) == 'function') { ")
        sb.Append("if (Page_ClientValidate() == false) { return false; }} ")
        sb.Append("this.value = 'Please wait...';")
        sb.Append("this.disabled = true;")

        ' A disabled button does not submit the form on its own, so the postback call generated
        ' for b is appended after the disabling; the empty string is the event argument the server
        ' receives.
        sb.Append(page.ClientScript.GetPostBackEventReference(b, ""))
        sb.Append(";")
        b.Attributes.Add("onclick", sb.ToString())

    End Sub
    ''' <summary>
    ''' Returns True when at least one type 10 document exists on exactly this date for the shop
    ''' whose shopid equals inventoryID. Unlike the stock queries it matches document.shopid rather
    ''' than productlevelid and ignores documentstatus, so working or cancelled type 10 documents
    ''' count too.
    ''' </summary>
    Public Shared Function Document_CheckInitailStock(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal documentDate As Date, ByVal inventoryID As Integer) As Boolean
        Dim strSQL As New StringBuilder
        Dim dtb As New DataTable
        Try
            strSQL.Append("SELECT * FROM document WHERE documenttypeid=10 AND documentdate=" & CLRUtility.Utilitys.FormatDate(documentDate) & " AND shopid=" & inventoryID)
            dtb = objDB.List(strSQL.ToString, objCnn)

            If dtb.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            ' A failed check is no answer, so the caller must not read it as "no initial stock".
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads the stock-count working table, whose columns Document_CreateTempCountStock defines and
    ''' Document_ImportFileCountStock fills with count and difference, and returns one
    ''' FileTemplateForImportExportStockCount per row on the chosen side of zero.
    ''' </summary>
    Public Shared Function Document_GetMaterailForCreateDocumentAddReduce(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableName As String, _
                                                               ByVal OptionDocument As SearchMaterailFor, ByRef resultText As String) As List(Of FileTemplateForImportExportStockCount)
        Dim strSQL As String = ""
        Dim dtb As New DataTable
        Dim stockCountLines As New List(Of FileTemplateForImportExportStockCount)
        Dim stockCountLine As FileTemplateForImportExportStockCount

        ' Any value other than Add, not only Reduce, selects the negative rows.
        If (OptionDocument = SearchMaterailFor.Add) Then
            strSQL = "SELECT * FROM " & tableName & " WHERE diffamount >0;"
        Else
            strSQL = "SELECT * FROM " & tableName & " WHERE diffamount <0;"
        End If

        ' On failure resultText gets the message and the list is still returned, holding any rows
        ' converted before the error. resultText is not cleared on success, so the caller must
        ' clear it beforehand and check it, since an empty list also means no row differed in that
        ' direction.
        Try
            dtb = objDB.List(strSQL, objCnn)
            If dtb.Rows.Count > 0 Then
                For i As Integer = 0 To dtb.Rows.Count - 1
                    stockCountLine = New FileTemplateForImportExportStockCount()
                    ' Columns are read by name with no DBNull check, so a NULL in any of them
                    ' throws into the Catch; DataTable column lookup ignores case, so ShopCode
                    ' finds shopcode.
                    stockCountLine.ShopCode = dtb.Rows(i).Item("ShopCode")
                    stockCountLine.MaterialID = dtb.Rows(i).Item("MaterialID")
                    stockCountLine.MaterialCode = dtb.Rows(i).Item("MaterialCode")
                    stockCountLine.BalanceAmount = dtb.Rows(i).Item("BalanceAmount")
                    stockCountLine.CountAmount = dtb.Rows(i).Item("CountAmount")
                    stockCountLine.UnitLargeID = dtb.Rows(i).Item("UnitLargeID")
                    stockCountLine.DiffAmount = dtb.Rows(i).Item("diffamount")
                    stockCountLines.Add(stockCountLine)
                Next
            End If
        Catch ex As Exception
            resultText = ex.Message
        End Try

        Return stockCountLines
    End Function

    ''' <summary>
    ''' Asks the server for a file's size with the FTP SIZE command and returns the ContentLength of
    ''' the response. The URI is a plain concatenation of server, path and file name, so separators
    ''' must already be part of those values; nothing is caught, so any failure, a missing file
    ''' included, throws to the caller.
    ''' </summary>
    Public Shared Function Document_GetFileSizeFromFTP(ByVal FTPServer As String, ByVal FTPPathName As String, ByVal FTPUserName As String, ByVal FTPPassword As String, ByVal FileName As String, ByVal currentPath As String) As Long
        Dim ftpRequest As FtpWebRequest = CType(WebRequest.Create(New Uri(FTPServer & FTPPathName & FileName)), FtpWebRequest)
        ftpRequest.Credentials = New NetworkCredential(FTPUserName, FTPPassword)
        ftpRequest.Method = "SIZE"
        ftpRequest.UseBinary = True
        Dim ftpResponse As FtpWebResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)

        Dim size As Long = ftpResponse.ContentLength
        ftpResponse.Close()
        Return size

    End Function
    ''' <summary>
    ''' Uploads, downloads or deletes one file over FTP according to FTPOption; the remote URI is
    ''' built by concatenation and the local file is currentPath &amp; FileName. Returns True after
    ''' the chosen action, or False with the exception message in resultText; on success resultText
    ''' is left untouched.
    ''' </summary>
    Public Shared Function Document_GetFileFromFTP(ByVal FTPServer As String, ByVal FTPPathName As String, ByVal FTPUserName As String, ByVal FTPPassword As String, _
                                          ByVal FileName As String, ByVal currentPath As String, ByVal FTPOption As FTPOption, ByRef resultText As String) As Boolean
        Try
            Dim ftpRequest As FtpWebRequest = CType(WebRequest.Create(New Uri(FTPServer & FTPPathName & FileName)), FtpWebRequest)
            Dim ftpResponse As FtpWebResponse
            Dim ftpNetworkCredential As New NetworkCredential
            ftpNetworkCredential.UserName = FTPUserName
            ftpNetworkCredential.Password = FTPPassword
            ftpRequest.Credentials = ftpNetworkCredential
            ' Binary mode sends bytes with no line-ending conversion, which both the byte-exact
            ' upload and the chunked download rely on.
            ftpRequest.UseBinary = True

            If FTPOption = FTPOption.UploadFile Then
                ftpRequest.Method = WebRequestMethods.Ftp.UploadFile
                ' The file's bytes go as they are, so a binary or non-UTF-8 file arrives unchanged.
                Dim fileBytes As Byte() = IO.File.ReadAllBytes(currentPath & FileName)
                ' The request stream is written and closed before GetResponse, because closing it
                ' completes the upload and the response then carries the server's result.
                Dim ftpstream As Stream = ftpRequest.GetRequestStream
                ftpstream.Write(fileBytes, 0, fileBytes.Length)
                ftpstream.Close()
                ftpResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)
                ftpResponse.Close()

            ElseIf FTPOption = FTPOption.DownloadFile Then
                ftpRequest.Method = WebRequestMethods.Ftp.DownloadFile
                ftpResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)

                Using ftpStream As Stream = ftpResponse.GetResponseStream

                    ' Data is copied in 2048-byte chunks until Read returns 0 at the end of the
                    ' stream; a read may return fewer bytes than asked, so only ReadCount bytes
                    ' are written each time.
                    Dim Buffer(2047) As Byte
                    ' FileMode.Create replaces any local file of that name, so a download that
                    ' fails midway can leave a partial file in its place.
                    Using outputStream As New FileStream(currentPath & FileName, IO.FileMode.Create)
                        Dim ReadCount As Integer = ftpStream.Read(Buffer, 0, Buffer.Length)

                        Do While (ReadCount > 0)
                            outputStream.Write(Buffer, 0, ReadCount)
                            ReadCount = ftpStream.Read(Buffer, 0, Buffer.Length)
                        Loop
                    End Using
                End Using

            ElseIf FTPOption = FTPOption.DeleteFile Then
                ftpRequest.Method = WebRequestMethods.Ftp.DeleteFile
                ftpResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)
                ftpResponse.Close()

            End If

            Return True
        Catch ex As Exception
            resultText = ex.Message
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Same three actions as Document_GetFileFromFTP. Only the upload differs: the local file is
    ''' read as text in code page 874 and written to the request in that same code page, so its
    ''' content is decoded and re-encoded instead of being copied byte for byte.
    ''' </summary>
    Public Shared Function Document_GetFileFromFTPSysaria(ByVal FTPServer As String, ByVal FTPPathName As String, ByVal FTPUserName As String, ByVal FTPPassword As String, _
                                             ByVal FileName As String, ByVal currentPath As String, ByVal FTPOption As FTPOption, ByRef resultText As String) As Boolean
        Try
            Dim ftpRequest As FtpWebRequest = CType(WebRequest.Create(New Uri(FTPServer & FTPPathName & FileName)), FtpWebRequest)
            Dim ftpResponse As FtpWebResponse
            Dim ftpNetworkCredential As New NetworkCredential
            ftpNetworkCredential.UserName = FTPUserName
            ftpNetworkCredential.Password = FTPPassword
            ftpRequest.Credentials = ftpNetworkCredential
            ftpRequest.UseBinary = True

            If FTPOption = FTPOption.UploadFile Then
                ftpRequest.Method = WebRequestMethods.Ftp.UploadFile
                Dim fileReader As StreamReader
                Dim ftpstream As StreamWriter = New StreamWriter(ftpRequest.GetRequestStream, System.Text.Encoding.GetEncoding(874))
                fileReader = New StreamReader(currentPath & FileName, System.Text.Encoding.GetEncoding(874))
                ' ReadToEnd loads the whole file into memory first; closing the writer flushes its
                ' buffer into the request stream, and that must happen before GetResponse.
                ftpstream.Write(fileReader.ReadToEnd())
                ftpstream.Close()
                fileReader.Close()
                ftpResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)
                ftpResponse.Close()

            ElseIf FTPOption = FTPOption.DownloadFile Then
                ftpRequest.Method = WebRequestMethods.Ftp.DownloadFile
                ftpResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)

                Using ftpStream As Stream = ftpResponse.GetResponseStream

                    Dim Buffer(2047) As Byte
                    Using outputStream As New FileStream(currentPath & FileName, IO.FileMode.Create)
                        Dim ReadCount As Integer = ftpStream.Read(Buffer, 0, Buffer.Length)

                        Do While (ReadCount > 0)
                            outputStream.Write(Buffer, 0, ReadCount)
                            ReadCount = ftpStream.Read(Buffer, 0, Buffer.Length)
                        Loop
                    End Using
                End Using

            ElseIf FTPOption = FTPOption.DeleteFile Then
                ftpRequest.Method = WebRequestMethods.Ftp.DeleteFile
                ftpResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)
                ftpResponse.Close()

            End If

            Return True
        Catch ex As Exception
            resultText = ex.Message
            Return False
        End Try


    End Function
#Region "STOCK COUNT"
    ''' <summary>
    ''' Writes the working table to currentPath &amp; fileName &amp; ".txt", one tab-separated line
    ''' per row with CR LF at the end: shop code, material code, balance, a literal 0 in the count
    ''' field, and the unit name. This is the layout Document_ImportFileCountStock reads back, with
    ''' the count in the fourth field. An empty table gives an empty file and True. On failure
    ''' resultText gets the full exception text.
    ''' </summary>
    Public Shared Function Document_ExportBalanceCountStock(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal currentPath As String, _
                                            ByVal fileName As String, ByVal tableName As String, ByRef resultText As String) As Boolean
        Dim strSQL As String = ""
        Dim dtb As New DataTable
        Dim fileWriter As StreamWriter
        Dim fs As FileStream

        Try

            strSQL = "SELECT * FROM " & tableName
            dtb = objDB.List(strSQL, objCnn)

            ' The old file is deleted first because the stream opens in Append mode; without the
            ' delete a second export would add its lines after the earlier ones.
            If IO.File.Exists(currentPath & fileName & ".txt") = True Then
                IO.File.Delete(currentPath & fileName & ".txt")
            End If

            fs = New System.IO.FileStream(currentPath & fileName & ".txt", System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Write)
            fileWriter = New StreamWriter(fs)

            If dtb.Rows.Count > 0 Then
                For x As Integer = 0 To dtb.Rows.Count - 1
                    ' Values are joined in their default string form, so the balance is written in
                    ' the current culture, and Document_ImportFileCountStock parses it back with
                    ' CDec under its own current culture.
                    fileWriter.Write(dtb.Rows(x).Item("ShopCode") & vbTab & dtb.Rows(x).Item("materialcode") & vbTab & dtb.Rows(x).Item("balanceamount") & vbTab & "0" & vbTab & dtb.Rows(x).Item("unitname") & vbCrLf)
                Next
            End If

            ' Closing the writer also closes fs and flushes the buffered lines into the file.
            fileWriter.Close()

            Return True
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Rebuilds the working table from dtStockCount: one row per material, with the balance taken
    ''' from the summary column and count and difference set to 0, then returns the new table
    ''' through dtData. Every row's shop code is the productlevelcode of shopID, so that product
    ''' level must exist; with no such row, Rows(0) throws before anything is dropped.
    ''' </summary>
    Public Shared Function Document_CreateTempCountStock(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal dtStockCount As DataTable, ByVal tableName As String, ByRef dtData As DataTable) As Boolean
        Dim dtb As New DataTable
        dtb = objDB.List("SELECT productlevelid,productlevelcode,productlevelname FROM productlevel WHERE productlevelid=" & shopID, objCnn)
        Dim stringSQL As New System.Text.StringBuilder
        Dim materialName As String = ""
        Dim unitsmallName As String = ""
        ' With no input rows the existing table is left as it is and False is returned, the same
        ' result a failed insert gives.
        If dtStockCount.Rows.Count > 0 Then
            ' The drop and create run outside the Try, so their errors reach the caller; once they
            ' run, any earlier count data in the table is gone.
            objDB.sqlExecute("Drop table If exists " & tableName, objCnn)
            objDB.sqlExecute("CREATE TABLE " & tableName & "(shopcode NVARCHAR(100),materialid INT(11),materialcode NVARCHAR(100),materialname NVARCHAR(255)" & _
                         ",balanceamount DECIMAL(18,4),countamount DECIMAL(18,4),diffamount DECIMAL(18,4)" & _
                         ",unitsmallid INT(11),unitlargeid INT(11),unitlargeratio INT(11),unitsmallratio INT(11),unitname NVARCHAR(100));", objCnn)

            For i As Integer = 0 To dtStockCount.Rows.Count - 1
                materialName = ""
                unitsmallName = ""
                ' All inserts are collected in one builder and run as a single batch below, so
                ' nothing is written until every row has been formatted.
                stringSQL.Append("INSERT INTO " & tableName & " (shopcode,materialid,materialcode,materialname,balanceamount,countamount,diffamount,unitsmallid,unitlargeid,unitlargeratio,unitsmallratio,unitname)")
                materialName = dtStockCount.Rows(i).Item("materialname")
                unitsmallName = dtStockCount.Rows(i).Item("stockcountunitname")

                ' Single quotes are removed from the material and unit names before quoting, so a
                ' name like Chef's Salt is stored as Chefs Salt; the other values are placed as
                ' they are.
                stringSQL.Append("VALUES('" & dtb.Rows(0).Item("productlevelcode") & "'," & dtStockCount.Rows(i).Item("materialid") & ",'" & dtStockCount.Rows(i).Item("materialcode") & _
                                   "','" & materialName.Replace("'", "") & "'," & dtStockCount.Rows(i).Item("summary") & ",0,0," & dtStockCount.Rows(i).Item("unitsmallid") & _
                                   "," & dtStockCount.Rows(i).Item("unitlargeid") & "," & dtStockCount.Rows(i).Item("unitlargeratio") & "," & dtStockCount.Rows(i).Item("unitsmallratio") & _
                                   ",'" & unitsmallName.Replace("'", "") & "');")
            Next

            ' A failed batch returns False without a message and leaves dtData as the caller
            ' passed it.
            Try
                objDB.sqlExecute(stringSQL.ToString, objCnn)
                dtData = objDB.List("SELECT * FROM " & tableName, objCnn)
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False

        End If


    End Function
    ''' <summary>
    ''' Reads the counted file, takes count minus balance as the difference for each line, writes
    ''' count and difference into the working table by material code, and reloads the table into
    ''' dtData. For example, a line with balance 10 and count 7 stores diffamount -3, which later
    ''' puts that material on the Reduce side.
    ''' </summary>
    Public Shared Function Document_ImportFileCountStock(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal currentPath As String, _
                                              ByVal fileName As String, ByVal tableName As String, ByRef dtData As DataTable, ByRef resultText As String) As Boolean
        Dim stockCountLine As FileTemplateForImportExportStockCount
        Dim stockCountLines As New List(Of FileTemplateForImportExportStockCount)
        Dim fileReader As StreamReader
        Dim strReadLine As String
        Dim stringSQL As New System.Text.StringBuilder

        ' The file is opened outside any Try, so a missing file throws to the caller instead of
        ' setting resultText.
        fileReader = System.IO.File.OpenText(currentPath & fileName & ".txt")

        Using fileReader
            Do While fileReader.EndOfStream <> True
                strReadLine = fileReader.ReadLine
                ' Blank lines are skipped. Every other line needs at least five tab-separated
                ' fields, or the index past the end throws, and fields 2 and 3 must convert with
                ' CDec under the current culture.
                If Trim(strReadLine) <> "" Then
                    stockCountLine = New FileTemplateForImportExportStockCount()
                    stockCountLine.ShopCode = Split(strReadLine, vbTab)(0)
                    stockCountLine.MaterialCode = Split(strReadLine, vbTab)(1)
                    stockCountLine.BalanceAmount = CDec(Split(strReadLine, vbTab)(2))
                    stockCountLine.CountAmount = CDec(Split(strReadLine, vbTab)(3))
                    stockCountLine.MaterialUnitName = Split(strReadLine, vbTab)(4)
                    ' The file's balance is used only to compute the difference and is never
                    ' written back, so the table keeps the balance Document_CreateTempCountStock
                    ' stored; an edited balance in the file still changes the difference.
                    stockCountLine.DiffAmount = stockCountLine.CountAmount - stockCountLine.BalanceAmount
                    stockCountLines.Add(stockCountLine)
                End If
            Loop
        End Using

        ' A file with no data lines takes the empty Else branch and the function ends without a
        ' Return, which in Visual Basic yields False with resultText unchanged.
        If stockCountLines.Count > 0 Then
            For k As Integer = 0 To stockCountLines.Count - 1
                ' Each UPDATE matches on material code alone, so a code missing from the table
                ' changes nothing and a code present twice updates both rows; the code is escaped
                ' with MySqlHelper.EscapeString before quoting.
                stringSQL.Append("UPDATE " & tableName & " SET countamount=" & stockCountLines(k).CountAmount & ",diffamount=" & stockCountLines(k).DiffAmount & " WHERE  materialcode='" & MySqlHelper.EscapeString(stockCountLines(k).MaterialCode) & "';")
            Next

            Try
                objDB.sqlExecute(stringSQL.ToString, objCnn)
                dtData = objDB.List("SELECT * FROM " & tableName, objCnn)
                Return True
            Catch ex As Exception
                resultText = ex.ToString
                Return False
            End Try
        Else

        End If

    End Function
    ''' <summary>
    ''' Replaces the list of materials to count for inventoryID with the materials named in a
    ''' tab-separated file of code and name. The codes go into a freshly rebuilt table. The
    ''' stockcountmaterial rows for that shop are then deleted and inserted again from materials
    ''' whose code appears in that table and that are not marked deleted.
    ''' </summary>
    Public Shared Function Document_ImportCountStockConfig(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal currentPath As String, _
                                              ByVal fileName As String, ByVal tableName As String, ByVal inventoryID As Integer, ByRef resultText As String) As Boolean
        Dim stockCountLine As FileTemplateForImportExportStockCount
        Dim stockCountLines As New List(Of FileTemplateForImportExportStockCount)
        Dim fileReader As StreamReader
        Dim strReadLine As String
        Dim stringSQL As New System.Text.StringBuilder

        fileReader = System.IO.File.OpenText(currentPath & fileName & ".txt")

        Using fileReader
            Do While fileReader.EndOfStream <> True
                strReadLine = fileReader.ReadLine
                ' Each non-blank line needs at least two tab-separated fields, or index 1 throws;
                ' like the file opening, that failure is outside any Try and reaches the caller.
                If Trim(strReadLine) <> "" Then
                    stockCountLine = New FileTemplateForImportExportStockCount()
                    stockCountLine.MaterialCode = Split(strReadLine, vbTab)(0)
                    stockCountLine.MaterialName = Split(strReadLine, vbTab)(1)
                    stockCountLines.Add(stockCountLine)
                End If
            Loop
        End Using

        If stockCountLines.Count > 0 Then
            ' The table is dropped and recreated only when the file had lines; an empty file falls
            ' into the empty Else branch, returns False, and leaves both the table and
            ' stockcountmaterial untouched.
            objDB.sqlExecute("Drop table If exists " & tableName, objCnn)
            objDB.sqlExecute("CREATE TABLE " & tableName & "(materialcode NVARCHAR(100),materialname NVARCHAR(100));", objCnn)

            For k As Integer = 0 To stockCountLines.Count - 1
                stringSQL.Append("INSERT INTO " & tableName & "(materialcode,materialname)VALUE('" & MySqlHelper.EscapeString(stockCountLines(k).MaterialCode) & "','" & MySqlHelper.EscapeString(stockCountLines(k).MaterialName) & "');")
            Next

            Try
                objDB.sqlExecute(stringSQL.ToString, objCnn)
                ' The delete runs after the code rows are inserted but before the new list is, so
                ' a failure in the final insert returns False with the shop's earlier list already
                ' removed.
                objDB.sqlExecute("DELETE  FROM stockcountmaterial WHERE shopid=" & inventoryID, objCnn)

                stringSQL = New System.Text.StringBuilder
                stringSQL.Append("INSERT INTO stockcountmaterial(stockcounttypeid,productlevelid,shopid,materialid)")
                ' The join keeps only codes that match a material with deleted=0, so unknown or
                ' deleted codes drop out without notice, and a code listed twice in the file
                ' yields two rows. Each row gets stockcounttypeid 4 and uses inventoryID for both
                ' productlevelid and shopid.
                stringSQL.Append("SELECT 4," & inventoryID & "," & inventoryID & ", a.materialid FROM materials a ," & tableName & " b WHERE a.materialcode=b.materialcode AND a.deleted=0;")
                objDB.sqlExecute(stringSQL.ToString, objCnn)
                Return True
            Catch ex As Exception
                resultText = ex.ToString
                Return False
            End Try
        Else

        End If

    End Function
#End Region

    ''' <summary>
    ''' Inserts a document header with the given ID and the next number within its type, year and
    ''' month, in status 1, dated documentdate, with insert and update times set to the current
    ''' time. Returns False only when the insert fails; an error in the number lookup propagates.
    ''' </summary>
    Public Shared Function Document_CreateNewDocument(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                        ByVal documentId As Integer, _
                                                        ByVal shopId As Integer, _
                                                        ByVal documenttypeId As Integer, _
                                                        ByVal documentdate As DateTime, _
                                                        ByVal inputBy As Integer, _
                                                        ByVal updateBy As Integer) As Boolean
        Dim strSQL As New StringBuilder
        Dim dtb As New DataTable
        Dim documentNumber As Integer = 1

        ' Numbering restarts every month for each document type: if the highest documentnumber for
        ' that type, year and month is 7, the new document gets 8, and when there is none, MAX
        ' gives NULL and the number is 1.
        strSQL.Append("SELECT MAX(documentnumber)AS number FROM document WHERE documenttypeid=" & documenttypeId & " AND  documentyear=" & documentdate.Year & " AND documentmonth=" & documentdate.Month)
        dtb = objDB.List(strSQL.ToString, objCnn)

        If dtb.Rows.Count > 0 Then
            If Not IsDBNull(dtb.Rows(0)("number")) Then
                documentNumber = dtb.Rows(0)("number") + 1
            Else
                documentNumber = 1
            End If
        Else
            documentNumber = 1
        End If

        strSQL = New StringBuilder
        strSQL.Append("INSERT INTO document(documentid,shopid,documenttypeid,documentyear,documentmonth,documentnumber,documentdate,inputby,updateby,documentstatus,productlevelid,insertdate,updatedate)")
        ' productlevelid is set to shopId, the same value as shopid, and it is the column the
        ' stock queries above filter on.
        strSQL.Append("VALUES(" & documentId & "," & shopId & "," & documenttypeId & "," & documentdate.Year & "," & documentdate.Month & "," & documentNumber & "," & CLRUtility.Utilitys.FormatDate(documentdate) & "," & inputBy & "," & updateBy & ",1" & "," & shopId & "," & CLRUtility.Utilitys.FormatDateTime(DateTime.Now) & "," & CLRUtility.Utilitys.FormatDateTime(DateTime.Now) & ");")

        Try
            objDB.sqlExecute(strSQL.ToString, objCnn)

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

#Region " Common Query "
    ''' <summary>
    ''' Returns the next document ID (isDocOrBatch 0, from Document) or batch ID (any other value,
    ''' from DocumentBatch) for a shop and records it in MaxDocumentID. Shop 1 always continues its
    ''' stored counter. For other shops, headOrBranch 0 keeps IDs above 500000 and any other value
    ''' keeps IDs from 1 to 500000; a stored counter outside the shop's band is deleted and rebuilt
    ''' from existing rows.
    ''' </summary>
    Public Shared Function Document_GetNewDocumentIDFromMaxDocumentID(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                        ByVal docShopID As Integer, ByVal headOrBranch As Integer, ByVal isDocOrBatch As Integer) As Integer
        Dim newDocumentID As Integer
        Dim strSQL As String
        Dim dtb As DataTable
        ' This value is the boundary between the two headOrBranch bands.
        Dim maxDocID_Fix As Integer = 500000
        Dim initMaxDocID As Boolean


        strSQL = "Select MaxDocumentID as MaxDocID From MaxDocumentID Where ShopID = " & docShopID & " AND IsDocumentOrBatch = " & isDocOrBatch

        dtb = objDB.List(strSQL, objCnn)

        If dtb.Rows.Count <> 0 Then
            newDocumentID = dtb.Rows(0)("MaxDocID") + 1
            If docShopID <> 1 Then
                If headOrBranch = 0 Then
                    ' For example, with headOrBranch 0 a stored 300 gives 301, which is not above
                    ' 500000, so the row is deleted and rebuilt; a stored 500000 gives 500001 and
                    ' is kept.
                    If newDocumentID > maxDocID_Fix Then
                        initMaxDocID = False
                    Else
                        initMaxDocID = True
                    End If
                Else
                    ' In the other band the candidate must lie from 1 to 500000, so a stored
                    ' 500000 gives 500001 and forces a rebuild.
                    If newDocumentID > 0 And newDocumentID <= maxDocID_Fix Then
                        initMaxDocID = False
                    Else
                        initMaxDocID = True
                    End If
                End If

                If initMaxDocID = True Then
                    strSQL = " Delete From MaxDocumentID Where ShopID = " & docShopID & " AND IsDocumentOrBatch = " & isDocOrBatch
                    objDB.sqlExecute(strSQL, objCnn)
                End If
            Else
                initMaxDocID = False
            End If
        Else
            initMaxDocID = True
        End If

        ' A rebuild starts from the highest existing ID plus one. With no rows it starts at 500000
        ' for headOrBranch 0 and at 1 otherwise, and shop 1 also starts at 1.
        If initMaxDocID = True Then
            If isDocOrBatch = 0 Then
                strSQL = "Select Max(DocumentID) as MaxDocID, Count(DocumentID) as RowCount From Document Where ShopID = " & docShopID
            Else
                strSQL = "Select Max(DocumentBatchID) as MaxDocID, Count(DocumentBatchID) as RowCount From DocumentBatch Where ShopID = " & docShopID
            End If
            dtb = objDB.List(strSQL, objCnn)
            ' The count is tested rather than MAX, because MAX over no rows is NULL while the
            ' count is 0.
            If dtb.Rows(0)("RowCount") <> 0 Then
                newDocumentID = dtb.Rows(0)("MaxDocID") + 1
                
            Else
                If docShopID <> 1 Then
                    If headOrBranch = 0 Then
                        newDocumentID = maxDocID_Fix
                    Else
                        newDocumentID = 1
                    End If
                Else
                    newDocumentID = 1
                End If
               
            End If

            If docShopID <> 1 Then
                If headOrBranch = 0 Then
                    ' Raising anything below 500000 puts the first rebuilt ID at the start of the
                    ' band: with existing IDs up to 300 this returns 500000, and the next call
                    ' gets 500001 from the stored counter.
                    If newDocumentID < maxDocID_Fix Then
                        newDocumentID = maxDocID_Fix
                    End If
                Else
                    ' When the highest ID lies above the band, the search is repeated over IDs
                    ' below 500000. The ID becomes that maximum plus one when the sum stays below
                    ' 500000, and 1 when the shop has no such rows.
                    If newDocumentID > maxDocID_Fix Then
                        If isDocOrBatch = 0 Then
                            strSQL = "Select Max(DocumentID) as MaxDocID, Count(DocumentID) as RowCount From Document Where ShopID = " & docShopID & " AND DocumentID < " & maxDocID_Fix
                        Else
                            strSQL = "Select Max(DocumentBatchID) as MaxDocID, Count(DocumentBatchID) as RowCount From DocumentBatch Where ShopID = " & docShopID & " AND DocumentBatchID < " & maxDocID_Fix
                        End If

                        dtb = objDB.List(strSQL, objCnn)
                        If dtb.Rows(0)("RowCount") <> 0 Then
                            If dtb.Rows(0)("MaxDocID") + 1 < maxDocID_Fix Then
                                newDocumentID = dtb.Rows(0)("MaxDocID") + 1
                            End If
                        Else
                            newDocumentID = 1
                        End If
                    End If
                End If
            End If

            ' The returned ID is stored as the last one handed out, by insert after a rebuild or
            ' by update otherwise, so the next call returns this value plus one.
            strSQL = "Insert INTO MaxDocumentID(MaxDocumentID, ShopID, IsDocumentOrBatch) VALUES(" & newDocumentID & ", " & docShopID & ", " & isDocOrBatch & ")"
            objDB.sqlExecute(strSQL, objCnn)
        Else
            strSQL = " Update MaxDocumentID Set MaxDocumentID = " & newDocumentID & " Where ShopID = " & docShopID & " AND IsDocumentOrBatch = " & isDocOrBatch
            objDB.sqlExecute(strSQL, objCnn)
        End If

        Return newDocumentID

    End Function


    ''' <summary>
    ''' Returns the RequestOnlineMode setting of a document type, or 1 when no row is found or the
    ''' value is NULL.
    ''' </summary>
    Public Shared Function CheckRequestOnlineMode(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                  ByVal documentTypeID As Integer) As Integer
        Dim dtDocType As New DataTable
        Dim mode As Integer = 1
        'Check Document type setting Require-Online mode
        dtDocType = InventoryData.LoadCheckOnlineMode(objDB, objCnn, documentTypeID)

        If dtDocType.Rows.Count > 0 Then
            If Not IsDBNull(dtDocType.Rows(0)("RequestOnlineMode")) Then
                mode = dtDocType.Rows(0)("RequestOnlineMode")
            Else
                mode = 1
            End If
        End If

        Return mode

    End Function

    ''' <summary>
    ''' Passes the new order number for one template detail to InventoryData and turns any exception
    ''' into False, so the caller gets no error text.
    ''' </summary>
    Public Shared Function SetDocumentTemplateOrdering(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                       ByVal templateID As Integer, ByVal templateShopID As Integer, ByVal templateDetailID As Integer, _
                                                       ByVal orderNumber As Integer) As Boolean
        Try
            InventoryData.SetOrderingDocumentTemplate(objDB, objCnn, templateID, templateShopID, templateDetailID, orderNumber)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region " Document Setting"
    ''' <summary>
    ''' Builds one DocumentTemplateSetting_Data per row loaded for langID, in the loader's order; an
    ''' empty result gives an empty list.
    ''' </summary>
    Public Shared Function GetDocumentTemplateSetting(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer) As List(Of DocumentTemplateSetting_Data)
        Dim documentSetting As List(Of DocumentTemplateSetting_Data) = New List(Of DocumentTemplateSetting_Data)
        Dim dtb As DataTable = InventoryData.LoadDocumentTemplateSetting(objDB, objCnn, langID)
        Dim data As DocumentTemplateSetting_Data
        For i As Integer = 0 To dtb.Rows.Count - 1
            data = SetDocumentTemplateSettingData(dtb, i)
            documentSetting.Add(data)
        Next
        Return documentSetting
    End Function

    ''' <summary>
    ''' Maps one row to a setting object. A NULL documenttypename leaves the name unset, while
    ''' documenttypeid, removezeroamount, useprice and usequantity go through CInt with no NULL
    ''' check and throw on NULL. MaxLenTemplateCode is optional, and its length is 0 when the column
    ''' is absent.
    ''' </summary>
    Private Shared Function SetDocumentTemplateSettingData(ByVal dtData As DataTable, ByVal rowIndex As Integer) As DocumentTemplateSetting_Data
        Dim data As DocumentTemplateSetting_Data = New DocumentTemplateSetting_Data
        data.DocumentTypeID = CInt(dtData.Rows(rowIndex)("documenttypeid"))
        If Not IsDBNull(dtData.Rows(rowIndex)("documenttypename")) Then
            data.DocumentTypeName = CStr(dtData.Rows(rowIndex)("documenttypename"))
        End If
        data.RemoveZeroAmount = CInt(dtData.Rows(rowIndex)("removezeroamount"))
        data.UsePrice = CInt(dtData.Rows(rowIndex)("useprice"))
        data.UseQuantity = CInt(dtData.Rows(rowIndex)("usequantity"))
        If dtData.Columns.Contains("MaxLenTemplateCode") Then
            data.MaxLenTemplatecode = CInt(dtData.Rows(rowIndex)("MaxLenTemplateCode"))
        Else
            data.MaxLenTemplatecode = 0
        End If
        Return data
    End Function
    ''' <summary>
    ''' Returns the first row's setting for the type, or a new default object when nothing matches,
    ''' so the result is never Nothing and a missing setting looks like one holding default values.
    ''' </summary>
    Public Shared Function GetDocumentTemplateSettingForDocumentType(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal docTypeID As Integer, ByVal langID As Integer) As DocumentTemplateSetting_Data
        Dim dtb As DataTable = InventoryData.LoadDocumentTemplateSetting(objDB, objCnn, langID, docTypeID)
        If dtb.Rows.Count = 0 Then Return New DocumentTemplateSetting_Data
        Return SetDocumentTemplateSettingData(dtb, 0)
    End Function

    ''' <summary>
    ''' Converts each loaded row into a type ID and name; CStr throws on a NULL name, unlike
    ''' SetDocumentTemplateSettingData, which allows it.
    ''' </summary>
    Public Shared Function GetDocumentTypeForAddNewTemplateSetting(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer) As List(Of DocumentType_data)
        Dim dtb As DataTable = InventoryData.LoadDocumentTypeNotInDocumentTemplateSetting(objDB, objCnn, langID)
        Dim documentTypeList As List(Of DocumentType_data) = New List(Of DocumentType_data)
        Dim data As DocumentType_data
        For i As Integer = 0 To dtb.Rows.Count - 1
            data = New DocumentType_data
            data.DocumentTypeID = CInt(dtb.Rows(i)("DocumentTypeID"))
            data.DocumentTypeName = CStr(dtb.Rows(i)("DocumentTypeName"))
            documentTypeList.Add(data)
        Next
        Return documentTypeList
    End Function
    ''' <summary>
    ''' Adds the setting for docTypeID, then applies the template code length through the separate
    ''' update call, so the length is set only after the add has run.
    ''' </summary>
    Public Shared Sub AddNewDocumentTemplateSetting(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal docTypeID As Integer, ByVal maxLenForTemplateCode As Integer)
        InventoryData.AddNewDocumentTemplateSetting(objDB, objCnn, docTypeID)
        InventoryData.UpdateDocumentTemplateSetting(objDB, objCnn, docTypeID, maxLenForTemplateCode)
    End Sub
    Public Shared Sub UpdateDocumentTemplateSetting(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal docTypeID As Integer, ByVal maxLenForTemplateCode As Integer)
        InventoryData.UpdateDocumentTemplateSetting(objDB, objCnn, docTypeID, maxLenForTemplateCode)
    End Sub
    ''' <summary>
    ''' Returns the useprice value of the first matching setting, or 0 when the type has none, so a
    ''' missing setting reads the same as a stored 0.
    ''' </summary>
    Public Shared Function IsDocumentTemplateUsePriceColumn(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer, ByVal documentTypeID As Integer) As Integer
        Dim dtb As DataTable = InventoryData.LoadDocumentTemplateSetting(objDB, objCnn, langID, documentTypeID)
        If dtb.Rows.Count > 0 Then
            Return CInt(dtb.Rows(0)("useprice"))
        Else
            Return 0
        End If
    End Function
#End Region

#Region " Document Type Group"
    ''' <summary>
    ''' Fills listDocumentTypeGroupData with one entry per group, replacing the list the caller
    ''' passed, and turns a NULL group name into an empty string. Returns True with an empty
    ''' strResultText, or False with the exception message; after a failure the list holds the
    ''' groups read before the error.
    ''' </summary>
    Public Shared Function GetDocumentTypeGroup(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByRef listDocumentTypeGroupData As List(Of DocumentTypeGroup_Data), ByRef strResultText As String) As Boolean
        Try
            Dim documentTypeGroup_Data As DocumentTypeGroup_Data
            Dim dtb As DataTable
            listDocumentTypeGroupData = New List(Of DocumentTypeGroup_Data)

            dtb = InventoryData.LoadDocumentTypeGroup(objDB, objCnn)
            If (dtb.Rows.Count > 0) Then
                For i As Integer = 0 To dtb.Rows.Count - 1
                    documentTypeGroup_Data = New DocumentTypeGroup_Data
                    documentTypeGroup_Data.DocumentTypeGroupID = CInt(dtb.Rows(i)("DocumentTypeGroupID"))
                    If Not IsDBNull(dtb.Rows(i)("GroupName")) Then
                        documentTypeGroup_Data.DocumentTypeGroupName = CStr(dtb.Rows(i)("GroupName"))
                    Else
                        documentTypeGroup_Data.DocumentTypeGroupName = ""
                    End If
                    listDocumentTypeGroupData.Add(documentTypeGroup_Data)
                Next
            End If

            strResultText = ""
            Return True
        Catch ex As Exception
            strResultText = ex.Message
            Return False
        End Try
    End Function

#End Region
#Region " Request Document"
    ''' <summary>
    ''' Maps each loaded request-setting row to its data object. A NULL name stays unset, while the
    ''' three ID columns go through CInt and throw on NULL. Exceptions are not caught here.
    ''' </summary>
    Public Shared Function GetDocumentStockCountRequestSetting(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As List(Of DocumentStockCountRequestSetting_Data)
        Dim stockCountRequestTable As DataTable = New DataTable
        Dim stockCountRequestSetting As List(Of DocumentStockCountRequestSetting_Data) = New List(Of DocumentStockCountRequestSetting_Data)
        Dim data As DocumentStockCountRequestSetting_Data

        stockCountRequestTable = InventoryData.LoadDocumentStockCountRequestSetting(objDB, objCnn)

        If stockCountRequestTable.Rows.Count > 0 Then
            For i As Integer = 0 To stockCountRequestTable.Rows.Count - 1
                data = New DocumentStockCountRequestSetting_Data
                data.StockRequestID = CInt(stockCountRequestTable.Rows(i)("StockRequestID"))
                If Not IsDBNull(stockCountRequestTable.Rows(i)("StockRequestName")) Then
                    data.StockRequestName = CStr(stockCountRequestTable.Rows(i)("StockRequestName"))
                End If
                data.StockDocumentTypeID = CInt(stockCountRequestTable.Rows(i)("StockDocumentTypeID"))
                data.RequestDocumentTypeID = CInt(stockCountRequestTable.Rows(i)("RequestDocumentTypeID"))
                stockCountRequestSetting.Add(data)
            Next

        End If
        Return stockCountRequestSetting
    End Function


#End Region

#Region " Combobox "
    ''' <summary>
    ''' Builds the document status choices for a filter list: langID 1 gives the English labels, and
    ''' 2 or any other value gives the Thai ones. Values pair with labels index by index, with -1
    ''' meaning all. The loop bound 5 must match the six entries in each array, so adding a status
    ''' means changing both arrays and all three loops.
    ''' </summary>
    Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
        Dim textData, textDataThai As String()
        Dim valueData, valueDataThai As Integer()
        Dim list As List(Of ListItem_Data)
        Dim data As ListItem_Data
        textData = New String() {"-- All --", "Working Document", "Approved Document", "Cancel Document", "Refered Document", "Finish Document"}
        ' The display order follows the arrays, not the numbers, so 99 comes before 3 and 4.
        valueData = New Integer() {-1, 1, 2, 99, 3, 4}

        textDataThai = New String() {"-- แสดงทั้งหมด --", "แก้ไขเอกสาร", "อนุมัติเอกสาร", "ยกเลิกเอกสาร", "เคยมีการรับเอกสาร", "รับเอกสารเรียบร้อยแล้ว"}
        valueDataThai = New Integer() {-1, 1, 2, 99, 3, 4}

        list = New List(Of ListItem_Data)
        Select Case langID
            Case 1
                For i As Integer = 0 To 5
                    data = New ListItem_Data
                    data.Text = textData(i)
                    data.Value = valueData(i)
                    list.Add(data)
                Next
            Case 2
                For i As Integer = 0 To 5
                    data = New ListItem_Data
                    data.Text = textDataThai(i)
                    data.Value = valueDataThai(i)
                    list.Add(data)
                Next
            Case Else
                For i As Integer = 0 To 5
                    data = New ListItem_Data
                    data.Text = textDataThai(i)
                    data.Value = valueDataThai(i)
                    list.Add(data)
                Next
        End Select
        Return list
    End Function
    ''' <summary>
    ''' Same as Status(langID) without the entry valued 4, so its loops run to 4 over five entries.
    ''' </summary>
    Public Shared Function StatusTransfer(ByVal langID As Integer) As List(Of ListItem_Data)
        Dim textData, textDataThai As String()
        Dim valueData, valueDataThai As Integer()
        Dim list As List(Of ListItem_Data)
        Dim data As ListItem_Data
        textData = New String() {"-- All --", "Working Document", "Approved Document", "Cancel Document", "Refered Document"}
        valueData = New Integer() {-1, 1, 2, 99, 3}

        textDataThai = New String() {"-- แสดงทั้งหมด --", "แก้ไขเอกสาร", "อนุมัติเอกสาร", "ยกเลิกเอกสาร", "เคยมีการรับเอกสาร"}
        valueDataThai = New Integer() {-1, 1, 2, 99, 3}

        list = New List(Of ListItem_Data)
        Select Case langID
            Case 1
                For i As Integer = 0 To 4
                    data = New ListItem_Data
                    data.Text = textData(i)
                    data.Value = valueData(i)
                    list.Add(data)
                Next
            Case 2
                For i As Integer = 0 To 4
                    data = New ListItem_Data
                    data.Text = textDataThai(i)
                    data.Value = valueDataThai(i)
                    list.Add(data)
                Next
            Case Else
                For i As Integer = 0 To 4
                    data = New ListItem_Data
                    data.Text = textDataThai(i)
                    data.Value = valueDataThai(i)
                    list.Add(data)
                Next
        End Select
        Return list
    End Function
    ''' <summary>
    ''' Returns the same six labels and values as Status(langID).
    ''' </summary>
    Public Shared Function StatusForPORO(ByVal langID As Integer) As List(Of ListItem_Data)
        Dim textData, textDataThai As String()
        Dim valueData, valueDataThai As Integer()
        Dim list As List(Of ListItem_Data)
        Dim data As ListItem_Data
        textData = New String() {"-- All --", "Working Document", "Approved Document", "Cancel Document", "Refered Document", "Finish Document"}
        valueData = New Integer() {-1, 1, 2, 99, 3, 4}

        textDataThai = New String() {"-- แสดงทั้งหมด --", "แก้ไขเอกสาร", "อนุมัติเอกสาร", "ยกเลิกเอกสาร", "เคยมีการรับเอกสาร", "รับเอกสารเรียบร้อยแล้ว"}
        valueDataThai = New Integer() {-1, 1, 2, 99, 3, 4}

        list = New List(Of ListItem_Data)
        Select Case langID
            Case 1
                For i As Integer = 0 To 5
                    data = New ListItem_Data
                    data.Text = textData(i)
                    data.Value = valueData(i)
                    list.Add(data)
                Next
            Case 2
                For i As Integer = 0 To 5
                    data = New ListItem_Data
                    data.Text = textDataThai(i)
                    data.Value = valueDataThai(i)
                    list.Add(data)
                Next
            Case Else
                For i As Integer = 0 To 5
                    data = New ListItem_Data
                    data.Text = textDataThai(i)
                    data.Value = valueDataThai(i)
                    list.Add(data)
                Next
        End Select
        Return list
    End Function
    ''' <summary>
    ''' Returns three choices, a -1 prompt and the values 2 and 3, whose labels depend on action:
    ''' SearchPRForCreatePO uses the PR set and every other action the PO set. As in Status, any
    ''' langID other than 1 gives Thai.
    ''' </summary>
    Public Shared Function Status(ByVal langID As Integer, ByVal action As ActionForm) As List(Of ListItem_Data)
        Dim textData, textDataThai As String()
        Dim valueData, valueDataThai As Integer()
        Dim list As List(Of ListItem_Data)
        Dim data As ListItem_Data
        Select Case action
            Case ActionForm.SearchPRForCreatePO
                textData = New String() {"Select :", "Not Refered Document", "PR "}
                valueData = New Integer() {-1, 2, 3}

                textDataThai = New String() {"เลือก :", "ยังไม่เคยนำไปสร้างเอกสาร", "เอกสารสร้างสั่งซื้อไปแล้ว"}
                valueDataThai = New Integer() {-1, 2, 3}
            Case Else
                textData = New String() {"Select :", "Not Refered Document", "PO "}
                valueData = New Integer() {-1, 2, 3}

                textDataThai = New String() {"เลือก :", "ยังไม่เคยมีการรับเอกสาร", "เอกสารค้างรับสินค้า"}
                valueDataThai = New Integer() {-1, 2, 3}

        End Select

        list = New List(Of ListItem_Data)
        Select Case langID
            Case 1
                For i As Integer = 0 To 2
                    data = New ListItem_Data
                    data.Text = textData(i)
                    data.Value = valueData(i)
                    list.Add(data)
                Next
            Case 2
                For i As Integer = 0 To 2
                    data = New ListItem_Data
                    data.Text = textDataThai(i)
                    data.Value = valueDataThai(i)
                    list.Add(data)
                Next
            Case Else
                For i As Integer = 0 To 2
                    data = New ListItem_Data
                    data.Text = textDataThai(i)
                    data.Value = valueDataThai(i)
                    list.Add(data)
                Next
        End Select
        Return list
    End Function
#End Region

End Class
