Namespace POSMySQL.POSControl
    Public Class Vendors
        'deleteStatus: 0 a vendor in use, 1 a deleted one, 2 either
        Public Shared Function VendorInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal vendorID As Integer, ByVal vendorGroupID As Integer, ByVal deleteStatus As Integer, ByRef vendorData As Vendor_Data, ByRef resultText As String) As Boolean
            ' The vendor must match both vendorID and vendorGroupID; with deleteStatus 2 any
            ' Deleted value passes, otherwise only an equal one, so vendor 3 of group 7 with
            ' Deleted 0 is found with 0 or 2 but not with 1.
            Dim dt As DataTable = objDB.List("SELECT v.*, p.ProvinceName FROM Vendors v LEFT JOIN Provinces p ON p.ProvinceID=v.ProvinceID WHERE v.VendorID=@p0 AND v.VendorGroupID=@p1 AND (@p2=2 OR v.Deleted=@p2)", objCnn, vendorID, vendorGroupID, deleteStatus)
            If dt.Rows.Count = 0 Then
                resultText = "Vendor not found"
                Return False
            End If
            Dim dr As DataRow = dt.Rows(0)
            ' Null text columns become empty strings through ToString.
            vendorData.VendorCode = dr("VendorCode").ToString
            vendorData.VendorName = dr("VendorName").ToString
            vendorData.VendorAddress1 = dr("VendorAddress1").ToString
            vendorData.VendorAddress2 = dr("VendorAddress2").ToString
            vendorData.VendorCity = dr("VendorCity").ToString
            ' The province name comes from the LEFT JOIN and is empty when the vendor's ProvinceID
            ' has no Provinces row.
            vendorData.VendorProvinceName = dr("ProvinceName").ToString
            vendorData.VendorZipCode = dr("VendorZipCode").ToString
            vendorData.VendorTelephone = dr("VendorTelephone").ToString
            vendorData.VendorFax = dr("VendorFax").ToString
            Return True
        End Function
    End Class
End Namespace
