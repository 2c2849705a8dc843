' Shared helpers that call the InventoryData loaders and turn the returned DataTable rows into
' Shop_Data lists or result objects. Null names, codes and addresses usually become empty strings.
' Every query method receives a CDBUtil and a MySqlConnection and passes them straight to the
' loader, and none of them opens or closes the connection. Errors are reported in different ways.
' The list-returning view methods have no Try, so exceptions reach the caller. ShopInfo, the
' Boolean GetInventoryView and InventoryDefault return False and put the message in a ByRef
' string. GetIPConnection returns whatever list it has built together with a message. The file
' also reads inventory property settings, clears staff document-access records and pings a host.
Imports POSMySQL.POSControl
Imports System.Net.NetworkInformation
Imports System.Web

<Serializable()> _
Partial Public Class Shops

    ''' <summary>
    ''' Maps the inventoryid and inventoryname columns to ProductLevelID and ProductLevelName. An
    ''' empty table gives an empty list rather than Nothing. A DBNull inventoryid makes CInt throw,
    ''' and that exception reaches the caller.
    ''' </summary>
    Public Shared Function GetInventoryView(objDB As CDBUtil, _
                                         objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                         invID As Integer) As List(Of Shop_Data)

        Dim dtData As DataTable
        Dim invData As Shop_Data
        Dim ls_inventory As List(Of Shop_Data) = New List(Of Shop_Data)
        dtData = InventoryData.LoadInventoryView(objDB, objCnn, invID)

        If dtData.Rows.Count > 0 Then
            For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
                invData = New Shop_Data
                invData.ProductLevelID = CInt(dtData.Rows(i)("inventoryid"))
                If Not IsDBNull(dtData.Rows(i)("inventoryname")) Then
                    invData.ProductLevelName = CStr(dtData.Rows(i)("inventoryname"))
                Else
                    invData.ProductLevelName = ""
                End If
                ls_inventory.Add(invData)
            Next
        End If

        Return ls_inventory

    End Function

    ''' <summary>
    ''' staffRoleID is only passed on to the loader. The row mapping is the same as in the
    ''' invID-only overload.
    ''' </summary>
    Public Shared Function GetInventoryView(objDB As CDBUtil, _
                                         objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                         invID As Integer, _
                                         staffRoleID As Integer) As List(Of Shop_Data)

        Dim dtData As DataTable
        Dim invData As Shop_Data
        Dim ls_inventory As List(Of Shop_Data) = New List(Of Shop_Data)
        dtData = InventoryData.LoadInventoryView(objDB, objCnn, invID, staffRoleID)

        If dtData.Rows.Count > 0 Then
            For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
                invData = New Shop_Data
                invData.ProductLevelID = CInt(dtData.Rows(i)("inventoryid"))
                If Not IsDBNull(dtData.Rows(i)("inventoryname")) Then
                    invData.ProductLevelName = CStr(dtData.Rows(i)("inventoryname"))
                Else
                    invData.ProductLevelName = ""
                End If
                ls_inventory.Add(invData)
            Next
        End If

        Return ls_inventory

    End Function

    ''' <summary>
    ''' Passes an empty ordering string to the four-argument overload.
    ''' </summary>
    Public Shared Function GetInventoryViewForStock(objDB As CDBUtil, _
                                         objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                         staffRoleID As Integer) As List(Of Shop_Data)
        Return GetInventoryViewForStock(objDB, objCnn, staffRoleID, "")
    End Function

    ''' <summary>
    ''' ordering goes to the loader unchanged and is not checked here. The rows are mapped from
    ''' inventoryid and inventoryname as in GetInventoryView.
    ''' </summary>
    Public Shared Function GetInventoryViewForStock(objDB As CDBUtil, _
                                         objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                         staffRoleID As Integer, _
                                         ordering As String) As List(Of Shop_Data)

        Dim dtData As DataTable
        Dim invData As Shop_Data
        Dim ls_inventory As List(Of Shop_Data) = New List(Of Shop_Data)
        dtData = InventoryData.LoadInventoryViewForStock(objDB, objCnn, staffRoleID, ordering)

        If dtData.Rows.Count > 0 Then
            For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
                invData = New Shop_Data
                invData.ProductLevelID = CInt(dtData.Rows(i)("inventoryid"))
                If Not IsDBNull(dtData.Rows(i)("inventoryname")) Then
                    invData.ProductLevelName = CStr(dtData.Rows(i)("inventoryname"))
                Else
                    invData.ProductLevelName = ""
                End If
                ls_inventory.Add(invData)
            Next
        End If

        Return ls_inventory

    End Function

    
    ''' <summary>
    ''' Keeps every row whose MasterShop is non-zero, but only the first row whose MasterShop is 0.
    ''' For example, MasterShop values 0, 5, 0, 7 produce three items: the rows holding 0, 5 and 7,
    ''' with the second 0 dropped. Which zero row survives therefore depends on the row order the
    ''' loader returns. This method reads the ProductLevelID and ProductLevelName columns instead of
    ''' inventoryid and inventoryname.
    ''' </summary>
    Public Shared Function GetInventoryGroupFromMasterShopForStock(objDB As CDBUtil, _
                                         objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                         staffRoleID As Integer) As List(Of Shop_Data)

        Dim pass As Boolean
        Dim assigned As Boolean
        Dim dtData As DataTable
        Dim invData As Shop_Data
        Dim ls_inventory As List(Of Shop_Data) = New List(Of Shop_Data)
        dtData = InventoryData.LoadInventoryGroupByMasterShopForStock(objDB, objCnn, staffRoleID)

        If dtData.Rows.Count > 0 Then
            ' assigned records whether a MasterShop-0 row has already been added. It is set once
            ' per call and never reset inside the loop.
            assigned = False
            For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
                ' pass is worked out again for every row and decides whether that row becomes a
                ' Shop_Data.
                If (dtData.Rows(i)("MasterShop") = 0) Then
                    If (assigned = False) Then
                        pass = True
                        assigned = True
                    Else
                        pass = False
                    End If
                Else
                    pass = True
                End If

                If (pass = True) Then
                    invData = New Shop_Data
                    invData.ProductLevelID = CInt(dtData.Rows(i)("ProductLevelID"))

                    If Not IsDBNull(dtData.Rows(i)("ProductLevelName")) Then
                        invData.ProductLevelName = CStr(dtData.Rows(i)("ProductLevelName"))
                    Else
                        invData.ProductLevelName = ""
                    End If
                    ls_inventory.Add(invData)
                End If
            Next
        End If

        Return ls_inventory

    End Function

    ''' <summary>
    ''' selMasterShop goes to the loader unchanged. The Rows.Count check used elsewhere is not
    ''' needed here, because a For from 0 To -1 runs zero times on an empty table.
    ''' </summary>
    Public Shared Function GetInventoryFromMasterShopForStock(objDB As CDBUtil, _
                                         objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                         staffRoleID As Integer, _
                                         selMasterShop As String) As List(Of Shop_Data)

        Dim dtData As DataTable
        Dim invData As Shop_Data
        Dim ls_inventory As List(Of Shop_Data) = New List(Of Shop_Data)

        dtData = InventoryData.LoadInventoryByMasterShopForStock(objDB, objCnn, staffRoleID, selMasterShop)

        For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
            invData = New Shop_Data

            invData.ProductLevelID = CInt(dtData.Rows(i)("ProductLevelID"))

            If Not IsDBNull(dtData.Rows(i)("ProductLevelName")) Then
                invData.ProductLevelName = CStr(dtData.Rows(i)("ProductLevelName"))
            Else
                invData.ProductLevelName = ""
            End If

            ls_inventory.Add(invData)
        Next

        Return ls_inventory

    End Function

    ''' <summary>
    ''' Same mapping as GetInventoryView, but the rows come from LoadToInventoryView.
    ''' </summary>
    Public Shared Function GetToInventoryView(objDB As CDBUtil, _
                                         objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                         invID As Integer) As List(Of Shop_Data)

        Dim dtData As DataTable
        Dim invData As Shop_Data
        Dim ls_inventory As List(Of Shop_Data) = New List(Of Shop_Data)
        dtData = InventoryData.LoadToInventoryView(objDB, objCnn, invID)

        If dtData.Rows.Count > 0 Then
            For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
                invData = New Shop_Data
                invData.ProductLevelID = CInt(dtData.Rows(i)("inventoryid"))
                If Not IsDBNull(dtData.Rows(i)("inventoryname")) Then
                    invData.ProductLevelName = CStr(dtData.Rows(i)("inventoryname"))
                Else
                    invData.ProductLevelName = ""
                End If
                ls_inventory.Add(invData)
            Next
        End If

        Return ls_inventory

    End Function

    ''' <summary>
    ''' staffRoleID is only passed on to LoadToInventoryView. The mapping is unchanged.
    ''' </summary>
    Public Shared Function GetToInventoryView(objDB As CDBUtil, _
                                         objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                         invID As Integer, _
                                         staffRoleID As Integer) As List(Of Shop_Data)

        Dim dtData As DataTable
        Dim invData As Shop_Data
        Dim ls_inventory As List(Of Shop_Data) = New List(Of Shop_Data)
        dtData = InventoryData.LoadToInventoryView(objDB, objCnn, invID, staffRoleID)

        If dtData.Rows.Count > 0 Then
            For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
                invData = New Shop_Data
                invData.ProductLevelID = CInt(dtData.Rows(i)("inventoryid"))
                If Not IsDBNull(dtData.Rows(i)("inventoryname")) Then
                    invData.ProductLevelName = CStr(dtData.Rows(i)("inventoryname"))
                Else
                    invData.ProductLevelName = ""
                End If
                ls_inventory.Add(invData)
            Next
        End If

        Return ls_inventory

    End Function

    ''' <summary>
    ''' Getting Master Inventory Data Information.
    ''' </summary>
    ''' <param name="objDB">POSControl DBUtil Class.</param>
    ''' <param name="objCnn">MySqlConnection.</param>
    ''' <param name="invId">Inventory Identity.</param>
    ''' <param name="invData">Pass by Ref. Inventory Data Information Class.</param>
    ''' <param name="strResultText">Pass by Ref. Return Error Message when Execept.</param>
    ''' <returns>True When Get Inventory Data Info Successful, False Otherwise.</returns>
    ''' <remarks></remarks>
    Public Shared Function ShopInfo(objDB As CDBUtil, _
                                             objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                             invId As Integer, _
                                             ByRef invData As Shop_Data, _
                                             ByRef strResultText As String) As Boolean

        Dim dtData As DataTable
        Try
            ' invData is replaced before loading, so the caller's earlier object is never changed.
            ' If no row comes back, the result is a fresh Shop_Data with no fields set and the
            ' method still returns True. Only the first row is read.
            invData = New Shop_Data
            dtData = InventoryData.LoadInventoryInfo(objDB, objCnn, invId)
            If dtData.Rows.Count > 0 Then
                invData.ProductLevelID = CInt(dtData.Rows(0)("ProductLevelID"))
                If Not IsDBNull(dtData.Rows(0)("ProductLevelCode")) Then
                    invData.ProductLevelCode = CStr(dtData.Rows(0)("ProductLevelCode"))
                Else
                    invData.ProductLevelCode = ""
                End If
                If Not IsDBNull(dtData.Rows(0)("ProductLevelName")) Then
                    invData.ProductLevelName = CStr(dtData.Rows(0)("ProductLevelName"))
                Else
                    invData.ProductLevelName = ""
                End If
            End If
            ' True means that no exception occurred, not that a row was found.
            strResultText = ""
            Return True
        Catch ex As Exception
            strResultText = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Getting Inventory Data Information.
    ''' </summary>
    ''' <param name="objDB">POSControl DBUtil Class.</param>
    ''' <param name="objCnn">MySqlConnection.</param>
    ''' <param name="invId">Inventory Identity.</param>
    ''' <param name="invData">Pass by Ref. Inventory Data Information Class.</param>
    ''' <param name="strResultText">Pass by Ref. Return Error Message when Execept.</param>
    ''' <returns>True When Get Inventory Data Info Successful, False Otherwise.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetInventoryView(objDB As CDBUtil, _
                                             objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                             invId As Integer, _
                                             ByRef invData As Shop_Data, _
                                             ByRef strResultText As String) As Boolean

        Dim dtData As DataTable
        Try
            ' Reads only the first row of LoadInventoryViewInfo. An empty table leaves a fresh
            ' Shop_Data and still returns True.
            invData = New Shop_Data
            dtData = InventoryData.LoadInventoryViewInfo(objDB, objCnn, invId)
            If dtData.Rows.Count > 0 Then
                invData.ProductLevelID = CInt(dtData.Rows(0)("inventoryid"))
                ' ProductLevelCode is set to an empty string and never read from this result set.
                invData.ProductLevelCode = ""

                If Not IsDBNull(dtData.Rows(0)("inventoryname")) Then
                    invData.ProductLevelName = CStr(dtData.Rows(0)("inventoryname"))
                Else
                    invData.ProductLevelName = ""
                End If
            End If
            strResultText = ""
            Return True
        Catch ex As Exception
            strResultText = ex.Message
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Getting Default Inventory.
    ''' </summary>
    ''' <param name="objDB">POSControl DBUtil Class.</param>
    ''' <param name="objCnn">MySqlConnection.</param>
    ''' <param name="listInvData">Pass by Ref. List of Inventory Information.</param>
    ''' <param name="strResultText">Pass by Ref. Error Message when Exception.</param>
    ''' <returns>True when Getting Inventory Default Successful.</returns>
    ''' <remarks></remarks>
    Public Shared Function InventoryDefault(objDB As CDBUtil, _
                                             objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                             ByRef listInvData As List(Of Shop_Data), _
                                             ByRef strResultText As String) As Boolean

        Dim dtData As DataTable
        Dim invData As Shop_Data
        ' isProcessed turns True once a default row has been picked. After that, every later row
        ' is explicitly marked not default, so at most one row in the list has IsDefault True.
        Dim isProcessed As Boolean = False
        Dim propertyValue As Integer = 0
        Try
            ' A new list is assigned before anything can throw, so the caller never gets back its
            ' own earlier list. After an exception it may hold a partly filled one.
            listInvData = New List(Of Shop_Data)
            dtData = InventoryData.LoadInventoryDefault(objDB, objCnn)
            'หาค่า Property 6 Inventory Default
            propertyValue = InventoryData.LoadProperty(objDB, objCnn)

            If dtData.Rows.Count > 0 Then
                For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
                    invData = New Shop_Data
                    invData.ProductLevelID = CInt(dtData.Rows(i)("ProductLevelID"))

                    If Not IsDBNull(dtData.Rows(i)("ProductLevelCode")) Then
                        invData.ProductLevelCode = CStr(dtData.Rows(i)("ProductLevelCode"))
                    Else
                        invData.ProductLevelCode = ""
                    End If

                    If Not IsDBNull(dtData.Rows(i)("ProductLevelName")) Then
                        invData.ProductLevelName = CStr(dtData.Rows(i)("ProductLevelName"))
                    End If

                    ' The pick depends on propertyValue. With 0, the row whose ProductLevelID is 1
                    ' becomes the default. With 1, the first row whose ProductLevelID is not 1
                    ' becomes the default. For example, rows with IDs 1, 3 and 4 give row 1 under
                    ' 0 and row 3 under 1. With any other propertyValue no row is assigned
                    ' IsDefault here.
                    If Not isProcessed Then

                        'Check Case Ware House

                        If (propertyValue = 0) _
                        And (dtData.Rows(i)("ProductLevelID") = 1) Then

                            invData.IsDefault = True
                            isProcessed = True

                        ElseIf (propertyValue = 1) _
                        And (Not dtData.Rows(i)("ProductLevelID") = 1) Then

                            invData.IsDefault = True
                            isProcessed = True

                        End If

                    Else
                        invData.IsDefault = False
                        isProcessed = True
                    End If

                    ' Every row carries the same propertyValue, so a caller can see which rule
                    ' chose the default.
                    invData.HeadOrBranch = propertyValue
                    listInvData.Add(invData)
                Next
            End If
            strResultText = ""
            Return True
        Catch ex As Exception
            strResultText = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Works the same way as the overload without staffRoleID. staffRoleID is only passed to
    ''' LoadInventoryDefault, and the default-picking rule is applied to whichever rows that call
    ''' returns. LoadProperty is still called without the role.
    ''' </summary>
    Public Shared Function InventoryDefault(objDB As CDBUtil, _
                                             objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                             staffRoleID As Integer, _
                                             ByRef listInvData As List(Of Shop_Data), _
                                             ByRef strResultText As String) As Boolean

        Dim dtData As DataTable
        Dim invData As Shop_Data
        Dim isProcessed As Boolean = False
        Dim propertyValue As Integer = 0
        Try
            listInvData = New List(Of Shop_Data)
            dtData = InventoryData.LoadInventoryDefault(objDB, objCnn, staffRoleID)
            'หาค่า Property 6 Inventory Default
            propertyValue = InventoryData.LoadProperty(objDB, objCnn)
            If dtData.Rows.Count > 0 Then
                For i As Integer = 0 To dtData.Rows.Count - 1 Step 1
                    invData = New Shop_Data
                    invData.ProductLevelID = CInt(dtData.Rows(i)("ProductLevelID"))

                    If Not IsDBNull(dtData.Rows(i)("ProductLevelCode")) Then
                        invData.ProductLevelCode = CStr(dtData.Rows(i)("ProductLevelCode"))
                    Else
                        invData.ProductLevelCode = ""
                    End If

                    If Not IsDBNull(dtData.Rows(i)("ProductLevelName")) Then
                        invData.ProductLevelName = CStr(dtData.Rows(i)("ProductLevelName"))
                    End If

                    ' The same one-default rule applies: ProductLevelID 1 is chosen under
                    ' propertyValue 0, the first other ID under propertyValue 1, and no row under
                    ' any other value.
                    If Not isProcessed Then
                        'Check Case Ware House
                        If (propertyValue = 0) _
                        And (dtData.Rows(i)("ProductLevelID") = 1) Then

                            invData.IsDefault = True
                            isProcessed = True

                        ElseIf (propertyValue = 1) _
                        And (Not dtData.Rows(i)("ProductLevelID") = 1) Then

                            invData.IsDefault = True
                            isProcessed = True

                        End If
                    Else
                        invData.IsDefault = False
                        isProcessed = True
                    End If
                    invData.HeadOrBranch = propertyValue
                    listInvData.Add(invData)
                Next
            End If
            strResultText = ""
            Return True
        Catch ex As Exception
            strResultText = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies selected PropertyValue entries from the receive-setting table into one
    ''' PropertyValue_Data, looking each up by PropertyID. If a PropertyID is missing, its field
    ''' keeps the value of the newly constructed object. An empty table returns that object
    ''' untouched. Only the first matching row per ID is used. There is no Try, so a loader
    ''' exception reaches the caller.
    ''' </summary>
    Public Shared Function GetPropertyValue(objDB As CDBUtil, objCnn As MySql.Data.MySqlClient.MySqlConnection) As ClsWebInventory.PropertyValue_Data
        Dim dtReceivesetting As DataTable
        Dim returnData As ClsWebInventory.PropertyValue_Data
        Dim strSearch As String
        Dim foundData As DataRow()
        ' Create Return Class
        returnData = New ClsWebInventory.PropertyValue_Data
        dtReceivesetting = ClsWebInventory.InventoryData.LoadReceiveSetting(objDB, objCnn)
        If dtReceivesetting.Rows.Count > 0 Then
            ' PropertyID = 4
            strSearch = "PropertyID=4"
            ' DataTable.Select returns an array of matches. GetUpperBound(0) is -1 when there are
            ' none, so the check below means at least one row matched.
            foundData = dtReceivesetting.Select(strSearch)
            If foundData.GetUpperBound(0) >= 0 Then
                returnData.PrintDefaultCystalOrPrintOtherCystal = foundData(0)("PropertyValue")
            End If
            ' PropertyID = 3
            strSearch = "PropertyID=3"
            foundData = dtReceivesetting.Select(strSearch)
            If foundData.GetUpperBound(0) >= 0 Then
                returnData.HasTemplateFeature = foundData(0)("PropertyValue")
            End If
            ' PropertyID = 9
            strSearch = "PropertyID=9"
            foundData = dtReceivesetting.Select(strSearch)
            If foundData.GetUpperBound(0) >= 0 Then
                returnData.HasPrefinishFeature = foundData(0)("PropertyValue")
            End If

            ' PropertyID = 11
            strSearch = "PropertyID=11"
            foundData = dtReceivesetting.Select(strSearch)
            If foundData.GetUpperBound(0) >= 0 Then
                returnData.ReceiveFromPage = foundData(0)("PropertyValue")
            End If

            ' PropertyID = 12
            strSearch = "PropertyID=12"
            foundData = dtReceivesetting.Select(strSearch)
            If foundData.GetUpperBound(0) >= 0 Then
                returnData.CanEditMaterialAmount = foundData(0)("PropertyValue")
            End If

            ' PropertyID = 13
            strSearch = "PropertyID=13"
            foundData = dtReceivesetting.Select(strSearch)
            If foundData.GetUpperBound(0) >= 0 Then
                returnData.DisplayStockCard = foundData(0)("PropertyValue")
            End If

            ' PropertyID = 15
            strSearch = "PropertyID=15"
            foundData = dtReceivesetting.Select(strSearch)
            If foundData.GetUpperBound(0) >= 0 Then
                returnData.CreateConnectionDatabasePODocument = foundData(0)("PropertyValue")
            End If

        End If

        Return returnData
    End Function

    ''' <summary>
    ''' Reads property 21 and returns True only when the first returned row has PropertyValue 1. No
    ''' rows, or any other value, gives False.
    ''' </summary>
    Public Shared Function IsStockCountFromAutoCreate(objDB As CDBUtil, objCnn As MySql.Data.MySqlClient.MySqlConnection) As Boolean
        Dim dtProperty As DataTable = InventoryData.GetInventoryProperty(objDB, objCnn, 21)
        Dim rtnResult As Boolean = False
        If dtProperty.Rows.Count <> 0 Then
            If dtProperty.Rows(0).Item("PropertyValue") = 1 Then
                rtnResult = True
            End If
        End If
        Return rtnResult
    End Function

    ''' <summary>
    ''' Maps the IP connection rows for an inventory, including product level code and name,
    ''' database name and IP address. Each null column becomes an empty string. On an exception the
    ''' method does not return Nothing. It returns the rows added so far, so the list may be
    ''' partial. A non-empty strResultText is the only sign of failure.
    ''' </summary>
    Public Shared Function GetIPConnection(objDB As CDBUtil, _
                                           objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                           inventoryID As Integer, _
                                           ByRef strResultText As String) As List(Of ClsWebInventory.IPConnection_Data)
        Dim dtDataIPConnection As DataTable
        ' The list is created outside the Try so that the Catch block can still return it.
        Dim listIPConnData As List(Of ClsWebInventory.IPConnection_Data) = New List(Of ClsWebInventory.IPConnection_Data)
        Dim ipConnData As ClsWebInventory.IPConnection_Data
        Try
            dtDataIPConnection = InventoryData.LoadIPConnection(objDB, objCnn, inventoryID)
            If dtDataIPConnection.Rows.Count > 0 Then
                For i As Integer = 0 To dtDataIPConnection.Rows.Count - 1 Step 1
                    ipConnData = New ClsWebInventory.IPConnection_Data
                    ipConnData.ProductLevelID = CInt(dtDataIPConnection.Rows(i).Item("productlevelid"))
                    If Not IsDBNull(dtDataIPConnection.Rows(i).Item("productlevelcode")) Then
                        ipConnData.ProductLevelCode = CStr(dtDataIPConnection.Rows(i).Item("productlevelcode"))
                    Else
                        ipConnData.ProductLevelCode = ""
                    End If

                    If Not IsDBNull(dtDataIPConnection.Rows(i).Item("productlevelname")) Then
                        ipConnData.ProductLevelName = CStr(dtDataIPConnection.Rows(i).Item("productlevelname"))
                    Else
                        ipConnData.ProductLevelName = ""
                    End If

                    If Not IsDBNull(dtDataIPConnection.Rows(i).Item("databasename")) Then
                        ipConnData.DatabaseName = CStr(dtDataIPConnection.Rows(i).Item("databasename"))
                    Else
                        ipConnData.DatabaseName = ""
                    End If

                    If Not IsDBNull(dtDataIPConnection.Rows(i).Item("ipaddress")) Then
                        ipConnData.IPConnection = CStr(dtDataIPConnection.Rows(i).Item("ipaddress"))
                    Else
                        ipConnData.IPConnection = ""
                    End If

                    listIPConnData.Add(ipConnData)
                Next
            End If
            strResultText = ""
            Return listIPConnData
        Catch ex As Exception
            strResultText = ex.Message
            Return listIPConnData
        End Try
    End Function

    ''' <summary>
    ''' Passes through the loader's Boolean result. Any exception is also turned into False, so a
    ''' caller cannot tell a thrown error from a False result.
    ''' </summary>
    Public Shared Function ClearCurrentStaffAccessDocument(objDB As CDBUtil, _
                                                           objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                           staffID As Integer) As Boolean
        Try
            If ClsWebInventory.InventoryData.ClearCurrentStaffAccessDocument(objDB, objCnn, staffID) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same wrapping as the staffID-only overload, with documenttypeID also passed to the loader.
    ''' </summary>
    Public Shared Function ClearCurrentStaffAccessDocument(objDB As CDBUtil, _
                                                           objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                           staffID As Integer, _
                                                           documenttypeID As Integer) As Boolean
        Try
            If ClsWebInventory.InventoryData.ClearCurrentStaffAccessDocument(objDB, objCnn, staffID, documenttypeID) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Batch form of the clear call. It returns False both when the loader reports False and when
    ''' it throws.
    ''' </summary>
    Public Shared Function ClearCurrentStaffAccessDocumentBatch(objDB As CDBUtil, _
                                                           objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                           staffID As Integer) As Boolean
        Try
            If ClsWebInventory.InventoryData.ClearCurrentStaffAccessDocumentBatch(objDB, objCnn, staffID) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends a single ICMP echo with a 3000 ms timeout and returns True only when the reply status
    ''' is IPStatus.Success. A timeout, an unreachable host or an exception such as an invalid
    ''' address gives False. Using disposes the Ping on every path, including the early Return.
    ''' </summary>
    Public Shared Function PingHost(ByVal szIPAddress As String) As Boolean
        Try
            Using objPing As Ping = New Ping
                Dim objPingReply As PingReply

                objPingReply = objPing.Send(szIPAddress, 3000)
                If objPingReply.Status <> IPStatus.Success Then
                    Return False
                End If

                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
