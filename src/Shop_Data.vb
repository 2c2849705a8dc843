''' <summary>
''' One inventory (ProductLevel) or inventory view as Shops fills it.
''' </summary>
<Serializable()> _
Public Class Shop_Data
    Public Property ProductLevelID As Integer
    Public Property ProductLevelCode As String
    Public Property ProductLevelName As String
    Public Property IsDefault As Boolean
    Public Property HeadOrBranch As Integer
End Class

''' <summary>
''' One entry of a day, month or year drop-down list.
''' </summary>
<Serializable()> _
Public Class DropDownListDate_Data
    Public Property Text As String
    Public Property Value As Integer
End Class

''' <summary>
''' The receive settings of ProgramPropertyValue, one field a PropertyID.
''' </summary>
<Serializable()> _
Public Class PropertyValue_Data
    Public Property PrintDefaultCystalOrPrintOtherCystal As Integer
    Public Property HasTemplateFeature As Integer
    Public Property HasPrefinishFeature As Integer
    Public Property ReceiveFromPage As Integer
    Public Property CanEditMaterialAmount As Integer
    Public Property DisplayStockCard As Integer
    Public Property CreateConnectionDatabasePODocument As Integer
End Class

''' <summary>
''' The database connection of one inventory.
''' </summary>
<Serializable()> _
Public Class IPConnection_Data
    Public Property ProductLevelID As Integer
    Public Property ProductLevelCode As String
    Public Property ProductLevelName As String
    Public Property DatabaseName As String
    Public Property IPConnection As String
End Class
