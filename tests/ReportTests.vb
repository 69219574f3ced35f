Imports System.Net
Imports MySql.Data.MySqlClient
Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSInventoryPOROModule
Imports Xunit

'Against the MariaDB and the site that ./serve starts; the tests of one class run one after another
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' Fixed staff, role, inventory and shop parameters; Print appends LangID and DocumentID.
    ''' </summary>
    Const PageUrl As String = "http://127.0.0.1:8080/Inventory/Report/CRReportPurchase.aspx?StaffID=5&StaffRoleID=1&InvenID=2&DocumentShopID=1"
    Dim objDB As New CDBUtil
    Dim objCnn As New MySqlConnection("Server=127.0.0.1;Port=3307;Database=pos;Uid=root;SslMode=None;CharSet=utf8mb4")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with all listed tables
    ''' emptied.
    ''' </summary>
    Public Sub New()
        objCnn.Open()
        For Each table As String In {"ProgramPropertyValue", "Provinces", "ProductLevel", "StaffRoleInventory", "Staffs", "CompanyProfile", "VendorGroup", "Vendors", "DocumentType", "Document", "Materials", "Units", "DocDetail"}
            objDB.List("DELETE FROM " & table, objCnn)
        Next
    End Sub

    ''' <summary>
    ''' Runs after each test and closes the connection the constructor opened.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        objCnn.Close()
    End Sub

    Sub Put(ByVal table As String, ByVal ParamArray values() As Object)
        Dim names(values.Length - 1) As String
        For i As Integer = 0 To values.Length - 1
            names(i) = "@p" & i
        Next
        ' The INSERT has no column list, so values must follow the table's column order;
        ' Put("Units", 1, "kg") becomes INSERT INTO Units VALUES (@p0,@p1).
        objDB.List("INSERT INTO " & table & " VALUES (" & String.Join(",", names) & ")", objCnn, values)
    End Sub

    'Document 100 of shop 1, saved (status 1), on credit, from vendor 3 of group 7 (shop 2), into inventory 2;
    'lines: no VAT with a discount, VAT on top, amount 0, VAT included
    Sub PutDocument()
        Put("Provinces", 10, "Bangkok")
        Put("ProductLevel", 1, "Head Office")
        Put("ProductLevel", 2, "Main Store")
        Put("Staffs", 5, "Somchai", "Jaidee")
        Put("CompanyProfile", 1, "Shop One Co", "1 Road", "Soi 2", "Pathum", 10, "10330", "02-1", "02-2", "TAX1")
        ' Group 7 belongs to shop 2, which LoadDocumentDetail reports as VendorGroupShopID.
        Put("VendorGroup", 7, 2)
        Put("Vendors", 3, 7, "V01", "Fresh Farm", "9 Lane", "Moo 4", "Nonthaburi", 10, "11000", "02-3", "02-4", 0)
        Put("DocumentType", 1, 1, "Purchase Order")
        Put("DocumentType", 1, 2, "ใบสั่งซื้อ")
        ' The DBNull entries leave columns unset; ApproveDate is among them and loads as Nothing.
        Put("Document", 100, 1, 1, "PO-1", "", "", #12/1/2026#, 1, "Rush", 3, 7, 2, 30, 2, 0, 0, DBNull.Value, 5, 5, 0, 0, #12/1/2026#, #12/2/2026#, DBNull.Value, DBNull.Value)
        Put("Units", 1, "kg")
        For i As Integer = 1 To 4
            Put("Materials", i, "M" & i, "Material " & i)
        Next
        ' Net prices: 2 × 50 − 10 = 90; 3 × 100 = 300 with 21 VAT on top; 0 × 10 = 0; 1 × 107 − 7
        ' = 100 with VAT included; together these give 507, 10, 490, 28 and 518.
        Put("DocDetail", 1, 100, 1, 1, 1, 2, 50, 10, 0, 0)
        Put("DocDetail", 2, 100, 1, 2, 1, 3, 100, 0, 1, 21)
        Put("DocDetail", 3, 100, 1, 3, 1, 0, 10, 0, 0, 0)
        Put("DocDetail", 4, 100, 1, 4, 1, 1, 107, 0, 2, 7)
    End Sub

    ''' <summary>
    ''' documentID is a String, so a non-numeric value can be sent; the response is read as UTF-8 so
    ''' Thai text survives.
    ''' </summary>
    Function Print(ByVal langID As Integer, ByVal documentID As String) As String
        Dim client As New WebClient With {.Encoding = Text.Encoding.UTF8}
        Return client.DownloadString(PageUrl & "&LangID=" & langID & "&DocumentID=" & documentID)
    End Function

    Function PrintData(ByVal langID As Integer) As XElement
        ' The page answers with XML: a File attribute naming the report file, with the data set
        ' beneath it.
        Return XElement.Parse(Print(langID, 100))
    End Function

    <Fact>
    Sub PrintsDocumentInEnglishAndThai()
        PutDocument()
        Dim report As XElement = PrintData(1)
        Assert.Equal("CRPurchase-EN.rpt", report.@File)
        Dim header As XElement = report...<dtDocHeader>(0)
        Assert.Equal("Purchase Order", header.<DocumentTypeName>.Value)
        ' A saved document's note gets the status name appended; NoteHasNoStatusNameOnceApproved
        ' checks that an approved one does not.
        Assert.Equal("Rush(Document Status : Saved)", header.<DocumentNote>.Value)
        Assert.Equal("Fresh Farm", header.<VendorName>.Value)
        ' The address parts, with the province name, are joined by two spaces.
        Assert.Equal("9 Lane  Moo 4  Nonthaburi  Bangkok  11000", header.<VendorAddress1>.Value)
        Assert.Equal("Credit", header.<VendorTermOfPayment>.Value)
        Assert.Equal("Main Store", header.<InventoryName>.Value)
        Assert.Equal("Somchai  Jaidee", header.<InsertBy>.Value)
        Assert.Equal("", header.<ApproveBy>.Value)
        Dim lines = From line In report...<dtDocDetail> Select line.<No>.Value & " " & line.<MaterialCode>.Value & " " & line.<MaterialVATType>.Value & " " & CDec(line.<MaterialNetPrice>.Value).ToString("0.##")
        ' The zero-amount line M3 is not printed, and the numbering closes the gap; VAT types 0, 1
        ' and 2 print as blank, E and V, and M4 prints 107 where LoadDocumentDetail computes 100.
        Assert.Equal({"1 M1  90", "2 M2 E 300", "3 M4 V 107"}, lines)
        Dim totals = From total In report...<dtDocSum>.Elements() Take 5 Select CDec(total.Value)
        ' The summary matches LoadDocumentDetail's totals; only the first five summary elements
        ' are compared.
        Assert.Equal({507D, 10D, 490D, 28D, 518D}, totals)
        Assert.Equal("", report...<GrandTotalText>.Value)
        Assert.Equal("Shop One Co|1 Road Soi 2  Pathum Bangkok 10330|TAX1", String.Join("|", report...<CompanyName>.Value, report...<CompanyAddress>.Value, report...<CompanyTaxId>.Value))

        report = PrintData(2)
        Assert.Equal("CRPurchase-TH.rpt", report.@File)
        ' In Thai the grand total 518 is spelled out through ConvertMoneyToAlphabet, and the
        ' status and the payment term are translated.
        Assert.Equal("ใบสั่งซื้อ|Rush(Document Status : บันทึก)|เครดิต|ห้าร้อยสิบแปดบาทถ้วน", String.Join("|", report...<DocumentTypeName>.Value, report...<DocumentNote>.Value, report...<VendorTermOfPayment>.Value, report...<GrandTotalText>.Value))

        ' An unknown document shows LoadDocumentDetail's message; a non-numeric ID shows the
        ' conversion error with its quotes HTML-encoded.
        Assert.StartsWith("Document not found", Print(1, 999))
        Assert.StartsWith("Conversion from string &quot;x&quot;", Print(1, "x"))
    End Sub

    <Fact>
    Sub ConvertsMoneyToThaiWords()
        ' Covers zero baht, a lone one, a tens digit of two with a units one, hundreds with a
        ' units one, satang and millions.
        Dim amounts() As Decimal = {0, 1, 21, 101, 1234.5D, 11000000}
        Assert.Equal({"ศูนย์บาทถ้วน", "หนึ่งบาทถ้วน", "ยี่สิบเอ็ดบาทถ้วน", "หนึ่งร้อยเอ็ดบาทถ้วน", "หนึ่งพันสองร้อยสามสิบสี่บาทห้าสิบสตางค์", "สิบเอ็ดล้านบาทถ้วน"},
                     amounts.Select(Function(amount) pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(amount)))
    End Sub

    <Fact>
    Sub LoadsDocumentWithNetPricesAndSummary()
        PutDocument()
        Dim objInv As New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, 5, 2, 1)
        Dim docData As New Document_Data
        Dim resultText As String = ""
        Assert.True(objInv.LoadDocumentDetail(100, 1, False, 0, 0, docData, resultText))
        ' Here the zero-amount line keeps its place with net price 0, unlike in the printed
        ' report.
        Assert.Equal({90D, 300D, 0D, 100D}, docData.DocDetailList.Select(Function(detail) detail.MaterialNetPrice))
        Dim sum As DocSummary_Data = docData.DocSummary
        Assert.Equal({507D, 10D, 490D, 28D, 518D}, {sum.SubTotal, sum.Discount, sum.NetPrice, sum.TotalVAT, sum.GrandTotal})
        Assert.Equal(2, docData.VendorGroupShopID)
        ' Nothing as a Date is Date.MinValue, the value ReadDate gives for a null.
        Assert.Equal(Nothing, docData.ApproveDate)

        Assert.False(objInv.LoadDocumentDetail(999, 1, False, 0, 0, New Document_Data, resultText))
        Assert.NotEqual("", resultText)
    End Sub

    <Fact>
    Sub StaffInfoIsFalseForNoStaff()
        Put("Staffs", 5, "Somchai", "Jaidee")
        Assert.False(Staffs.StaffInfo(objDB, objCnn, 0, New Staff_Data, ""))
    End Sub

    <Fact>
    Sub InventoryDefaultListsTheRolesInventories()
        Put("ProductLevel", 1, "Head Office")
        Put("ProductLevel", 2, "Main Store")
        Put("ProductLevel", 3, "Kitchen")
        Put("StaffRoleInventory", 1, 2)
        Put("StaffRoleInventory", 1, 3)
        ' Role 2's inventory must not appear, and the order follows ProductLevelID.
        Put("StaffRoleInventory", 2, 1)
        Dim sList As New List(Of Shop_Data)
        Shops.InventoryDefault(objDB, objCnn, 1, sList, "")
        Assert.Equal({"Main Store", "Kitchen"}, sList.Select(Function(sData) sData.ProductLevelName))
    End Sub

    <Fact>
    Sub NoteHasNoStatusNameOnceApproved()
        PutDocument()
        ' There is no WHERE clause: every document, here only document 100, becomes approved.
        objDB.List("UPDATE Document SET DocumentStatus=@p0", objCnn, 2)
        Assert.Equal("Rush", PrintData(1)...<DocumentNote>.Value)
    End Sub

    <Fact>
    Sub CompanyOfVendorGroupShopPrintsWithSetting()
        PutDocument()
        Put("CompanyProfile", 2, "Group Co", "", "", "", 10, "", "", "", "")
        ' With this ProgramPropertyValue row present, the printed company is the profile of shop
        ' 2, the vendor group's shop, rather than that of shop 1.
        Put("ProgramPropertyValue", 3, 16, 1, "1")
        Assert.Equal("Group Co", PrintData(1)...<CompanyName>.Value)
    End Sub
End Class
