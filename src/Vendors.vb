' Loads vendor records through InventoryData.LoadVendorInfo and copies each returned DataTable row
' into a Vendor_Data object for callers. The two VendorInfo overloads fill a single object from
' the first row only. One always passes -1 as the group argument, and the other passes the
' caller's group id. ListVendorInfo maps every row into a list. All three share the same mapping
' rules: nullable text columns become empty strings, a null credit day becomes 0, and VendorID,
' ShopID and VendorTermOfPayment are copied without a null check. Each reports success through its
' Boolean return and puts either the exception message or an empty string in the ByRef result
' text.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System

Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSDBSQLFront

Imports MySql.Data
Imports MySql.Data.MySqlClient

#Region " Vendors "
''' <summary>
''' Every member is Shared and no instance fields are declared, so the class only groups these
''' functions and carries no state of its own.
''' </summary>
<Serializable()> _
Public Class Vendors

#Region "[vendor]"

    ''' <summary>
    ''' Fills vendorData from the first row that LoadVendorInfo returns for vendorId in langId. It
    ''' returns True even when no row matches, and vendorData is then a new, unfilled Vendor_Data.
    ''' Callers must therefore inspect its fields, not the return value, to detect a missing vendor.
    ''' </summary>
    Public Shared Function VendorInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                    ByVal vendorId As Integer, ByVal langId As Integer, _
                                                    ByRef vendorData As Vendor_Data, _
                                                    ByRef strResultText As String) As Boolean

        Try
            ' The object is created before the query, so the ByRef output never keeps the caller's
            ' previous object. On an empty result or an exception, the caller still receives a
            ' fresh Vendor_Data with its default values.
            vendorData = New Vendor_Data
            ' The first argument is the group filter, and -1 is passed here where the other
            ' overload passes vendorGroupID; LoadVendorInfo decides what -1 selects. If the table
            ' came back as Nothing, reading Rows would throw and the Catch would return False.
            Dim DtVendor As DataTable = InventoryData.LoadVendorInfo(objDB, objCnn, -1, vendorId, langId)
            ' Only Rows(0) is read below, and any further rows returned for the same arguments are
            ' ignored.
            If DtVendor.Rows.Count > 0 Then
                ' VendorID and ShopID are assigned without a DBNull check and rely on implicit
                ' conversion to the property types. A value that cannot convert throws and is
                ' reported through the Catch.
                vendorData.VendorID = DtVendor.Rows(0)("VendorID")
                vendorData.ShopID = DtVendor.Rows(0)("ShopID")

                ' Each optional text column follows this pattern: a DBNull becomes an empty
                ' string, so the property never holds DBNull, and a present value is converted
                ' implicitly to the property type.
                If Not IsDBNull(DtVendor.Rows(0)("VendorCode")) Then
                    vendorData.VendorCode = DtVendor.Rows(0)("VendorCode")
                Else
                    vendorData.VendorCode = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorName")) Then
                    vendorData.VendorName = DtVendor.Rows(0)("VendorName")
                Else
                    vendorData.VendorName = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorFirstName")) Then
                    vendorData.VendorFirstName = DtVendor.Rows(0)("VendorFirstName")
                Else
                    vendorData.VendorFirstName = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorLastName")) Then
                    vendorData.VendorLastName = DtVendor.Rows(0)("VendorLastName")
                Else
                    vendorData.VendorLastName = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorAddress1")) Then
                    vendorData.VendorAddress1 = DtVendor.Rows(0)("VendorAddress1")
                Else
                    vendorData.VendorAddress1 = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorAddress2")) Then
                    vendorData.VendorAddress2 = DtVendor.Rows(0)("VendorAddress2")
                Else
                    vendorData.VendorAddress2 = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorCity")) Then
                    vendorData.VendorCity = DtVendor.Rows(0)("VendorCity")
                Else
                    vendorData.VendorCity = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorProvinceName")) Then
                    vendorData.VendorProvinceName = DtVendor.Rows(0)("VendorProvinceName")
                Else
                    vendorData.VendorProvinceName = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorZipCode")) Then
                    vendorData.VendorZipCode = DtVendor.Rows(0)("VendorZipCode")
                Else
                    vendorData.VendorZipCode = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorTelephone")) Then
                    vendorData.VendorTelephone = DtVendor.Rows(0)("VendorTelephone")
                Else
                    vendorData.VendorTelephone = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorMobile")) Then
                    vendorData.VendorMobile = DtVendor.Rows(0)("VendorMobile")
                Else
                    vendorData.VendorMobile = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorFax")) Then
                    vendorData.VendorFax = DtVendor.Rows(0)("VendorFax")
                Else
                    vendorData.VendorFax = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorEmail")) Then
                    vendorData.VendorEmail = DtVendor.Rows(0)("VendorEmail")
                Else
                    vendorData.VendorEmail = ""
                End If

                ' Unlike the text columns above, this value is copied without a DBNull check. Any
                ' conversion failure here ends in the Catch, so the whole call returns False.
                vendorData.VendorTermOfPayment = DtVendor.Rows(0)("VendorTermOfPayment")

                ' A null credit day maps to 0. Otherwise CInt converts the stored value and rounds
                ' halves to the even integer: 30.4 gives 30, 30.5 gives 30, and 31.5 gives 32. A
                ' numeric string such as "45" gives 45.
                If IsDBNull(DtVendor.Rows(0)("VendorCreditDay")) Then
                    vendorData.VendorCreditDay = 0
                Else
                    vendorData.VendorCreditDay = CInt(DtVendor.Rows(0)("VendorCreditDay"))
                End If

            End If

            ' The text is cleared on success, so a caller reusing the same variable does not see a
            ' message left by an earlier failed call.
            strResultText = ""

            Return True
        Catch ex As Exception
            ' Only the message is kept, and the exception type and stack trace are dropped.
            ' vendorData may be partly filled at this point, because fields are set one by one
            ' before the failure.
            strResultText = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies the same mapping as the overload above, but passes vendorGroupID to LoadVendorInfo
    ''' instead of -1. Argument order differs from ListVendorInfo, which takes the group id before
    ''' the vendor id. Both are Integer, so swapped positional arguments still compile.
    ''' </summary>
    Public Shared Function VendorInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                    ByVal vendorId As Integer, ByVal vendorGroupID As Integer, _
                                                    ByVal langId As Integer, _
                                                    ByRef vendorData As Vendor_Data, _
                                                    ByRef strResultText As String) As Boolean

        Try
            vendorData = New Vendor_Data
            Dim DtVendor As DataTable = InventoryData.LoadVendorInfo(objDB, objCnn, vendorGroupID, vendorId, langId)
            ' As in the first overload, only the first row is used even if the group filter
            ' matches several.
            If DtVendor.Rows.Count > 0 Then
                vendorData.VendorID = DtVendor.Rows(0)("VendorID")
                vendorData.ShopID = DtVendor.Rows(0)("ShopID")

                If Not IsDBNull(DtVendor.Rows(0)("VendorCode")) Then
                    vendorData.VendorCode = DtVendor.Rows(0)("VendorCode")
                Else
                    vendorData.VendorCode = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorName")) Then
                    vendorData.VendorName = DtVendor.Rows(0)("VendorName")
                Else
                    vendorData.VendorName = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorFirstName")) Then
                    vendorData.VendorFirstName = DtVendor.Rows(0)("VendorFirstName")
                Else
                    vendorData.VendorFirstName = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorLastName")) Then
                    vendorData.VendorLastName = DtVendor.Rows(0)("VendorLastName")
                Else
                    vendorData.VendorLastName = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorAddress1")) Then
                    vendorData.VendorAddress1 = DtVendor.Rows(0)("VendorAddress1")
                Else
                    vendorData.VendorAddress1 = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorAddress2")) Then
                    vendorData.VendorAddress2 = DtVendor.Rows(0)("VendorAddress2")
                Else
                    vendorData.VendorAddress2 = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorCity")) Then
                    vendorData.VendorCity = DtVendor.Rows(0)("VendorCity")
                Else
                    vendorData.VendorCity = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorProvinceName")) Then
                    vendorData.VendorProvinceName = DtVendor.Rows(0)("VendorProvinceName")
                Else
                    vendorData.VendorProvinceName = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorZipCode")) Then
                    vendorData.VendorZipCode = DtVendor.Rows(0)("VendorZipCode")
                Else
                    vendorData.VendorZipCode = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorTelephone")) Then
                    vendorData.VendorTelephone = DtVendor.Rows(0)("VendorTelephone")
                Else
                    vendorData.VendorTelephone = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorMobile")) Then
                    vendorData.VendorMobile = DtVendor.Rows(0)("VendorMobile")
                Else
                    vendorData.VendorMobile = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorFax")) Then
                    vendorData.VendorFax = DtVendor.Rows(0)("VendorFax")
                Else
                    vendorData.VendorFax = ""
                End If

                If Not IsDBNull(DtVendor.Rows(0)("VendorEmail")) Then
                    vendorData.VendorEmail = DtVendor.Rows(0)("VendorEmail")
                Else
                    vendorData.VendorEmail = ""
                End If

                vendorData.VendorTermOfPayment = DtVendor.Rows(0)("VendorTermOfPayment")

                If IsDBNull(DtVendor.Rows(0)("VendorCreditDay")) Then
                    vendorData.VendorCreditDay = 0
                Else
                    vendorData.VendorCreditDay = CInt(DtVendor.Rows(0)("VendorCreditDay"))
                End If
            End If

            strResultText = ""

            Return True
        Catch ex As Exception
            ' Fields copied before the exception remain in vendorData, so only the False return
            ' shows that the object is incomplete.
            strResultText = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Maps every row that LoadVendorInfo returns for the given group, vendor and language into its
    ''' own Vendor_Data, keeping table order. An empty result gives an empty list and a True return.
    ''' </summary>
    Public Shared Function ListVendorInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                   ByVal vendorGroupId As Integer, ByVal vendorId As Integer, _
                                                   ByVal langId As Integer, _
                                                   ByRef listVendorData As List(Of Vendor_Data), _
                                                   ByRef strResultText As String) As Boolean

        Try
            ' The list is allocated before the query, so the caller gets an empty list, never
            ' Nothing, when no rows match. After an exception it holds only the vendors added
            ' before the failing row.
            listVendorData = New List(Of Vendor_Data)
            Dim DtVendor As DataTable = InventoryData.LoadVendorInfo(objDB, objCnn, vendorGroupId, vendorId, langId)
            If DtVendor.Rows.Count > 0 Then
                ' The loop would also be safe without the Count test above, since 0 To -1 runs no
                ' iterations. With three rows, index takes 0, 1 and 2.
                For index As Integer = 0 To DtVendor.Rows.Count - 1
                    ' A new object is needed for each row. Reusing one instance would make every
                    ' list entry refer to the same object, which would hold the last row's values.
                    Dim vendorData As New Vendor_Data
                    vendorData.VendorID = DtVendor.Rows(index)("VendorID")
                    vendorData.ShopID = DtVendor.Rows(index)("ShopID")

                    If Not IsDBNull(DtVendor.Rows(index)("VendorCode")) Then
                        vendorData.VendorCode = DtVendor.Rows(index)("VendorCode")
                    Else
                        vendorData.VendorCode = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorName")) Then
                        vendorData.VendorName = DtVendor.Rows(index)("VendorName")
                    Else
                        vendorData.VendorName = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorFirstName")) Then
                        vendorData.VendorFirstName = DtVendor.Rows(index)("VendorFirstName")
                    Else
                        vendorData.VendorFirstName = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorLastName")) Then
                        vendorData.VendorLastName = DtVendor.Rows(index)("VendorLastName")
                    Else
                        vendorData.VendorLastName = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorAddress1")) Then
                        vendorData.VendorAddress1 = DtVendor.Rows(index)("VendorAddress1")
                    Else
                        vendorData.VendorAddress1 = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorAddress2")) Then
                        vendorData.VendorAddress2 = DtVendor.Rows(index)("VendorAddress2")
                    Else
                        vendorData.VendorAddress2 = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorCity")) Then
                        vendorData.VendorCity = DtVendor.Rows(index)("VendorCity")
                    Else
                        vendorData.VendorCity = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorProvinceName")) Then
                        vendorData.VendorProvinceName = DtVendor.Rows(index)("VendorProvinceName")
                    Else
                        vendorData.VendorProvinceName = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorZipCode")) Then
                        vendorData.VendorZipCode = DtVendor.Rows(index)("VendorZipCode")
                    Else
                        vendorData.VendorZipCode = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorTelephone")) Then
                        vendorData.VendorTelephone = DtVendor.Rows(index)("VendorTelephone")
                    Else
                        vendorData.VendorTelephone = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorMobile")) Then
                        vendorData.VendorMobile = DtVendor.Rows(index)("VendorMobile")
                    Else
                        vendorData.VendorMobile = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorFax")) Then
                        vendorData.VendorFax = DtVendor.Rows(index)("VendorFax")
                    Else
                        vendorData.VendorFax = ""
                    End If

                    If Not IsDBNull(DtVendor.Rows(index)("VendorEmail")) Then
                        vendorData.VendorEmail = DtVendor.Rows(index)("VendorEmail")
                    Else
                        vendorData.VendorEmail = ""
                    End If

                    vendorData.VendorTermOfPayment = DtVendor.Rows(index)("VendorTermOfPayment")

                    ' Applies the same null-to-0 and CInt rounding rule as in VendorInfo.
                    If IsDBNull(DtVendor.Rows(index)("VendorCreditDay")) Then
                        vendorData.VendorCreditDay = 0
                    Else
                        vendorData.VendorCreditDay = CInt(DtVendor.Rows(index)("VendorCreditDay"))
                    End If

                    ' The object is added only after all its fields are set, so a row that throws
                    ' partway is never appended.
                    listVendorData.Add(vendorData)
                Next
            End If

            strResultText = ""

            Return True
        Catch ex As Exception
            ' The partly built list stays in listVendorData, and the False return marks it as
            ' incomplete.
            strResultText = ex.Message
            Return False
        End Try

    End Function

#End Region

End Class
#End Region
