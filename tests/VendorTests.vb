Imports Xunit

Public Class VendorTests

    Private Shared Function OpenVendors() As MySql.Data.MySqlClient.MySqlConnection
        ' Province 10 has an English name (language 1) and a Thai one (language 2). Vendor 2 has
        ' no credit day, and neither vendor has an email.
        Return Db.Open("vendors,provinces",
            "INSERT INTO provinces VALUES (10,1,'Bangkok'),(10,2,'กรุงเทพ')",
            "INSERT INTO vendors (VendorID,ShopID,VendorGroupID,VendorCode,VendorName,VendorProvince,VendorTermOfPayment,VendorCreditDay) VALUES " &
            "(1,1,2,'V01','Fresh Farm',10,1,30),(2,1,3,'V02','Rice Mill',10,0,NULL)")
    End Function

    <Fact>
    Public Sub VendorInfoReadsOneVendorWithOrWithoutGroup()
        Using cnn = OpenVendors()
            Dim data As Vendor_Data = Nothing, message As String = Nothing
            ' Vendor 1 read in language 2 gets the Thai province name, and unset text fields come
            ' back empty.
            Assert.True(Vendors.VendorInfo(Db.Util, cnn, 1, 2, data, message))
            Assert.Equal("Fresh Farm", data.VendorName)
            Assert.Equal("กรุงเทพ", data.VendorProvinceName)
            Assert.Equal(30, data.VendorCreditDay)
            Assert.Equal("", data.VendorEmail)
            Assert.True(Vendors.VendorInfo(Db.Util, cnn, 1, 2, 1, data, message))
            Assert.Equal("V01", data.VendorCode)
            ' Vendor 1 is in group 2, so asking under group 3 still returns True but leaves
            ' VendorID at 0.
            Assert.True(Vendors.VendorInfo(Db.Util, cnn, 1, 3, 1, data, message))
            Assert.Equal(0, data.VendorID)
        End Using
    End Sub

    <Fact>
    Public Sub ListVendorInfoReadsEveryVendor()
        Using cnn = OpenVendors()
            Dim list As List(Of Vendor_Data) = Nothing, message As String = Nothing
            ' -1 for both filters returns every vendor, ordered by code. The NULL credit day is
            ' read as 0 and the province is named in language 1.
            Assert.True(Vendors.ListVendorInfo(Db.Util, cnn, -1, -1, 1, list, message))
            Assert.Equal(New String() {"V01", "V02"}, list.Select(Function(v) v.VendorCode).ToArray())
            Assert.Equal(0, list(1).VendorCreditDay)
            Assert.Equal("Bangkok", list(1).VendorProvinceName)
        End Using
    End Sub

End Class
