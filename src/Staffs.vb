''' <summary>
''' Maps staff rows from InventoryData.LoadStaffInfo into Staff_Data objects, either one staff by id
''' or every row returned when -1 is passed. Both methods report through a Boolean result plus a
''' ByRef message: success clears the message, and any exception is caught, its message copied out,
''' and False returned. Null code and name columns become empty strings. StaffId and StaffRoleID go
''' through CInt, so a null in either throws and is reported as a failure.
''' </summary>
Public Class Staffs
    Public Shared Function StaffInfo(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffId As Integer, ByRef staffData As Staff_Data, ByRef strResultText As String) As Boolean
        Try
            ' The object is created before the query. When no row matches, the method still
            ' returns True with a default Staff_Data, so callers must inspect its fields to detect
            ' a missing staff.
            staffData = New Staff_Data

            Dim dtStaffInfo As DataTable
            dtStaffInfo = InventoryData.LoadStaffInfo(objDB, objCnn, staffId)
            ' Only the first row is read; any further rows for the same id are ignored.
            If dtStaffInfo.Rows.Count > 0 Then
                staffData.StaffID = CInt(dtStaffInfo.Rows(0).Item("StaffId"))
                staffData.StaffRoleID = CInt(dtStaffInfo.Rows(0).Item("StaffRoleID"))
                If Not IsDBNull(dtStaffInfo.Rows(0).Item("StaffCode")) Then
                    staffData.StaffCode = CStr(dtStaffInfo.Rows(0).Item("StaffCode"))
                Else
                    staffData.StaffCode = ""
                End If
                If Not IsDBNull(dtStaffInfo.Rows(0).Item("StaffFirstName")) Then
                    staffData.StaffFirstName = CStr(dtStaffInfo.Rows(0).Item("StaffFirstName"))
                Else
                    staffData.StaffFirstName = ""
                End If
                If Not IsDBNull(dtStaffInfo.Rows(0).Item("StaffLastName")) Then
                    staffData.StaffLastName = CStr(dtStaffInfo.Rows(0).Item("StaffLastName"))
                Else
                    staffData.StaffLastName = ""
                End If
            End If

            strResultText = ""

            Return True
        Catch ex As Exception
            ' staffData may already be partly filled when the exception arrives, so callers should
            ' ignore it after a False result.
            strResultText = ex.Message

            Return False
        End Try
    End Function
    Public Shared Function ListStaffInfo(ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByRef listStaffData As List(Of Staff_Data), ByRef strResultText As String) As Boolean
        Try
            Dim staffData As Staff_Data
            ' The list is assigned before loading, so an exception part way through leaves the
            ' caller with the rows mapped so far alongside a False result.
            listStaffData = New List(Of Staff_Data)

            Dim dtStaffInfo As DataTable
            ' -1 is passed in place of a staff id, and every returned row is mapped in table
            ' order.
            dtStaffInfo = InventoryData.LoadStaffInfo(objDB, objCnn, -1)

            If dtStaffInfo.Rows.Count > 0 Then
                For i As Integer = 0 To dtStaffInfo.Rows.Count - 1
                    staffData = New Staff_Data
                    staffData.StaffID = CInt(dtStaffInfo.Rows(i).Item("StaffId"))
                    staffData.StaffRoleID = CInt(dtStaffInfo.Rows(i).Item("StaffRoleID"))
                    ' Same null handling as StaffInfo, applied per row, so each list entry has
                    ' non-null code and name strings.
                    If Not IsDBNull(dtStaffInfo.Rows(i).Item("StaffCode")) Then
                        staffData.StaffCode = CStr(dtStaffInfo.Rows(i).Item("StaffCode"))
                    Else
                        staffData.StaffCode = ""
                    End If
                    If Not IsDBNull(dtStaffInfo.Rows(i).Item("StaffFirstName")) Then
                        staffData.StaffFirstName = CStr(dtStaffInfo.Rows(i).Item("StaffFirstName"))
                    Else
                        staffData.StaffFirstName = ""
                    End If
                    If Not IsDBNull(dtStaffInfo.Rows(i).Item("StaffLastName")) Then
                        staffData.StaffLastName = CStr(dtStaffInfo.Rows(i).Item("StaffLastName"))
                    Else
                        staffData.StaffLastName = ""
                    End If
                    listStaffData.Add(staffData)
                Next
            End If

            strResultText = ""

            Return True
        Catch ex As Exception
            strResultText = ex.Message

            Return False
        End Try
    End Function

End Class
