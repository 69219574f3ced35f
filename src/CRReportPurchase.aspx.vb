Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.Profile

Imports System.Globalization

Imports POSMySQL
Imports POSMySQL.POSControl
Imports pRoMiSeLanguage
Imports pRoMiSeUtil
Imports ClsWebInventory
Imports POSInventoryPOROModule

Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

''' <summary>
''' Turns one stored purchase document into a PDF using a Crystal Reports template, and writes that
''' PDF straight into the HTTP response. Page_Init picks the template file from the LangID query
''' value. Page_Load then opens the database connection and reads the staff and language parameters.
''' It loads the document into docData through the inventory module, and GenarateDataset turns
''' docData plus vendor, shop, staff and company lookups into a four-table DataSet for the report.
''' GenarateDataset reads docData, so LoadNewDocument must succeed first. The connection opened in
''' Page_Load is shared by every lookup and is closed in Page_Unload.
''' </summary>
Public Class Inventory_Report_CRReportPurchase
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents CrReport As Global.CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Set in Page_Init and read in Page_Load, so the template is chosen before any data is loaded.
    ''' </summary>
    Dim crPath As String = ""
    Dim objDB As New CDBUtil
    ''' <summary>
    ''' This placeholder is replaced by the connection from EstablishConnection in Page_Load. Every
    ''' lookup in this page reuses that one connection until Page_Unload closes it.
    ''' </summary>
    Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Filled by LoadNewDocument and read throughout GenarateDataset.
    ''' </summary>
    Dim docData As Document_Data
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule
    ''' <summary>
    ''' In a custom date format, "/" stands for the culture's date separator. Using the invariant
    ''' culture makes it a literal slash whatever the server's locale is.
    ''' </summary>
    Dim InvC As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Overwritten from the InvenID query value before the inventory module is built.
    ''' </summary>
    Dim InvId As Integer = 1

    ''' <summary>
    ''' langID, staffID and staffRoleID keep these defaults when the matching query value is missing
    ''' or not numeric.
    ''' </summary>
    Dim langID As Integer = 1
    Dim staffID As Integer = 2
    Dim staffRoleID As Integer = 2
    Dim ListLangData As New List(Of Language_Data)
    Dim pms_url As String = ""

    Dim msgSave As String = ""
    Dim msgApprove As String = ""
    Dim msgCancel As String = ""
    Dim msgDelete As String = ""
    Dim ReceiveSetting As New PropertyValue_Data

    ''' <summary>
    ''' Exposes the request's profile as the default profile type through a direct cast.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, DefaultProfile)
        End Get
    End Property
    ''' <summary>
    ''' Returns the application object that serves the current request.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get

    End Property

    ''' <summary>
    ''' Runs before Page_Load, so crPath is ready when the report is loaded. For example, LangID=2
    ''' selects CRPurchase-TH.rpt, while LangID=1, LangID=3 or a missing LangID selects
    ''' CRPurchase-EN.rpt.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        If Request.QueryString("LangID") = 1 Then
            crPath = Server.MapPath("..\Report\CRPurchase-EN.rpt")
        ElseIf Request.QueryString("LangID") = 2 Then
            crPath = Server.MapPath("..\Report\CRPurchase-TH.rpt")
        Else
            crPath = Server.MapPath("..\Report\CRPurchase-EN.rpt")
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The connection is opened first because every later lookup, including the document
            ' load, passes objCnn.
            objCnn = objDB.EstablishConnection
            ' VB's And evaluates both sides. This is harmless here because IsNumeric returns False
            ' for Nothing. Only numeric values replace the default: StaffID=abc, for example,
            ' leaves staffID at 2.
            If Not Request.QueryString("LangID") Is Nothing And IsNumeric(Request.QueryString("LangID")) = True Then
                langID = CInt(Request.QueryString("LangID"))
            End If
            If Not Request.QueryString("StaffID") Is Nothing And IsNumeric(Request.QueryString("StaffID")) = True Then
                staffID = CInt(Request.QueryString("StaffID"))
            End If
            If Not Request.QueryString("StaffRoleID") Is Nothing And IsNumeric(Request.QueryString("StaffRoleID")) = True Then
                staffRoleID = CInt(Request.QueryString("StaffRoleID"))
            End If

            ' Builds a parameter suffix such as "&LangID=2&StaffID=2&StaffRoleID=2&InvenID="
            ' followed by the raw InvenID text.
            pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID")

            Dim resultText As String = ""
            Dim sList As New List(Of Shop_Data)
            ' resultText is a shared message buffer. LoadNewDocument later receives it ByRef and
            ' may overwrite it with its own failure text.
            Shops.InventoryDefault(objDB, objCnn, staffRoleID, sList, resultText)

            ' Unlike the three IDs above, InvenID is converted without an IsNumeric check. A
            ' non-numeric value throws, and the general Catch writes the error message instead of
            ' a PDF.
            InvId = CInt(Request.QueryString("InvenID"))
            docData = New Document_Data
            ' The module is bound to this staff member, inventory and language. LoadNewDocument
            ' relies on it to read the document.
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)

            ' DocumentShopID and DocumentID identify the document. Both old IDs are passed as 0.
            If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), 0, 0, resultText) = True Then
                Dim myData As DataSet = GenarateDataset()

                Using rprt As New ReportDocument()

                    ' The viewer control is hidden because the report is streamed as a PDF rather
                    ' than rendered inside the page.
                    CrReport.Visible = False
                    rprt.Load(crPath)
                    ' Crystal matches the report's tables to DataSet tables by name. That is why
                    ' GenarateDataset names its tables dtDocHeader, dtDocDetail, dtDocSum and
                    ' dtCompanyprofile.
                    rprt.SetDataSource(myData)
                    ' Passing False sends the PDF inline, not as a download, under the name
                    ' "Document". This export ends the response, which raises
                    ' ThreadAbortException; the empty Catch below absorbs it so it is not reported
                    ' as an error.
                    rprt.ExportToHttpResponse(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, Response, False, "Document")
                End Using
            Else
                ' On a failed load, the module's message is returned as HTML-encoded text in place
                ' of the PDF.
                Response.Write(Server.HtmlEncode(resultText))
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, including a bad query value or a report load or export error, is
            ' written to the response as encoded text.
            Response.Write(Server.HtmlEncode(ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Returns True only when LoadDocumentDetail fills docData. On failure, resultText carries the
    ''' module's message back to Page_Load.
    ''' </summary>
    Function LoadNewDocument(ShopID As Integer, DocID As Integer, oldShopID As Integer, oldDocID As Integer, ByRef resultText As String) As Boolean
        'READ DOCUMENT INFO
        If objInv.LoadDocumentDetail(DocID, ShopID, False, oldDocID, oldShopID, docData, resultText) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds the report's data: exactly one header row, one summary row and one company row, plus
    ''' zero or more detail rows. Each lookup that fails puts empty strings in its columns instead
    ''' of stopping the build.
    ''' </summary>
    Function GenarateDataset() As DataSet
        Dim ds As New DataSet
        Dim dtDocHeader As New DataTable
        Dim dtDocItem As New DataTable
        Dim dtDocSummary As New DataTable
        Dim dtCompanyProfile As New DataTable


        Dim dr As DataRow
        Dim drItem As DataRow
        Dim drSum As DataRow
        Dim drCompany As DataRow
        Dim resultText As String = ""

        dtDocHeader.Clear()
        ' The report sees the TableName, not the variable name. The other three tables likewise
        ' use the names dtDocDetail, dtDocSum and dtCompanyprofile.
        dtDocHeader.TableName = "dtDocHeader"
        dtDocHeader.Columns.Add("DocumentTypeName", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("DocumentNumber", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("DocumentRefNumber", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("InvoiceRef", Type.GetType("System.String"))
        ' DocumentDate is the only typed date column. Every other date in the header is stored as
        ' preformatted text.
        dtDocHeader.Columns.Add("DocumentDate", Type.GetType("System.DateTime"))
        dtDocHeader.Columns.Add("DocumentNote", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorCode", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorName", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorAddress1", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorAddress2", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorCity", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("ProvinceName", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorZipCode", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorTelephone", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorTermOfPayment", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorCreditDay", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("InventoryName", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("ToInventoryName", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("FromInventoryName", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("VendorFax", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("DueDate", Type.GetType("System.String"))


        dtDocHeader.Columns.Add("InsertBy", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("UpdateBy", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("ApproveBy", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("CancelBy", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("InsertDate", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("UpdateDate", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("ApproveDate", Type.GetType("System.String"))
        dtDocHeader.Columns.Add("CancelDate", Type.GetType("System.String"))

        dtDocItem.Clear()
        dtDocItem.TableName = "dtDocDetail"
        ' "No" is a text column that holds the running line number assigned in the detail loop.
        dtDocItem.Columns.Add("No", Type.GetType("System.String"))
        dtDocItem.Columns.Add("MaterialCode", Type.GetType("System.String"))
        dtDocItem.Columns.Add("MaterialName", Type.GetType("System.String"))
        dtDocItem.Columns.Add("Amount", Type.GetType("System.Decimal"))
        dtDocItem.Columns.Add("PricePerUnit", Type.GetType("System.Decimal"))
        dtDocItem.Columns.Add("UnitName", Type.GetType("System.String"))
        dtDocItem.Columns.Add("MaterialDiscount", Type.GetType("System.Decimal"))
        dtDocItem.Columns.Add("MaterialVAT", Type.GetType("System.Decimal"))
        dtDocItem.Columns.Add("MaterialVATType", Type.GetType("System.String"))
        dtDocItem.Columns.Add("MaterialNetPrice", Type.GetType("System.Decimal"))


        dtDocSummary.Clear()
        dtDocSummary.TableName = "dtDocSum"
        dtDocSummary.Columns.Add("SubTotal", Type.GetType("System.Decimal"))
        dtDocSummary.Columns.Add("Discount", Type.GetType("System.Decimal"))
        dtDocSummary.Columns.Add("NetPrice", Type.GetType("System.Decimal"))
        dtDocSummary.Columns.Add("TotalVAT", Type.GetType("System.Decimal"))
        dtDocSummary.Columns.Add("GrandTotal", Type.GetType("System.Decimal"))
        dtDocSummary.Columns.Add("GrandTotalText", Type.GetType("System.String"))

        dtCompanyProfile.Clear()
        dtCompanyProfile.TableName = "dtCompanyprofile"
        dtCompanyProfile.Columns.Add("CompanyName", Type.GetType("System.String"))
        dtCompanyProfile.Columns.Add("CompanyAddress", Type.GetType("System.String"))
        dtCompanyProfile.Columns.Add("CompanyTelephone", Type.GetType("System.String"))
        dtCompanyProfile.Columns.Add("CompanyFax", Type.GetType("System.String"))
        dtCompanyProfile.Columns.Add("CompanyTaxId", Type.GetType("System.String"))
        'get document Info
        dr = dtDocHeader.NewRow()

        dr("DocumentTypeName") = docData.DocumentTypeName
        dr("DocumentNumber") = docData.DocumentNumber
        dr("DocumentRefNumber") = docData.DocumentRefNumber
        dr("InvoiceRef") = docData.InvoiceRef
        dr("DocumentDate") = docData.DocumentDate

        ' Only status 1 appends the status name, with no space before it. For example, note
        ' "Urgent" becomes "Urgent(Document Status : " followed by the name and ")".
        If docData.DocumentStatus = 1 Then
            dr("DocumentNote") = docData.DocumentNote & "(Document Status : " & ShowStatusName(docData.DocumentStatus) & ")"
        Else
            dr("DocumentNote") = docData.DocumentNote
        End If

        'get vendor info
        Dim vendorData As New Vendor_Data
        ' If the vendor cannot be found, the Else branch fills every vendor column with empty
        ' strings.
        If Vendors.VendorInfo(objDB, objCnn, docData.VendorID, docData.VendorGroupID, 2, vendorData, resultText) = True Then

            dr("VendorCode") = vendorData.VendorCode
            dr("VendorName") = vendorData.VendorName

            ' The whole address is joined with double spaces into VendorAddress1. The separate
            ' address, city, province and zip columns are then left empty so the address appears
            ' only once.
            Dim strVendorAddress As String = vendorData.VendorAddress1.ToString & "  " & vendorData.VendorAddress2.ToString & "  " & vendorData.VendorCity.ToString & "  " & vendorData.VendorProvinceName.ToString & "  " & vendorData.VendorZipCode.ToString
            dr("VendorAddress1") = strVendorAddress
            dr("VendorAddress2") = ""
            dr("VendorCity") = ""
            dr("ProvinceName") = ""
            dr("VendorZipCode") = ""
            dr("VendorTelephone") = vendorData.VendorTelephone
            dr("VendorFax") = vendorData.VendorFax
            ' Thai output (langID 2) uses Thai text for the same two terms. In both languages, 1
            ' means cash, 2 means credit and any other value gives an empty string.
            If langID = 2 Then
                If docData.TermOfPayment = 1 Then
                    dr("VendorTermOfPayment") = "เงินสด"
                ElseIf docData.TermOfPayment = 2 Then
                    dr("VendorTermOfPayment") = "เครดิต"
                Else
                    dr("VendorTermOfPayment") = ""
                End If
            Else
                If docData.TermOfPayment = 1 Then
                    dr("VendorTermOfPayment") = "Cash"
                ElseIf docData.TermOfPayment = 2 Then
                    dr("VendorTermOfPayment") = "Credit"
                Else
                    dr("VendorTermOfPayment") = ""
                End If
            End If

            ' The credit days come from the document itself, not from the vendor record.
            dr("VendorCreditDay") = docData.CreditDay

        Else
            dr("VendorCode") = ""
            dr("VendorName") = ""
            dr("VendorAddress1") = ""
            dr("VendorAddress2") = ""
            dr("VendorCity") = ""
            dr("ProvinceName") = ""
            dr("VendorZipCode") = ""
            dr("VendorTelephone") = ""
            dr("VendorFax") = ""

            dr("VendorTermOfPayment") = ""
            dr("VendorCreditDay") = ""

        End If

        'get Inventory Info
        Dim sData As New Shop_Data
        ' The inventory, to-inventory and from-inventory names come from three separate ShopInfo
        ' calls, each using ProductLevelName. An ID that is not found gives an empty name.
        If Shops.ShopInfo(objDB, objCnn, docData.DocumentInventoryID, sData, resultText) = True Then
            dr("InventoryName") = sData.ProductLevelName
        Else
            dr("InventoryName") = ""
        End If

        'get To Inventory Info
        Dim sData1 As New Shop_Data
        If Shops.ShopInfo(objDB, objCnn, docData.DocumentToInventoryID, sData1, resultText) = True Then
            dr("ToInventoryName") = sData1.ProductLevelName
        Else
            dr("ToInventoryName") = ""
        End If

        'get From Inventory Info
        Dim sData2 As New Shop_Data
        If Shops.ShopInfo(objDB, objCnn, docData.DocumentFromInventoryID, sData2, resultText) = True Then
            dr("FromInventoryName") = sData2.ProductLevelName
        Else
            dr("FromInventoryName") = ""
        End If

        ' Comparing a Date with Nothing tests for the default DateTime value, which is treated as
        ' "no due date". The same test guards ApproveDate and CancelDate below.
        If docData.DueDate = Nothing Then
            dr("DueDate") = ""
        Else
            dr("DueDate") = docData.DueDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        End If

        'insertStaff info
        Dim staffData As New Staff_Data
        ' staffData is reused for all four staff lookups. A failed lookup writes an empty string,
        ' so a previous staff member's name never carries over.
        If Staffs.StaffInfo(objDB, objCnn, docData.InsertStaffID, staffData, resultText) = True Then
            dr("InsertBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            dr("InsertBy") = ""
        End If

        'updatestaff info
        If Staffs.StaffInfo(objDB, objCnn, docData.UpdateStaffID, staffData, resultText) = True Then
            dr("UpdateBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            dr("UpdateBy") = ""
        End If

        'Approve staff info
        If Staffs.StaffInfo(objDB, objCnn, docData.ApproveDocStaffID, staffData, resultText) = True Then
            dr("ApproveBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            dr("ApproveBy") = ""
        End If

        'Cancel staff info
        If Staffs.StaffInfo(objDB, objCnn, docData.CancelStaffID, staffData, resultText) = True Then
            dr("CancelBy") = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            dr("CancelBy") = ""
        End If

        ' Insert and update dates are always formatted, unlike approve and cancel dates, which can
        ' be left blank.
        dr("InsertDate") = docData.InsertDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        dr("UpdateDate") = docData.UpdateDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        If docData.ApproveDate = Nothing Then
            dr("ApproveDate") = ""
        Else
            dr("ApproveDate") = docData.ApproveDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        End If

        If docData.CancelDate = Nothing Then
            dr("CancelDate") = ""
        Else
            dr("CancelDate") = docData.CancelDate.ToString("d/MM/yyyy HH:mm:ss", InvC)
        End If


        ' The header table receives exactly one row.
        dtDocHeader.Rows.Add(dr)
        ds.Tables.Add(dtDocHeader)
        'end document header


        'get document material detail
        If docData.DocDetailList.Count > 0 Then
            For i = 0 To docData.DocDetailList.Count - 1
                ' Lines with an Amount of zero or less are left out. Numbering uses the current
                ' row count, so it stays consecutive: amounts 5, 0 and 3 give rows numbered 1 and
                ' 2.
                If docData.DocDetailList(i).Amount > 0 Then
                    drItem = dtDocItem.NewRow()
                    drItem("No") = dtDocItem.Rows.Count + 1
                    drItem("MaterialCode") = docData.DocDetailList(i).MaterialCode.ToString
                    drItem("MaterialName") = docData.DocDetailList(i).MaterialName.ToString
                    drItem("Amount") = docData.DocDetailList(i).Amount
                    drItem("PricePerUnit") = docData.DocDetailList(i).PricePerUnit
                    drItem("UnitName") = docData.DocDetailList(i).UnitName.ToString
                    drItem("MaterialDiscount") = docData.DocDetailList(i).MaterialDiscount
                    drItem("MaterialVAT") = docData.DocDetailList(i).MaterialVAT
                    ' A VAT type of 0 gives an empty string, 1 gives "E" and 2 gives "V". Any
                    ' other value leaves the column DBNull.
                    Select Case docData.DocDetailList(i).MaterialVATType
                        Case 0
                            drItem("MaterialVATType") = ""
                        Case 1
                            drItem("MaterialVATType") = "E"
                        Case 2
                            drItem("MaterialVATType") = "V"
                    End Select
                    ' For VAT type 2, the line's VAT is added to the net price. For example, a net
                    ' price of 100 with VAT of 7 shows as 107.
                    If docData.DocDetailList(i).MaterialVATType = 2 Then
                        drItem("MaterialNetPrice") = docData.DocDetailList(i).MaterialNetPrice + docData.DocDetailList(i).MaterialVAT
                    Else
                        drItem("MaterialNetPrice") = docData.DocDetailList(i).MaterialNetPrice
                    End If

                    dtDocItem.Rows.Add(drItem)
                End If
            Next

        End If

        ' The detail table is added even when it has no rows, so the report always finds it.
        ds.Tables.Add(dtDocItem)
        'End Material Detail

        'get total structure
        drSum = dtDocSummary.NewRow()
        drSum("SubTotal") = docData.DocSummary.SubTotal
        drSum("Discount") = docData.DocSummary.Discount
        drSum("NetPrice") = docData.DocSummary.NetPrice
        drSum("TotalVAT") = docData.DocSummary.TotalVAT
        drSum("GrandTotal") = docData.DocSummary.GrandTotal
        ' Only Thai output gets the grand total spelled out in words. Other languages leave the
        ' column empty.
        If langID = 2 Then
            drSum("GrandTotalText") = pRoMiSeUtil.pRoMiSeUtil.ConvertMoneyToAlphabet(docData.DocSummary.GrandTotal)
        Else
            drSum("GrandTotalText") = ""
        End If
        dtDocSummary.Rows.Add(drSum)
        ds.Tables.Add(dtDocSummary)

        'dtCompanyProfile
        Dim companyData As New Company_Data
        Dim dt1 As New DataTable
        Dim CompanyShopID As Integer = 0

        ' Reads one stored configuration value. If no row exists, CompanyShopID stays 0.
        dt1 = objDB.List("SELECT PropertyValue FROM ProgramPropertyValue WHERE ProgramTypeID=3 AND PropertyID=16 AND KeyID=1", objCnn)

        If dt1.Rows.Count > 0 Then
            CompanyShopID = CInt(dt1.Rows(0)("PropertyValue"))
        End If

        ' With no configured value, the document's shop is used. With a configured value, the
        ' vendor group's shop replaces it only if that shop ID is nonzero. For example, a
        ' configured 5 with VendorGroupShopID 0 stays 5, while a VendorGroupShopID of 8 gives 8.
        If CompanyShopID = 0 Then
            If Not docData.DocumentShopID = Nothing Then
                CompanyShopID = docData.DocumentShopID
            End If
        Else
            If Not docData.VendorGroupShopID = Nothing Then
                CompanyShopID = docData.VendorGroupShopID
            End If
        End If

        ' On both branches the company table gets exactly one row, with empty strings when the
        ' company lookup fails.
        If Company.CompanyInfo(objDB, objCnn, CompanyShopID, companyData, resultText) = True Then
            drCompany = dtCompanyProfile.NewRow()
            drCompany("CompanyName") = companyData.CompanyName
            drCompany("CompanyAddress") = companyData.CompanyAddress1 & " " & companyData.CompanyAddress2 & "  " & companyData.CompanyCity & " " & companyData.CompanyProvinceName & " " & companyData.CompanyZipCode
            drCompany("CompanyTelephone") = companyData.CompanyTelephone
            drCompany("CompanyFax") = companyData.CompanyFax
            drCompany("CompanyTaxId") = companyData.CompanyTaxID
            dtCompanyProfile.Rows.Add(drCompany)
        Else
            drCompany = dtCompanyProfile.NewRow()
            drCompany("CompanyName") = ""
            drCompany("CompanyAddress") = ""
            drCompany("CompanyTelephone") = ""
            drCompany("CompanyFax") = ""
            drCompany("CompanyTaxId") = ""
            dtCompanyProfile.Rows.Add(drCompany)
        End If


        ds.Tables.Add(dtCompanyProfile)

        Return ds
    End Function
    ''' <summary>
    ''' Scans the status list for the current language and returns the text of the last entry whose
    ''' value matches. An empty list, no match or any exception gives an empty string.
    ''' </summary>
    Function ShowStatusName(ByVal statusID As Integer) As String
        Dim strName As String = ""
        Try
            Dim sList As List(Of ListItem_Data) = Documents.Status(langID)
            If sList.Count > 0 Then
                For i = 0 To sList.Count - 1
                    If sList(i).Value = statusID Then
                        strName = sList(i).Text
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
        Return strName
    End Function


    ''' <summary>
    ''' Closes the shared connection opened in Page_Load. This also runs after a successful PDF
    ''' export.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

End Class
