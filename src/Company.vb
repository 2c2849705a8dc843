' Loads one company or one account row through the InventoryData loaders and copies it into a
' Company_Data object that is handed back by reference, turning every DBNull column into an empty
' string. CompanyInfo fills the company address block and a separate delivery block, and runs a
' second query in the same language to turn the delivery province id into a name. AccountDataInfo
' maps account columns onto the same company fields and blanks the delivery fields. Both return
' True with an empty result text on success, or False with the exception message, and keep no
' state between calls.
Imports System.Web
Imports System.Web.Mail
Imports MySql.Data.MySqlClient

<Serializable()> _
Public Class Company
    ''' <summary>
    ''' Only the first returned row is used. When no row comes back, the method still returns True
    ''' with a fresh, unfilled Company_Data, so a True result alone does not prove the company
    ''' exists.
    ''' </summary>
    Public Shared Function CompanyInfo(ByVal objDB As POSMySQL.POSControl.CDBUtil, _
                                ByVal objCnn As MySqlConnection, _
                                ByVal invId As Integer, _
                                ByVal langID As Integer, _
                                ByRef companyData As Company_Data, _
                                ByRef strResultText As String) As Boolean
        Try
            Dim dtCompany As DataTable
            ' Created empty rather than left Nothing, so the Rows.Count test before
            ' DeliveryProvince is assigned still works when the province lookup is skipped.
            Dim dtProvince As New DataTable

            ' The caller's object is replaced before any query runs. If a later step throws, the
            ' caller receives this new, partly filled object together with False.
            companyData = New Company_Data()

            'load company data
            dtCompany = InventoryData.LoadCompanyInfo(objDB, objCnn, invId, langID)
            If dtCompany.Rows.Count > 0 Then

                ' CompanyId is the only field read without a DBNull check; CInt fails on a null
                ' and control jumps to the Catch block.
                companyData.CompanyId = CInt(dtCompany.Rows(0).Item("CompanyId"))
                If Not IsDBNull(dtCompany.Rows(0).Item("CompanyName")) Then
                    ' The column value is an Object assigned straight to the property, relying on
                    ' implicit conversion, which the language allows only with Option Strict Off.
                    companyData.CompanyName = dtCompany.Rows(0).Item("CompanyName")
                Else
                    companyData.CompanyName = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("accountingcode")) Then
                    ' The accountingcode column, not a branch column, is what fills BranchNo.
                    companyData.BranchNo = dtCompany.Rows(0).Item("accountingcode")
                Else
                    companyData.BranchNo = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("CompanyAddress1")) Then
                    companyData.CompanyAddress1 = dtCompany.Rows(0).Item("CompanyAddress1")
                Else
                    companyData.CompanyAddress1 = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("CompanyAddress2")) Then
                    companyData.CompanyAddress2 = dtCompany.Rows(0).Item("CompanyAddress2")
                Else
                    companyData.CompanyAddress2 = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("CompanyCity")) Then
                    companyData.CompanyCity = dtCompany.Rows(0).Item("CompanyCity")
                Else
                    companyData.CompanyCity = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("ProvinceName")) Then
                    ' The company province name arrives already resolved in the loaded row, unlike
                    ' the delivery province, which is stored as an id and looked up below.
                    companyData.CompanyProvinceName = dtCompany.Rows(0).Item("ProvinceName")
                Else
                    companyData.CompanyProvinceName = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("CompanyZipCode")) Then
                    companyData.CompanyZipCode = dtCompany.Rows(0).Item("CompanyZipCode")
                Else
                    companyData.CompanyZipCode = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("CompanyTelephone")) Then
                    companyData.CompanyTelephone = dtCompany.Rows(0).Item("CompanyTelephone")
                Else
                    companyData.CompanyTelephone = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("CompanyFax")) Then
                    companyData.CompanyFax = dtCompany.Rows(0).Item("CompanyFax")
                Else
                    companyData.CompanyFax = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("CompanyTaxID")) Then
                    companyData.CompanyTaxID = dtCompany.Rows(0).Item("CompanyTaxID")
                Else
                    companyData.CompanyTaxID = ""
                End If

                ' A null province id is not looked up, so dtProvince stays empty.
                If Not IsDBNull(dtCompany.Rows(0).Item("DeliveryProvince")) Then
                    ' The id is converted with CInt and passed with the same langID, so a
                    ' DeliveryProvince of 10 is looked up as province 10 in the caller's language;
                    ' the name is read from the first row of that result.
                    dtProvince = InventoryData.LoadProvinces(objDB, objCnn, CInt(dtCompany.Rows(0).Item("DeliveryProvince")), langID)
                End If

                If Not IsDBNull(dtCompany.Rows(0).Item("DeliveryName")) Then
                    companyData.DeliveryName = dtCompany.Rows(0).Item("DeliveryName")
                Else
                    companyData.DeliveryName = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("DeliveryAddress1")) Then
                    companyData.DeliveryAddress1 = dtCompany.Rows(0).Item("DeliveryAddress1")
                Else
                    companyData.DeliveryAddress1 = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("DeliveryAddress2")) Then
                    companyData.DeliveryAddress2 = dtCompany.Rows(0).Item("DeliveryAddress2")
                Else
                    companyData.DeliveryAddress2 = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("DeliveryCity")) Then
                    companyData.DeliveryCity = dtCompany.Rows(0).Item("DeliveryCity")
                Else
                    companyData.DeliveryCity = ""
                End If
                ' A null or unknown province id, or one with no row in langID, gives "".
                If dtProvince.Rows.Count > 0 AndAlso Not IsDBNull(dtProvince.Rows(0).Item("ProvinceName")) Then
                    companyData.DeliveryProvince = dtProvince.Rows(0).Item("ProvinceName")
                Else
                    companyData.DeliveryProvince = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("DeliveryZipCode")) Then
                    companyData.DeliveryZipCode = dtCompany.Rows(0).Item("DeliveryZipCode")
                Else
                    companyData.DeliveryZipCode = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("DeliveryTelephone")) Then
                    companyData.DeliveryTelephone = dtCompany.Rows(0).Item("DeliveryTelephone")
                Else
                    companyData.DeliveryTelephone = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("DeliveryFax")) Then
                    companyData.DeliveryFax = dtCompany.Rows(0).Item("DeliveryFax")
                Else
                    companyData.DeliveryFax = ""
                End If
            End If
            ' Cleared on success so that a message the caller passed in does not survive a
            ' successful call.
            strResultText = ""
            Return True

        Catch ex As Exception
            ' Any failure, including a null CompanyId, is turned into a False result rather
            ' than propagated.
            strResultText = ex.Message
            ' Callers must check the Boolean, since the exception is not rethrown and companyData
            ' may already hold some fields.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills the same Company_Data shape from an account row, so callers can handle an account and
    ''' a company alike. Like CompanyInfo, it returns True with an unfilled object when no row
    ''' matches accountID.
    ''' </summary>
    Public Shared Function AccountDataInfo(ByVal objDB As POSMySQL.POSControl.CDBUtil, _
                            ByVal objCnn As MySqlConnection, _
                            ByVal accountID As Integer, _
                            ByVal langID As Integer, _
                            ByRef companyData As Company_Data, _
                            ByRef strResultText As String) As Boolean
        Try
            Dim dtCompany As DataTable

            ' As in CompanyInfo, the new object is assigned before the query, so a failure returns
            ' a partly filled object with False.
            companyData = New Company_Data()

            'load account data
            dtCompany = InventoryData.LoadAccountDataInfo(objDB, objCnn, accountID, langID)
            If dtCompany.Rows.Count > 0 Then

                ' AccountID becomes CompanyId; a null here makes CInt throw, which the Catch turns
                ' into a False result.
                companyData.CompanyId = CInt(dtCompany.Rows(0).Item("AccountID"))
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountName")) Then
                    companyData.CompanyName = dtCompany.Rows(0).Item("AccountName")
                Else
                    companyData.CompanyName = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountCode")) Then
                    ' AccountCode fills BranchNo, matching the role accountingcode plays in
                    ' CompanyInfo.
                    companyData.BranchNo = dtCompany.Rows(0).Item("AccountCode")
                Else
                    companyData.BranchNo = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountAddress1")) Then
                    companyData.CompanyAddress1 = dtCompany.Rows(0).Item("AccountAddress1")
                Else
                    companyData.CompanyAddress1 = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountAddress2")) Then
                    companyData.CompanyAddress2 = dtCompany.Rows(0).Item("AccountAddress2")
                Else
                    companyData.CompanyAddress2 = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountCity")) Then
                    companyData.CompanyCity = dtCompany.Rows(0).Item("AccountCity")
                Else
                    companyData.CompanyCity = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("ProvinceName")) Then
                    ' The account row carries the resolved ProvinceName column itself, so no
                    ' second province query is needed here.
                    companyData.CompanyProvinceName = dtCompany.Rows(0).Item("ProvinceName")
                Else
                    companyData.CompanyProvinceName = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountZipCode")) Then
                    companyData.CompanyZipCode = dtCompany.Rows(0).Item("AccountZipCode")
                Else
                    companyData.CompanyZipCode = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountTelephone")) Then
                    companyData.CompanyTelephone = dtCompany.Rows(0).Item("AccountTelephone")
                Else
                    companyData.CompanyTelephone = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountFax")) Then
                    companyData.CompanyFax = dtCompany.Rows(0).Item("AccountFax")
                Else
                    companyData.CompanyFax = ""
                End If
                If Not IsDBNull(dtCompany.Rows(0).Item("AccountTaxID")) Then
                    companyData.CompanyTaxID = dtCompany.Rows(0).Item("AccountTaxID")
                Else
                    companyData.CompanyTaxID = ""
                End If

                ' Accounts have no delivery address, so every delivery field is set to ""
                ' explicitly and callers never see Company_Data defaults there. This happens only
                ' when a row was found.
                companyData.DeliveryName = ""
                companyData.DeliveryAddress1 = ""
                companyData.DeliveryAddress2 = ""
                companyData.DeliveryCity = ""
                companyData.DeliveryProvince = ""
                companyData.DeliveryZipCode = ""
                companyData.DeliveryTelephone = ""
                companyData.DeliveryFax = ""
                
            End If
            ' The result text is reset on success, matching CompanyInfo.
            strResultText = ""
            Return True

        Catch ex As Exception
            ' The exception message is the only failure detail returned to the caller.
            strResultText = ex.Message
            Return False
        End Try
    End Function


End Class
