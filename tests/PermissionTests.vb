Imports Xunit

Public Class PermissionTests

    ''' <summary>
    ''' Seeds three menu groups with names in language 1, then the test's own item rows. Db.Open
    ''' receives the tables to prepare and the statements to run.
    ''' </summary>
    Private Shared Function OpenMenu(ParamArray items As String()) As MySql.Data.MySqlClient.MySqlConnection
        Dim statements As New List(Of String) From {
            "INSERT INTO permissiongroup VALUES (1,5,2,0),(2,5,1,0),(3,4,0,0)",
            "INSERT INTO permissiongroupname VALUES (1,1,'Stock'),(2,1,'Reports'),(3,1,'Other')"}
        statements.AddRange(items)
        Return Db.Open("permissiongroup,permissiongroupname,permissionitem,permissionitemname,staffpermission", statements.ToArray())
    End Function

    <Fact>
    Public Sub PermissionItemDataBuildsMenuOfRole()
        Using cnn = OpenMenu("INSERT INTO permissionitem VALUES (5,1,0,'Stock.aspx',2,0)",
                             "INSERT INTO permissionitemname VALUES (5,1,'Stock card')",
                             "INSERT INTO staffpermission VALUES (4,5)")
            ' Groups 1 and 2 carry 5 in their second column and group 3 carries 4. For role 4 only
            ' Reports and Stock come back, Reports first.
            Dim groups = Permission.PermissionItemData(Db.Util, cnn, 4, 1)
            Assert.Equal(New String() {"Reports", "Stock"}, groups.Select(Function(g) g.PermissionGroupName).ToArray())
            Assert.Equal("Stock card", groups(1).PermissionItem.Single().PermissionItemName)
            ' The item URL gets ID, Order and GroupID appended from the item's own row: item 5,
            ' order value 2, group 1.
            Assert.Equal("Stock.aspx?ID=5&Order=2&GroupID=1", groups(1).PermissionItem.Single().PermissionItemURL)
        End Using
    End Sub

    <Fact>
    Public Sub ItemsSitUnderTheirGroupInOrderAndKeepTheirQueryString()
        Using cnn = OpenMenu("INSERT INTO permissionitem VALUES (5,1,0,'Stock.aspx',2,0),(6,1,0,'Count.aspx?m=a',1,0),(7,1,0,'Hidden.aspx',3,0)",
                             "INSERT INTO permissionitemname VALUES (5,1,'Stock card'),(6,1,'Count'),(7,1,'Hidden')",
                             "INSERT INTO staffpermission VALUES (4,5),(4,6),(9,7)")
            Dim groups = Permission.PermissionItemData(Db.Util, cnn, 4, 1)
            ' A group with no granted items is still listed, with an empty item list.
            Assert.Empty(groups(0).PermissionItem)
            ' Items sort by their order value, so item 6 at 1 comes before item 5 at 2. Item 7 is
            ' granted only to role 9, so role 4 never sees it.
            Assert.Equal(New Integer() {6, 5}, groups(1).PermissionItem.Select(Function(i) i.PermissionItemID).ToArray())
            ' A URL that already has a query string is extended with & rather than a second ?.
            Assert.Equal("Count.aspx?m=a&ID=6&Order=1&GroupID=1", groups(1).PermissionItem(0).PermissionItemURL)
        End Using
    End Sub

End Class
