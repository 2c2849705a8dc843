''' <summary>
''' One vendor as Vendors fills it.
''' </summary>
<Serializable()> _
Public Class Vendor_Data
    ''' <summary>
    ''' The tests show VendorID stays 0 when VendorInfo matches no vendor.
    ''' </summary>
    Public Property VendorID As Integer
    Public Property ShopID As Integer
    Public Property VendorCode As String
    Public Property VendorName As String
    Public Property VendorFirstName As String
    Public Property VendorLastName As String
    Public Property VendorAddress1 As String
    Public Property VendorAddress2 As String
    Public Property VendorCity As String
    Public Property VendorProvinceName As String
    Public Property VendorZipCode As String
    Public Property VendorTelephone As String
    Public Property VendorMobile As String
    Public Property VendorFax As String
    Public Property VendorEmail As String
    ''' <summary>
    ''' VendorTermOfPayment and VendorCreditDay are whole numbers, while every other contact detail
    ''' of the vendor is held as text.
    ''' </summary>
    Public Property VendorTermOfPayment As Integer
    Public Property VendorCreditDay As Integer
End Class
