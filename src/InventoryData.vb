' Builds SQL text for inventory, document, staff, vendor, permission and settings lookups by
' joining caller-supplied IDs into query strings. Each query goes to the CDBUtil object's List,
' which returns a DataTable for reads, or to sqlExecute for writes, on the caller's open
' MySqlConnection. Every member is Shared and the class has no fields, so the caller owns the
' helper, the connection and any transaction around them. Several methods treat -1, 0 or
' non-positive IDs as "no filter" and drop the matching WHERE condition. ToIdList is the one
' private helper: it cleans a comma-separated ID string before it goes into an IN clause.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Friend Class InventoryData

    ''' <summary>
    ''' Reads only the RequestOnlineMode column of DocumentTypeProperty for the given document type.
    ''' </summary>
    Friend Shared Function LoadCheckOnlineMode(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal documentTypeId As Integer) As DataTable
        Dim strSelect As New StringBuilder()
        strSelect.Append("SELECT RequestOnlineMode FROM DocumentTypeProperty WHERE documenttypeid=" & documentTypeId)
        Return objDB.List(strSelect.ToString, objCnn)
    End Function

    ''' <summary>
    ''' Stores orderNumber as templateordering on the documenttemplatedetail row matched on all
    ''' three IDs together; sqlExecute's result is not used.
    ''' </summary>
    Friend Shared Sub SetOrderingDocumentTemplate(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal templateID As Integer, ByVal templateShopID As Integer, ByVal templateDetailID As Integer, ByVal orderNumber As Integer)
        Dim strSelect As New StringBuilder()
        strSelect.Append("UPDATE documenttemplatedetail SET templateordering=" & orderNumber & " WHERE TemplateID=" & templateID & " AND TemplateShopID=" & templateShopID & " AND TemplateDetailID=" & templateDetailID & "")
        objDB.sqlExecute(strSelect.ToString, objCnn)
    End Sub

    ''' <summary>
    ''' With invID 1 there is no WHERE, so every distinct inventory view is listed. Any other value
    ''' restricts the list to rows whose ViewFromProductLevelID and inventoryid both equal invID.
    ''' For example, invID 5 gives "... from inventoryview  where ViewFromProductLevelID=5 and
    ''' inventoryid=5 order by inventoryname".
    ''' </summary>
    Friend Shared Function LoadInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal invID As Integer) As DataTable
        Dim strSelect As New StringBuilder()
        Dim strCon As String = ""
        Dim dt As DataTable
        If invID = 1 Then
            strCon = ""
        Else
            strCon = " where ViewFromProductLevelID=" & invID & " and inventoryid=" & invID & ""
        End If
        ' The ORDER BY is added after the optional WHERE so it ends the statement in both
        ' branches.
        strCon = strCon & " order by inventoryname"

        strSelect.Append("select distinct inventoryid,inventoryname from inventoryview " & strCon)
        dt = objDB.List(strSelect.ToString, objCnn)
        Return dt
    End Function

    ''' <summary>
    ''' Filters to inventories the staff role may access through staffroleaccessinventory. Unlike
    ''' the overload without a role, invID 1 still adds a ViewFromProductLevelID=1 condition, and
    ''' only invID 0 or below drops the extra filter. For example, invID 0 with role 4 gives "...
    ''' WHERE b.StaffRoleID=4  order by a.inventoryname".
    ''' </summary>
    Friend Shared Function LoadInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal invID As Integer, ByVal staffRoleID As Integer) As DataTable
        Dim strCon, strSelect As String
        Select Case invID
            Case Is <= 0
                strCon = " "
            Case 1
                strCon = " AND a.ViewFromProductLevelID=" & invID & ""
            Case Else
                strCon = " AND a.ViewFromProductLevelID=" & invID & " and a.inventoryid=" & invID & ""
        End Select
        strSelect = "SELECT Distinct a.InventoryID, a.InventoryName " & _
                    " FROM inventoryview a INNER JOIN staffroleaccessinventory b ON a.inventoryid=b.ProductLevelID" & _
                    " WHERE b.StaffRoleID=" & staffRoleID & strCon & " order by a.inventoryname"
        Return objDB.List(strSelect, objCnn)
    End Function

    ''' <summary>
    ''' The ordering text is placed directly after ORDER BY. It is used only when it is non-empty
    ''' and made up solely of word characters, whitespace, dots and commas; anything else falls back
    ''' to InventoryName. "inventoryname desc" is kept, while "name;x" fails on the semicolon. A
    ''' Nothing value also falls back, because VB treats Nothing = "" as True.
    ''' </summary>
    Friend Shared Function LoadInventoryViewForStock(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal ordering As String) As DataTable
        Dim orderParam As String
        If ordering = "" OrElse Not Regex.IsMatch(ordering, "^[\w\s\.,]+$") Then
            orderParam = " InventoryName "
        Else
            orderParam = ordering
        End If
        ' Only rows with viewtype 1 in staffroleviewinventory count for this role.
        Dim strSelect As String = "SELECT DISTINCT a.staffroleid, b.InventoryID as inventoryid,a.viewtype,b.inventoryname " &
                                  "FROM staffroleviewinventory a INNER JOIN inventoryview b ON a.productlevelid=b.inventoryid" &
                                  " WHERE a.staffroleid=" & staffRoleID & " AND a.viewtype=1 ORDER BY " & orderParam
        Dim dt As DataTable = objDB.List(strSelect, objCnn)
        Return dt
    End Function

    ''' <summary>
    ''' The subquery collects the MasterShopLink of every non-deleted level the role may view with
    ''' viewtype 1. The outer query then returns the non-deleted ProductLevel rows whose MasterShop
    ''' is one of those links.
    ''' </summary>
    Friend Shared Function LoadInventoryGroupByMasterShopForStock(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer) As DataTable
        Dim strSelect As String = "Select ProductLevelID, ProductLevelName, MasterShop From ProductLevel " & _
                                  "Where MasterShop IN (SELECT Distinct pl.MasterShopLink          " & _
                                  " FROM ProductLevel pl, staffroleviewinventory a            " & _
                                  " WHERE a.staffroleid=" & staffRoleID & " AND a.viewtype=1" & _
                                  " AND a.productlevelid = pl.ProductLevelID AND pl.Deleted = 0)" & _
                                           " AND  Deleted = 0 Order By ProductLevelID, ProductLevelName "
        Dim dt As DataTable = objDB.List(strSelect, objCnn)
        Return dt
    End Function

    ''' <summary>
    ''' masterShopID is a comma-separated list of product level IDs. If ToIdList keeps any of them,
    ''' their distinct MasterShop values become a MasterShopLink IN filter. If nothing survives, or
    ''' the lookup finds no rows, no master-shop filter is applied and every viewable inventory is
    ''' returned.
    ''' </summary>
    Friend Shared Function LoadInventoryByMasterShopForStock(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal masterShopID As String) As DataTable
        Dim strFilterMasterShop As String = ""
        Dim strSelect As String
        Dim dt As DataTable
        ' For example, "3, 7,x" becomes "3,7", so only parsed integers reach the IN list.
        Dim strIdList As String = ToIdList(masterShopID)
        If strIdList <> "" Then
            strSelect = "Select Distinct MasterShop From ProductLevel " & _
                        "Where ProductLevelID IN (" & strIdList & ") "
            dt = objDB.List(strSelect, objCnn)
            strFilterMasterShop = ""
            ' Each MasterShop value is followed by ", ". Rows holding 10 and 12 build "10, 12, ".
            For intRow As Integer = 0 To dt.Rows.Count - 1
                strFilterMasterShop = strFilterMasterShop & (dt.Rows(intRow).Item("MasterShop") & ", ")
            Next
            If strFilterMasterShop <> "" Then
                ' Mid keeps all but the last two characters, which drops the trailing ", ". "10,
                ' 12, " becomes " AND MasterShopLink IN (10, 12) ".
                strFilterMasterShop = " AND MasterShopLink IN (" & Mid(strFilterMasterShop, 1, Len(strFilterMasterShop) - 2) & ") "
            End If
        End If

        ' Keeps only non-deleted levels with IsInv 1 and MasterShop 0 that the role may view.
        ' Sorting by MasterShopLink first keeps inventories of the same link together.
        strSelect = "Select pl.ProductLevelID, pl.ProductLevelName, pl.MasterShopLink " & _
                     "FROM ProductLevel pl, staffroleviewinventory a  " & _
                     "WHERE a.staffroleid=" & staffRoleID & " AND a.viewtype=1 " & _
                     "AND a.productlevelid = pl.ProductLevelID AND pl.Deleted = 0 AND  pl.IsInv = 1 " & _
                     "AND pl.MasterShop = 0 " & strFilterMasterShop & _
                     " Order By MasterShopLink, ProductLevelName "
        Return objDB.List(strSelect, objCnn)
    End Function

    ''' <summary>
    ''' Nothing returns an empty string. Otherwise each comma-separated piece is trimmed and kept
    ''' only if Integer.TryParse accepts it, and the kept piece is rewritten from the parsed value.
    ''' For example, " 4,abc, 09" gives "4,9", and an empty input gives "" because its single empty
    ''' piece fails to parse.
    ''' </summary>
    Private Shared Function ToIdList(ByVal ids As String) As String
        Dim parts As New List(Of String)
        If ids Is Nothing Then Return ""
        Dim id As Integer
        For Each item As String In ids.Split(","c)
            If Integer.TryParse(item.Trim(), id) Then parts.Add(id.ToString())
        Next
        Return String.Join(",", parts)
    End Function

    ''' <summary>
    ''' Lists every distinct inventory view except invID itself.
    ''' </summary>
    Friend Shared Function LoadToInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal invID As Integer) As DataTable
        Dim strSelect As New StringBuilder()
        strSelect.Append("select distinct inventoryid,inventoryname from inventoryview where inventoryid <>" & invID & " order by inventoryname")
        Return objDB.List(strSelect.ToString, objCnn)
    End Function

    ''' <summary>
    ''' Lists views reachable from invID (ViewFromProductLevelID equal to invID) that the role may
    ''' access, leaving out invID itself.
    ''' </summary>
    Friend Shared Function LoadToInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal invID As Integer, ByVal staffRoleID As Integer) As DataTable
        Dim strSelect As New StringBuilder()
        strSelect.Append("SELECT inventoryid,inventoryname FROM inventoryview a INNER JOIN staffroleaccessinventory b ON a.inventoryid=b.ProductLevelID WHERE b.StaffRoleID=" & staffRoleID & " AND a.ViewFromProductLevelID=" & invID & " And a.inventoryid <>" & invID & " order by a.inventoryname")
        Return objDB.List(strSelect.ToString, objCnn)
    End Function

    ''' <summary>
    ''' Passes 0 as the type, which the other overload reads as "no document type filter".
    ''' </summary>
    Friend Shared Function LoadDocumentTemplateSetting(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer) As DataTable
        Return LoadDocumentTemplateSetting(objDB, objCnn, langID, 0)

    End Function

    ''' <summary>
    ''' Only DocumentType rows for ShopID 1 that are not deleted and are in the given language are
    ''' joined to their template settings. A non-zero documentTypeID narrows the result to that one
    ''' type; for example, 17 appends " AND dt.DocumentTypeID = 17".
    ''' </summary>
    Friend Shared Function LoadDocumentTemplateSetting(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer, ByVal documentTypeID As Integer) As DataTable
        Dim strSQL As String = "Select dts.*, dt.DocumentTypeName From DocumentType dt, DocumentTemplateSetting dts Where dt.LangID = " & _
                                langID & " AND dt.DocumentTypeID = dts.DocumentTypeID AND dt.ShopID = 1 AND dt.Deleted = 0 "

        If documentTypeID <> 0 Then strSQL &= " AND dt.DocumentTypeID = " & documentTypeID
        Return objDB.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' The LEFT OUTER JOIN with dts.DocumentTypeID IS NULL keeps only types that have no
    ''' DocumentTemplateSetting row yet. Once AddNewDocumentTemplateSetting inserts a row for a
    ''' type, that type drops out of this list. Candidates are add/reduce types plus the listed IDs.
    ''' </summary>
    Friend Shared Function LoadDocumentTypeNotInDocumentTemplateSetting(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer) As DataTable
        Dim strSQL As String = "Select dt.DocumentTypeID, dt.DocumentTypeName From DocumentType dt LEFT OUTER JOIN DocumentTemplateSetting dts ON dt.DocumentTypeID = dts.DocumentTypeID Where dt.LangID = " & _
                                langID & " AND dt.ShopID = 1 AND dt.Deleted = 0 AND (dt.IsAddReduceDoc =1 OR  dt.DocumentTypeID IN (1,3,46,17,12,39,63)) AND dts.DocumentTypeID IS NULL Order By DocumentTypeID "
        Return objDB.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' staffId -1 lists every staff row. "Where 1=1" lets the optional condition always begin with
    ''' And.
    ''' </summary>
    Friend Shared Function LoadStaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffId As Integer) As DataTable
        Dim sqlQuery As String = ""
        Dim strCon As String = ""
        If staffId <> -1 Then
            strCon = " And StaffID=" & staffId
        End If
        sqlQuery = "select StaffID,StaffRoleID,StaffCode,StaffFirstName,StaffLastName from staffs Where 1=1 " & strCon
        Return objDB.List(sqlQuery, objCnn)
    End Function

    ''' <summary>
    ''' -1 for VendorGroupID or VendorID drops that filter. Because of the inner join, vendors
    ''' without a provinces row in LangID are left out. For example, (-1, 8, 1) gives "... where 0=0
    ''' AND a.VendorID=8 and b.LangID=1".
    ''' </summary>
    Friend Shared Function LoadVendorInfo(ByVal objdb As CDBUtil, ByVal objCnn As MySqlConnection, ByVal VendorGroupID As Integer, ByVal VendorID As Integer, ByVal LangID As Integer) As DataTable
        Dim strCon As String = ""
        If VendorGroupID <> -1 Then
            strCon = strCon & " AND a.vendorgroupid=" & VendorGroupID
        End If
        If VendorID <> -1 Then
            strCon = strCon & " AND a.VendorID=" & VendorID
        End If
        Return objdb.List("select a.*,b.ProvinceName as VendorProvinceName from vendors a inner join provinces b on a.VendorProvince=b.ProvinceID where 0=0 " & strCon & " and b.LangID=" & LangID, objCnn)
    End Function

    ''' <summary>
    ''' invId is matched against CompanyID. The b.LangID test sits in WHERE rather than ON, so a
    ''' company whose province has no row in that language is filtered out despite the left join.
    ''' </summary>
    Friend Shared Function LoadCompanyInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal invId As Integer, ByVal langId As Integer) As DataTable
        Dim sqlQuery As String = ""
        Dim dt As DataTable
        sqlQuery = "select a.*,b.ProvinceName "
        sqlQuery &= " from companyprofile a left join provinces b on a.CompanyProvince = b.ProvinceID"
        sqlQuery &= " where b.LangID = " & langId & " And a.CompanyID=" & invId
        dt = objDB.List(sqlQuery, objCnn)
        Return dt
    End Function

    Friend Shared Function LoadAccountDataInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal accountID As Integer, ByVal langID As Integer) As DataTable
        Dim strSQL As String
        ' Here LangID is part of the ON clause, so the account row is still returned with a null
        ' ProvinceName when no province matches.
        strSQL = "Select a.*, p.ProvinceName From AccountData a LEFT OUTER JOIN Provinces p ON a.AccountProvince = p.ProvinceID AND p.LangID = " & langID & " Where a.AccountID = " & accountID
        Return objDB.List(strSQL, objCnn)
    End Function

    Friend Shared Function LoadProvinces(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal provinceId As Integer, ByVal langId As Integer) As DataTable
        Dim sqlQuery As String = ""
        Dim dt As New DataTable
        ' Returns the province row for one ID and language.
        sqlQuery = "select * from provinces where ProvinceID=" & provinceId & " and langid=" & langId
        dt = objDB.List(sqlQuery, objCnn)
        Return dt
    End Function

    ''' <summary>
    ''' invId -1 lists every non-deleted product level; any other value returns at most that level.
    ''' </summary>
    Friend Shared Function LoadInventoryInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal invId As Integer) As DataTable
        Dim sqlQuery As String = ""
        Dim dt As DataTable
        Dim strCon As String = ""
        If invId <> -1 Then
            strCon = " And ProductlevelId=" & invId
        End If
        sqlQuery = "Select ProductLevelId,ProductLevelCode,ProductLevelName From ProductLevel Where Deleted=0" & strCon
        dt = objDB.List(sqlQuery, objCnn)
        Return dt
    End Function

    Friend Shared Function LoadInventoryViewInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal invId As Integer) As DataTable
        Dim sqlQuery As String = ""
        Dim dt As DataTable
        ' Looks up a single inventory view by its inventoryid.
        sqlQuery = "SELECT inventoryid,inventoryname FROM inventoryview WHERE inventoryid=" & invId
        dt = objDB.List(sqlQuery, objCnn)
        Return dt
    End Function

    Friend Shared Function LoadInventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sqlQuery As String = ""
        Dim dt As DataTable
        ' Lists levels flagged IsInv 1 that are not deleted.
        sqlQuery = "SELECT ProductLevelID,ProductLevelCode,ProductLevelName FROM ProductLevel  WHERE IsInv=1 and Deleted=0"
        dt = objDB.List(sqlQuery, objCnn)
        Return dt
    End Function

    Friend Shared Function LoadInventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer) As DataTable
        Dim sqlQuery As String = ""
        Dim dt As DataTable

        ' The join condition is in WHERE because the inner join has no ON. Unlike the overload
        ' without a role, this query has no IsInv or Deleted test.
        sqlQuery = "select distinct bb.productlevelid,bb.productlevelcode,bb.productlevelname" & _
        " from staffroleaccessinventory aa inner join productlevel bb" & _
        " where aa.productlevelid=bb.productlevelid and aa.staffroleid=" & staffRoleID
        dt = objDB.List(sqlQuery, objCnn)
        Return dt
    End Function

    ''' <summary>
    ''' Returns 1 only when the first row's headOrbranch equals 1; 0 and any other value give 0.
    ''' With no rows the function reaches End Function without a Return and yields the Integer
    ''' default 0, so the result is always 0 or 1.
    ''' </summary>
    Friend Shared Function LoadProperty(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As Integer
        Dim sqlQuery As String = ""
        Dim dt As New DataTable

        sqlQuery = "SELECT headOrbranch FROM property"

        dt = objDB.List(sqlQuery, objCnn)

        If (dt.Rows.Count > 0) Then
            If dt.Rows(0).Item("headOrbranch") = 0 Then
                Return 0
            ElseIf dt.Rows(0).Item("headOrbranch") = 1 Then
                Return 1
            Else
                Return 0
            End If

        End If
    End Function

    Friend Shared Function GetInventoryProperty(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal propertyID As Integer) As DataTable
        Dim sqlQuery As String = ""
        ' Reads one property of ProgramTypeID 3 with KeyID 1 by its PropertyID.
        sqlQuery = "select * from ProgramPropertyValue where ProgramTypeID=3 and PropertyID = " & propertyID & " and KeyID=1"
        Return objDB.List(sqlQuery, objCnn)
    End Function

    Friend Shared Function LoadReceiveSetting(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim dtReceiveSetting As DataTable
        Dim sqlStr As String = ""
        ' Fetches a fixed set of property IDs in one query. A property with no stored row simply
        ' has no row here, so readers must match rows by PropertyID rather than by position.
        sqlStr = "select PropertyID,PropertyValue from ProgramPropertyValue where ProgramTypeID=3 and PropertyID in(3,4,9,11,12,13,15) and KeyID=1"

        dtReceiveSetting = objDB.List(sqlStr, objCnn)

        Return dtReceiveSetting
    End Function

    Friend Shared Function LoadDocumentType(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        ' The language is fixed at LangID 2 rather than passed in.
        Return objDB.List("select distinct documenttypeid,documenttypename from documenttype where Langid=2", objCnn)
    End Function

    Friend Shared Function LoadDocumentTypeGroup(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Return objDB.List("select DocumentTypeGroupID,GroupName from documenttypegroup order by ordering", objCnn)
    End Function

    ''' <summary>
    ''' Sets currentaccessstaff to 0 on every document held by staffID. Any exception from
    ''' sqlExecute is caught and reported as False instead of being thrown.
    ''' </summary>
    Friend Shared Function ClearCurrentStaffAccessDocument(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer) As Boolean
        Try
            Dim strSQL As String
            strSQL = "update document set currentaccessstaff=0  where currentaccessstaff=" & staffID
            objDB.sqlExecute(strSQL, objCnn)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each ID adds its filter only when above 0. With both at 0 or below, the update reaches every
    ''' document row. For example, (5, 0) gives "update document set currentaccessstaff=0 where 0=0
    ''' and currentaccessstaff=5".
    ''' </summary>
    Friend Shared Function ClearCurrentStaffAccessDocument(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffId As Integer, ByVal documenttypeId As Integer) As Boolean
        Try
            Dim strSQL, strCon As String
            strCon = ""
            If staffId > 0 Then
                strCon = strCon & " and currentaccessstaff=" & staffId
            End If
            If documenttypeId > 0 Then
                strCon = strCon & " and documenttypeid=" & documenttypeId
            End If
            strSQL = "update document set currentaccessstaff=0 where 0=0" & strCon
            objDB.sqlExecute(strSQL, objCnn)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Does the same for documentbatch rows held by staffID, returning False on any exception.
    ''' </summary>
    Friend Shared Function ClearCurrentStaffAccessDocumentBatch(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer) As Boolean
        Try
            Dim strSQL As String
            strSQL = "update documentbatch set currentaccessstaff=0  where currentaccessstaff=" & staffID
            objDB.sqlExecute(strSQL, objCnn)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With no staff filter, every documentbatch row is released.
    ''' </summary>
    Friend Shared Function ClearCurrentStaffAccessDocumentBatch(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As Boolean
        Try
            Dim strSQL As String
            strSQL = "update documentbatch set currentaccessstaff=0"
            objDB.sqlExecute(strSQL, objCnn)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Shared Function LoadDocumentTypeInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal docTypeParent As Integer) As DataTable
        ' docTypeParent is matched against documenttypeid.
        Return objDB.List("select comefromdocumenttypeid,description from documenttypeproperty where documenttypeid=" & docTypeParent, objCnn)
    End Function

    ''' <summary>
    ''' Returns a DataSet with two named tables. PermissionGroup holds the category 5 groups in
    ''' langID, ordered by permissiongrouporder. PermissionItem holds the items granted to the staff
    ''' role in those groups that have a non-empty URL, ordered by group and then item order. The
    ''' tables share permissiongroupid, but no DataRelation links them.
    ''' </summary>
    Friend Shared Function LoadPermissionItemInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal langID As Integer) As DataSet
        Dim ds As New DataSet
        Dim dtPermissionGroup As New DataTable
        Dim dtPermissionItem As New DataTable
        Dim sqlQuery As String = ""
        sqlQuery = "select pg.permissiongroupid,pgn.permissiongroupname " & _
        " from permissiongroup pg inner join permissiongroupname pgn on " & _
        " pg.permissiongroupid=pgn.permissiongroupid " & _
        " where(pg.permissioncategoryid = 5 And pgn.langid =" & langID & " And pg.deleted = 0) " & _
        " order by pg.permissiongrouporder "
        dtPermissionGroup = objDB.List(sqlQuery, objCnn)
        ' The table names are set before the tables are added, so readers can fetch them by name
        ' from the DataSet.
        dtPermissionGroup.TableName = "PermissionGroup"

        sqlQuery = "select pt.permissionitemid,pt.permissiongroupid,pt.permissionitemurl,pt.permissionitemidparent,ptn.permissionitemname,pt.PermissionItemOrder " & _
        " from permissionitem pt inner join permissionitemname ptn on pt.permissionitemid=ptn.permissionitemid " & _
        " inner join staffpermission sp on pt.permissionitemid=sp.permissionitemid " & _
        " where pt.deleted=0 and ptn.langid=" & langID & _
        " and pt.permissiongroupid in" & _
        "    (select permissiongroupid from permissiongroup where permissioncategoryid=5 and deleted=0) " & _
        " and sp.staffroleid=" & staffRoleID & _
        " and (pt.permissionitemurl is not null and pt.permissionitemurl <> '') " & _
        " order by pt.permissiongroupid, pt.permissionitemorder"
        dtPermissionItem = objDB.List(sqlQuery, objCnn)
        dtPermissionItem.TableName = "PermissionItem"

        ds.Tables.Add(dtPermissionGroup)
        ds.Tables.Add(dtPermissionItem)
        Return ds
    End Function

    Friend Shared Function LoadIPConnection(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer) As DataTable
        Dim sWhere As String = ""
        ' shopID -1 returns the connection columns of every product level; any other value returns
        ' only that level.
        If shopID = -1 Then
            sWhere = ""
        Else
            sWhere = sWhere & " where productlevelid=" & shopID & ""
        End If
        Return objDB.List("select productlevelid,productlevelcode,productlevelname,databasename,ipaddress from productlevel" & sWhere, objCnn)
    End Function

    Friend Shared Function LoadDocumentStockCountRequestSetting(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
        Dim sWhere As String = ""
        ' Returns every row and column of DocumentStockCountRequestSetting.
        sWhere = "select * from DocumentStockCountRequestSetting"
        Return objDB.List(sWhere, objCnn)
    End Function

    ''' <summary>
    ''' Replaces the ProgramTypeID 3, PropertyID 999 value by deleting it and then inserting one
    ''' row. If the insert fails after the delete, the property is left absent. The path is stored
    ''' in PropertyTextValue, with PropertyValue 0 and KeyID 1.
    ''' </summary>
    Friend Shared Function SaveInventoryPhysicalPathInProgramProperty(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal inventoryPath As String) As Integer
        Dim strSQL As String = "Delete From ProgramPropertyValue Where ProgramTypeID = " & 3 & " AND PropertyID = " & 999
        objDB.sqlExecute(strSQL, objCnn)
        ' The path passes through ReplaceSuitableStringForSQL before it is placed between single
        ' quotes.
        strSQL = "Insert INTO ProgramPropertyValue(ProgramTypeID, PropertyID, KeyID, PropertyValue, PropertyTextValue) " & _
                 "VALUES(" & 3 & ", " & 999 & ", 1, 0, '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(inventoryPath) & "') "
        objDB.sqlExecute(strSQL, objCnn)

    End Function

    Friend Shared Function UpdateDocumentTemplateSetting(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal docType As Integer, ByVal maxLenTemplateCode As Integer) As Integer
        Dim strSQL As String
        Dim strFields As String = ""
        ' The column check lets the same code run whether or not the table has MaxLenTemplateCode.
        If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(objDB, objCnn, "DocumentTemplateSetting", "MaxLenTemplateCode") Then
            strFields &= ", MaxLenTemplateCode = " & maxLenTemplateCode & " "
        End If

        ' Setting DocumentTypeID to its own value gives SET a first item, so the optional
        ' comma-led field can follow it. Without that field the update leaves the values
        ' unchanged. For example, docType 12 with 8 gives "Update DocumentTemplateSetting Set
        ' DocumentTypeID = 12, MaxLenTemplateCode = 8  Where DocumentTypeID = 12".
        strSQL = "Update DocumentTemplateSetting Set DocumentTypeID = " & docType & strFields & " Where DocumentTypeID = " & docType
        objDB.sqlExecute(strSQL, objCnn)
    End Function

    Friend Shared Function AddNewDocumentTemplateSetting(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal docType As Integer) As Integer
        Dim strSQL As String
        Dim dt As DataTable
        Dim strPrice As String
        ' Types 46, 39 and 1 start with UsePrice 1; every other type gets 0.
        Select Case docType
            Case 46, 39
                strPrice = "1"
            Case 1
                strPrice = "1"
            Case Else
                strPrice = "0"
        End Select

        strSQL = "Select * From DocumentTemplateSetting Where DocumentTypeID = " & docType
        dt = objDB.List(strSQL, objCnn)
        ' A row is inserted only when none exists for the type, so repeated calls do not add
        ' duplicates. UseQuantity always starts at 1. The check and the insert run as two separate
        ' statements.
        If dt.Rows.Count = 0 Then
            strSQL = "INSERT INTO DocumentTemplateSetting(DocumentTypeID, UsePrice, UseQuantity) " & _
                    "VALUES(" & docType & ", " & strPrice & ", 1) "
            objDB.sqlExecute(strSQL, objCnn)
        End If
    End Function
End Class
