Imports Xunit

''' <summary>
''' Each test calls Db.Open to empty the tables it names and to seed its own rows, then calls the
''' library with Db.Util and the open connection. The tests run one at a time because they share one
''' database.
''' </summary>
Public Class CompanyStaffTests

    <Fact>
    Public Sub CompanyInfoReadsCompanyWithBothProvinces()
        ' The company row stores province IDs 10 and 20, and CompanyInfo turns them into the names
        ' held in provinces.
        Using cnn = Db.Open("companyprofile,provinces", _
            "INSERT INTO provinces VALUES (10,1,'Bangkok'),(20,1,'Chiang Mai')", _
            "INSERT INTO companyprofile (CompanyID,CompanyName,AccountingCode,CompanyProvince,DeliveryName,DeliveryProvince) VALUES (3,'Siam Foods','00001',10,'Warehouse',20)")
            Dim data As Company_Data = Nothing, message As String = Nothing
            Assert.True(Company.CompanyInfo(Db.Util, cnn, 3, 1, data, message))
            Assert.Equal("Siam Foods", data.CompanyName)
            Assert.Equal("00001", data.BranchNo)
            Assert.Equal("Bangkok", data.CompanyProvinceName)
            Assert.Equal("Chiang Mai", data.DeliveryProvince)
            ' CompanyFax was never inserted, so its NULL is read back as an empty string, not
            ' Nothing.
            Assert.Equal("", data.CompanyFax)
        End Using
    End Sub

    <Fact>
    Public Sub AccountDataInfoFillsCompanyShape()
        Using cnn = Db.Open("AccountData,provinces", _
            "INSERT INTO provinces VALUES (20,1,'Chiang Mai')", _
            "INSERT INTO AccountData (AccountID,AccountCode,AccountName,AccountProvince,AccountTaxID) VALUES (7,'AC7','Lanna Trading',20,'0105')")
            Dim data As Company_Data = Nothing, message As String = Nothing
            ' AccountDataInfo fills the company shape from AccountData: AccountID goes to
            ' CompanyId, AccountName to CompanyName, AccountCode to BranchNo and AccountTaxID to
            ' CompanyTaxID.
            Assert.True(Company.AccountDataInfo(Db.Util, cnn, 7, 1, data, message))
            Assert.Equal(7, data.CompanyId)
            Assert.Equal("Lanna Trading", data.CompanyName)
            Assert.Equal("AC7", data.BranchNo)
            Assert.Equal("Chiang Mai", data.CompanyProvinceName)
            Assert.Equal("0105", data.CompanyTaxID)
            ' The delivery fields have no value in the seeded account row, so they come back
            ' empty.
            Assert.Equal("", data.DeliveryName)
        End Using
    End Sub

    <Fact>
    Public Sub StaffInfoReadsOneStaff()
        ' Staff 5 has a NULL last name, which StaffInfo must read as "".
        Using cnn = Db.Open("staffs", "INSERT INTO staffs VALUES (5,2,'S05','Somchai',NULL),(6,3,'S06','Malee','Dee')")
            Dim data As Staff_Data = Nothing, message As String = Nothing
            Assert.True(Staffs.StaffInfo(Db.Util, cnn, 5, data, message))
            Assert.Equal(2, data.StaffRoleID)
            Assert.Equal("S05", data.StaffCode)
            Assert.Equal("Somchai", data.StaffFirstName)
            Assert.Equal("", data.StaffLastName)
        End Using
    End Sub

    <Fact>
    Public Sub ListStaffInfoReadsAllStaff()
        Using cnn = Db.Open("staffs", "INSERT INTO staffs VALUES (5,2,'S05','Somchai','Jai'),(6,3,'S06','Malee','Dee')")
            Dim list As List(Of Staff_Data) = Nothing, message As String = Nothing
            Assert.True(Staffs.ListStaffInfo(Db.Util, cnn, list, message))
            ' Both staff rows are returned, with staff 5 before staff 6.
            Assert.Equal(New Integer() {5, 6}, list.Select(Function(s) s.StaffID).ToArray())
            Assert.Equal("Dee", list(1).StaffLastName)
        End Using
    End Sub

    ''' <summary>
    ''' Each lookup here matches no row and still returns True with a new record. Its IDs stay 0 and
    ''' its strings stay Nothing, unlike a found row's NULL columns, which read as "". Message is
    ''' reset from "old" to "".
    ''' </summary>
    <Fact>
    Public Sub LookupsThatMatchNothingReturnFreshRecords()
        Using cnn = Db.Open("companyprofile,staffs,vendors,ProductLevel")
            Dim companyData As Company_Data = Nothing, staffData As Staff_Data = Nothing
            Dim vendorData As Vendor_Data = Nothing, shopData As Shop_Data = Nothing, message As String = "old"
            Assert.True(Company.CompanyInfo(Db.Util, cnn, 99, 1, companyData, message))
            Assert.Equal(0, companyData.CompanyId)
            Assert.Equal("", message)
            Assert.True(Staffs.StaffInfo(Db.Util, cnn, 99, staffData, message))
            Assert.Null(staffData.StaffCode)
            Assert.True(Vendors.VendorInfo(Db.Util, cnn, 99, 1, vendorData, message))
            Assert.Equal(0, vendorData.VendorID)
            Assert.True(Shops.ShopInfo(Db.Util, cnn, 99, shopData, message))
            Assert.Null(shopData.ProductLevelName)
        End Using
    End Sub

    <Fact>
    Public Sub CompanyInfoLeavesMissingDeliveryProvinceEmpty()
        Using cnn = Db.Open("companyprofile,provinces", _
            "INSERT INTO provinces VALUES (10,1,'Bangkok')", _
            "INSERT INTO companyprofile (CompanyID,CompanyName,CompanyProvince,DeliveryName,DeliveryProvince,DeliveryZipCode) VALUES (3,'Siam Foods',10,'Warehouse',NULL,'10110')")
            Dim data As Company_Data = Nothing, message As String = Nothing
            Assert.True(Company.CompanyInfo(Db.Util, cnn, 3, 1, data, message), message)
            Assert.Equal("Warehouse", data.DeliveryName)
            Assert.Equal("", data.DeliveryProvince)
            Assert.Equal("10110", data.DeliveryZipCode)
        End Using
    End Sub

End Class
