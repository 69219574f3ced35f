Namespace POSMySQL.POSControl
    ''' <summary>
    ''' Holds the ProductLevelName that Shops reads from ProductLevel, both for inventory lists and
    ''' for a single shop.
    ''' </summary>
    Public Class Shop_Data
        Public ProductLevelName As String
    End Class

    ''' <summary>
    ''' Filled by Vendors.VendorInfo; VendorProvinceName comes from the Provinces join and is empty
    ''' when none matches.
    ''' </summary>
    Public Class Vendor_Data
        Public VendorCode As String
        Public VendorName As String
        Public VendorAddress1 As String
        Public VendorAddress2 As String
        Public VendorCity As String
        Public VendorProvinceName As String
        Public VendorZipCode As String
        Public VendorTelephone As String
        Public VendorFax As String
    End Class

    Public Class Staff_Data
        Public StaffFirstName As String
        Public StaffLastName As String
    End Class

    ''' <summary>
    ''' Filled by Company.CompanyInfo, with CompanyProvinceName taken from the Provinces join.
    ''' </summary>
    Public Class Company_Data
        Public CompanyName As String
        Public CompanyAddress1 As String
        Public CompanyAddress2 As String
        Public CompanyCity As String
        Public CompanyProvinceName As String
        Public CompanyZipCode As String
        Public CompanyTelephone As String
        Public CompanyFax As String
        Public CompanyTaxID As String
    End Class

    ''' <summary>
    ''' Value is the list position, which for Documents.Status is the document status code.
    ''' </summary>
    Public Class ListItem_Data
        Public Value As Integer
        Public Text As String
    End Class

    Public Class PropertyValue_Data
    End Class
End Namespace
