''' <summary>
''' One menu group of a staff role, with its items.
''' </summary>
<Serializable()> _
Public Class PermissionGroup_Data
    Public Property PermissionGroupID As Integer
    Public Property PermissionGroupName As String
    Public Property PermissionItem As List(Of PermissionItem_Data)
End Class

''' <summary>
''' One menu item with its URL.
''' </summary>
<Serializable()> _
Public Class PermissionItem_Data
    Public Property PermissionItemID As Integer
    Public Property PermissionItemName As String
    Public Property PermissionItemURL As String
End Class
