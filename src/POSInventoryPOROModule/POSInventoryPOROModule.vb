Imports POSMySQL

Namespace POSInventoryPOROModule
    ''' <summary>
    ''' Reads one inventory document with its lines through the CDBUtil and the connection given at
    ''' construction.
    ''' </summary>
    Public Class POSInventoryPOROModule
        Private objDB As CDBUtil
        ''' <summary>
        ''' An open connection owned by the caller; nothing in this class opens or closes it.
        ''' </summary>
        Private objCnn As MySqlConnection
        ''' <summary>
        ''' The language of the names read, matched against DocumentType.LangID.
        ''' </summary>
        Private langID As Integer

        ''' <summary>
        ''' staffID and inventoryID are accepted but not stored.
        ''' </summary>
        Public Sub New(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.langID = langID
        End Sub

        'Reads document (documentID, shopID) with its lines and totals; copying from an old document is not built
        Public Function LoadDocumentDetail(ByVal documentID As Integer, ByVal shopID As Integer, ByVal fromOldDocument As Boolean, ByVal oldDocumentID As Integer, ByVal oldShopID As Integer, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' The type name comes from this language's DocumentType row, so a missing translation
            ' leaves it empty; the LEFT JOINs keep the document even when its type or group row is
            ' missing.
            Dim dt As DataTable = objDB.List("SELECT d.*, t.DocumentTypeName, g.ShopID AS VendorGroupShopID FROM Document d LEFT JOIN DocumentType t ON t.DocumentTypeID=d.DocumentTypeID AND t.LangID=@p2 " &
                "LEFT JOIN VendorGroup g ON g.VendorGroupID=d.VendorGroupID WHERE d.DocumentID=@p0 AND d.ShopID=@p1", objCnn, documentID, shopID, langID)
            ' resultText is written only on failure; on success it keeps whatever the caller
            ' passed.
            If dt.Rows.Count = 0 Then
                resultText = "Document not found"
                Return False
            End If
            Dim dr As DataRow = dt.Rows(0)
            docData.DocumentTypeName = dr("DocumentTypeName").ToString
            docData.DocumentNumber = dr("DocumentNumber").ToString
            docData.DocumentRefNumber = dr("DocumentRefNumber").ToString
            docData.InvoiceRef = dr("InvoiceRef").ToString
            docData.DocumentDate = ReadDate(dr("DocumentDate"))
            ' CInt throws on DBNull, so these columns must be filled; only VendorGroupShopID and
            ' the dates allow nulls.
            docData.DocumentStatus = CInt(dr("DocumentStatus"))
            docData.DocumentNote = dr("DocumentNote").ToString
            docData.VendorID = CInt(dr("VendorID"))
            docData.VendorGroupID = CInt(dr("VendorGroupID"))
            ' The joined group's ShopID is null when no VendorGroup row matches, and that becomes
            ' 0.
            docData.VendorGroupShopID = If(IsDBNull(dr("VendorGroupShopID")), 0, CInt(dr("VendorGroupShopID")))
            docData.TermOfPayment = CInt(dr("TermOfPayment"))
            docData.CreditDay = CInt(dr("CreditDay"))
            docData.DocumentShopID = CInt(dr("ShopID"))
            docData.DocumentInventoryID = CInt(dr("InventoryID"))
            docData.DocumentToInventoryID = CInt(dr("ToInventoryID"))
            docData.DocumentFromInventoryID = CInt(dr("FromInventoryID"))
            docData.DueDate = ReadDate(dr("DueDate"))
            docData.InsertStaffID = CInt(dr("InsertStaffID"))
            docData.UpdateStaffID = CInt(dr("UpdateStaffID"))
            docData.ApproveDocStaffID = CInt(dr("ApproveStaffID"))
            docData.CancelStaffID = CInt(dr("CancelStaffID"))
            docData.InsertDate = ReadDate(dr("InsertDate"))
            docData.UpdateDate = ReadDate(dr("UpdateDate"))
            docData.ApproveDate = ReadDate(dr("ApproveDate"))
            docData.CancelDate = ReadDate(dr("CancelDate"))

            ' The inner join drops lines whose MaterialID has no Materials row; a missing unit
            ' gives an empty UnitName.
            Dim dtDetail As DataTable = objDB.List("SELECT d.*, m.MaterialCode, m.MaterialName, u.UnitName FROM DocDetail d INNER JOIN Materials m ON m.MaterialID=d.MaterialID " &
                "LEFT JOIN Units u ON u.UnitID=d.UnitID WHERE d.DocumentID=@p0 AND d.ShopID=@p1 ORDER BY d.DocDetailID", objCnn, documentID, shopID)
            ' New objects replace what docData held, so a reused instance does not pile up lines
            ' or totals.
            docData.DocDetailList = New List(Of DocDetail_Data)
            docData.DocSummary = New DocSummary_Data
            For i As Integer = 0 To dtDetail.Rows.Count - 1
                Dim detail As New DocDetail_Data
                detail.MaterialCode = dtDetail.Rows(i)("MaterialCode").ToString
                detail.MaterialName = dtDetail.Rows(i)("MaterialName").ToString
                detail.UnitName = dtDetail.Rows(i)("UnitName").ToString
                detail.Amount = CDec(dtDetail.Rows(i)("Amount"))
                detail.PricePerUnit = CDec(dtDetail.Rows(i)("PricePerUnit"))
                detail.MaterialDiscount = CDec(dtDetail.Rows(i)("MaterialDiscount"))
                detail.MaterialVATType = CInt(dtDetail.Rows(i)("MaterialVATType"))
                detail.MaterialVAT = CDec(dtDetail.Rows(i)("MaterialVAT"))
                'VAT type 2: the VAT is included in the price
                detail.MaterialNetPrice = detail.Amount * detail.PricePerUnit - detail.MaterialDiscount
                ' Worked example: Amount 2, price 50 and discount 10 give 90; Amount 1, price 107
                ' and VAT 7 with type 2 give 107 − 7 = 100.
                If detail.MaterialVATType = 2 Then detail.MaterialNetPrice -= detail.MaterialVAT
                docData.DocDetailList.Add(detail)

                ' SubTotal adds the gross before discount, while NetPrice adds the net after
                ' discount and included VAT; the four test lines give 507, 10, 490 and 28.
                docData.DocSummary.SubTotal += detail.Amount * detail.PricePerUnit
                docData.DocSummary.Discount += detail.MaterialDiscount
                docData.DocSummary.NetPrice += detail.MaterialNetPrice
                docData.DocSummary.TotalVAT += detail.MaterialVAT
            Next
            ' All VAT is added back here, so VAT taken out of NetPrice is counted once: 490 + 28 =
            ' 518.
            docData.DocSummary.GrandTotal = docData.DocSummary.NetPrice + docData.DocSummary.TotalVAT
            Return True
        End Function

        'A date not set is Nothing
        Private Function ReadDate(ByVal value As Object) As Date
            ' Any other value goes through CDate, which throws if it cannot convert.
            If IsDBNull(value) Then Return Nothing
            Return CDate(value)
        End Function
    End Class
End Namespace
