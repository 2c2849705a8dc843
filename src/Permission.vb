''' <summary>
''' Builds, for one staff role and language, a list of permission groups, each holding its
''' permission items, from the two tables returned by InventoryData.LoadPermissionItemInfo. Each row
''' of the "PermissionGroup" table becomes one group object. Rows of "PermissionItem" whose group id
''' matches are selected and turned into item objects. Each item URL gets ID, Order and GroupID
''' query parameters appended. Groups keep their table order, and the method has no state of its own
''' between calls.
''' </summary>
<Serializable()> _
Public Class Permission

    Public Shared Function PermissionItemData(ByVal objDB As POSMySQL.POSControl.CDBUtil, _
                                                ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                ByVal staffRoleID As Integer, _
                                                ByVal langID As Integer) As List(Of PermissionGroup_Data)

        Dim dsPermissionItem As New DataSet
        Dim dtPermissionGroup As New DataTable
        Dim dtPermissionItem As New DataTable
        Dim strFilterPermissionItem As String
        Dim drChildRows() As DataRow
        Dim i, ii As Integer
        Dim objPermissionGroupItem As PermissionGroup_Data
        Dim objPermissionItem As PermissionItem_Data
        Dim lstPermissionGroupItem As New List(Of PermissionGroup_Data)
        Dim lstPermissionItem As List(Of PermissionItem_Data)

        ' Both named tables must be in the DataSet, because a missing table yields Nothing and the
        ' Rows access below then fails with an exception.
        dsPermissionItem = InventoryData.LoadPermissionItemInfo(objDB, objCnn, staffRoleID, langID)
        dtPermissionGroup = dsPermissionItem.Tables("PermissionGroup")
        dtPermissionItem = dsPermissionItem.Tables("PermissionItem")

        ' When there are no group rows the returned list is empty rather than Nothing. Item rows
        ' whose group id matches no group row never appear in the result.
        If dtPermissionGroup.Rows.Count > 0 Then

            ' Permission Group
            For i = 0 To dtPermissionGroup.Rows.Count - 1
                objPermissionGroupItem = New PermissionGroup_Data
                objPermissionGroupItem.PermissionGroupID = dtPermissionGroup.Rows(i)("PermissionGroupID")
                If Not IsDBNull(dtPermissionGroup.Rows(i).Item("PermissionGroupName")) Then
                    objPermissionGroupItem.PermissionGroupName = dtPermissionGroup.Rows(i).Item("PermissionGroupName")
                End If
                ' The group id is concatenated straight into a DataTable.Select filter expression,
                ' so a group id of 7 gives "permissiongroupid=7".
                strFilterPermissionItem = "permissiongroupid=" & dtPermissionGroup.Rows(i).Item("permissiongroupid")
                drChildRows = dtPermissionItem.Select(strFilterPermissionItem)

                ' Permission Item
                lstPermissionItem = New List(Of PermissionItem_Data)
                If drChildRows.GetUpperBound(0) >= 0 Then
                    For ii = 0 To drChildRows.Length - 1
                        objPermissionItem = New PermissionItem_Data

                        objPermissionItem.PermissionItemID = drChildRows(ii)("PermissionItemID")
                        If Not IsDBNull(drChildRows(ii)("PermissionItemName")) Then
                            objPermissionItem.PermissionItemName = drChildRows(ii)("PermissionItemName")
                        End If

                        ' A null URL leaves PermissionItemURL unset; the item is still added to
                        ' the group.
                        If Not IsDBNull(drChildRows(ii).Item("permissionitemurl")) Then
                            ' The separator depends on whether the stored URL already has a query
                            ' string. "page.aspx" with ID 5, Order 2 and group 1 becomes
                            ' "page.aspx?ID=5&Order=2&GroupID=1", while "page.aspx?m=1" becomes
                            ' "page.aspx?m=1&ID=5&Order=2&GroupID=1".
                            If drChildRows(ii).Item("PermissionItemUrl").IndexOf("?") <> -1 Then
                                objPermissionItem.PermissionItemURL = drChildRows(ii)("PermissionItemUrl") & "&ID=" & drChildRows(ii)("PermissionItemID").ToString & "&Order=" & drChildRows(ii)("PermissionItemOrder").ToString & "&GroupID=" & drChildRows(ii)("PermissionGroupID").ToString
                            Else
                                objPermissionItem.PermissionItemURL = drChildRows(ii)("PermissionItemUrl") & "?ID=" & drChildRows(ii)("PermissionItemID").ToString & "&Order=" & drChildRows(ii)("PermissionItemOrder").ToString & "&GroupID=" & drChildRows(ii)("PermissionGroupID").ToString
                            End If
                        End If
                        lstPermissionItem.Add(objPermissionItem)
                    Next
                End If
                objPermissionGroupItem.PermissionItem = lstPermissionItem
                lstPermissionGroupItem.Add(objPermissionGroupItem)
            Next
        End If

        Return lstPermissionGroupItem
    End Function
End Class
