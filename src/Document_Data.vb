''' <summary>
''' One entry of a drop-down list.
''' </summary>
<Serializable()> _
Public Class ListItem_Data
    Public Property Text As String
    ''' <summary>
    ''' Program prints Value and then Text for each status item.
    ''' </summary>
    Public Property Value As Integer
End Class

''' <summary>
''' One line of a stock count file or working table.
''' </summary>
<Serializable()> _
Public Class FileTemplateForImportExportStockCount
    Public Property ShopCode As String
    Public Property MaterialID As Integer
    Public Property MaterialCode As String
    Public Property MaterialName As String
    Public Property BalanceAmount As Decimal
    Public Property CountAmount As Decimal
    ''' <summary>
    ''' BalanceAmount, CountAmount and DiffAmount are Decimal, so fractional stock quantities are
    ''' kept.
    ''' </summary>
    Public Property DiffAmount As Decimal
    Public Property UnitLargeID As Integer
    Public Property MaterialUnitName As String
End Class

''' <summary>
''' The template settings of one document type.
''' </summary>
<Serializable()> _
Public Class DocumentTemplateSetting_Data
    Public Property DocumentTypeID As Integer
    Public Property DocumentTypeName As String
    ''' <summary>
    ''' The tests set and read RemoveZeroAmount, UsePrice and UseQuantity only as 0 or 1, and they
    ''' read the seeded row (3,1,0,1,5) back as 1, 0, 1 and 5.
    ''' </summary>
    Public Property RemoveZeroAmount As Integer
    Public Property UsePrice As Integer
    Public Property UseQuantity As Integer
    ''' <summary>
    ''' The tests store MaxLenTemplatecode as the length passed to AddNewDocumentTemplateSetting or
    ''' UpdateDocumentTemplateSetting, for example 8 or 12.
    ''' </summary>
    Public Property MaxLenTemplatecode As Integer
End Class

''' <summary>
''' GetDocumentTypeForAddNewTemplateSetting returns these, one for each type that can still be given
''' a template setting.
''' </summary>
<Serializable()> _
Public Class DocumentType_data
    Public Property DocumentTypeID As Integer
    Public Property DocumentTypeName As String
End Class

<Serializable()> _
Public Class DocumentTypeGroup_Data
    Public Property DocumentTypeGroupID As Integer
    Public Property DocumentTypeGroupName As String
End Class

<Serializable()> _
Public Class DocumentStockCountRequestSetting_Data
    Public Property StockRequestID As Integer
    Public Property StockRequestName As String
    ''' <summary>
    ''' The tests seed these two IDs from the third and fourth columns of
    ''' DocumentStockCountRequestSetting, giving 10 and 30 for 'Monthly'.
    ''' </summary>
    Public Property StockDocumentTypeID As Integer
    Public Property RequestDocumentTypeID As Integer
End Class
