''' <summary>
''' A company profile, or a trading account in the same shape, as Company fills it.
''' </summary>
<Serializable()> _
Public Class Company_Data
    ''' <summary>
    ''' The tests show CompanyId is 0 when CompanyInfo matches no row, and AccountDataInfo fills it
    ''' from AccountID.
    ''' </summary>
    Public Property CompanyId As Integer
    Public Property CompanyName As String
    ''' <summary>
    ''' The tests read BranchNo from AccountingCode for a company and from AccountCode for an
    ''' account. It is text, so a code such as "00001" keeps its zeros.
    ''' </summary>
    Public Property BranchNo As String
    Public Property CompanyAddress1 As String
    Public Property CompanyAddress2 As String
    Public Property CompanyCity As String
    ''' <summary>
    ''' The province fields hold names looked up in provinces, not the stored IDs.
    ''' </summary>
    Public Property CompanyProvinceName As String
    Public Property CompanyZipCode As String
    Public Property CompanyTelephone As String
    Public Property CompanyFax As String
    Public Property CompanyTaxID As String
    Public Property DeliveryName As String
    Public Property DeliveryAddress1 As String
    Public Property DeliveryAddress2 As String
    Public Property DeliveryCity As String
    Public Property DeliveryProvince As String
    Public Property DeliveryZipCode As String
    Public Property DeliveryTelephone As String
    Public Property DeliveryFax As String
End Class
