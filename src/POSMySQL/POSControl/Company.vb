Namespace POSMySQL.POSControl
    Public Class Company
        'The company profile of a shop
        Public Shared Function CompanyInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByRef companyData As Company_Data, ByRef resultText As String) As Boolean
            ' The LEFT JOIN keeps the profile when its province is missing, giving an empty
            ' province name; if several profiles share the ShopID, only the first returned row is
            ' used.
            Dim dt As DataTable = objDB.List("SELECT c.*, p.ProvinceName FROM CompanyProfile c LEFT JOIN Provinces p ON p.ProvinceID=c.ProvinceID WHERE c.ShopID=@p0", objCnn, shopID)
            ' resultText is left untouched on success.
            If dt.Rows.Count = 0 Then
                resultText = "Company profile not found"
                Return False
            End If
            Dim dr As DataRow = dt.Rows(0)
            ' ToString turns database nulls into empty strings; companyData must already be an
            ' object, since its fields are written directly.
            companyData.CompanyName = dr("CompanyName").ToString
            companyData.CompanyAddress1 = dr("CompanyAddress1").ToString
            companyData.CompanyAddress2 = dr("CompanyAddress2").ToString
            companyData.CompanyCity = dr("CompanyCity").ToString
            companyData.CompanyProvinceName = dr("ProvinceName").ToString
            companyData.CompanyZipCode = dr("CompanyZipCode").ToString
            companyData.CompanyTelephone = dr("CompanyTelephone").ToString
            companyData.CompanyFax = dr("CompanyFax").ToString
            companyData.CompanyTaxID = dr("CompanyTaxID").ToString
            Return True
        End Function
    End Class
End Namespace
