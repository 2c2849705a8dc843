''' <summary>
''' One staff member as Staffs fills it.
''' </summary>
<Serializable()> _
Public Class Staff_Data
    Public Property StaffID As Integer
    Public Property StaffRoleID As Integer
    Public Property StaffCode As String
    Public Property StaffFirstName As String
    Public Property StaffLastName As String
End Class
