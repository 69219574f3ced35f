Namespace POSInventoryPOROModule
    ''' <summary>
    ''' LoadDocumentDetail fills this from one Document row; a date left unset in the table is
    ''' Nothing, that is Date.MinValue.
    ''' </summary>
    Public Class Document_Data
        Public DocumentTypeName As String
        Public DocumentNumber As String
        Public DocumentRefNumber As String
        Public InvoiceRef As String
        Public DocumentDate As Date
        Public DocumentStatus As Integer
        Public DocumentNote As String
        Public VendorID As Integer
        Public VendorGroupID As Integer
        ''' <summary>
        ''' The shop of the vendor's group, or 0 when no VendorGroup row matches the document's
        ''' group.
        ''' </summary>
        Public VendorGroupShopID As Integer
        Public TermOfPayment As Integer
        Public CreditDay As Integer
        Public DocumentShopID As Integer
        Public DocumentInventoryID As Integer
        Public DocumentToInventoryID As Integer
        Public DocumentFromInventoryID As Integer
        Public DueDate As Date
        Public InsertStaffID As Integer
        Public UpdateStaffID As Integer
        Public ApproveDocStaffID As Integer
        Public CancelStaffID As Integer
        Public InsertDate As Date
        Public UpdateDate As Date
        Public ApproveDate As Date
        Public CancelDate As Date
        ''' <summary>
        ''' Lines come in DocDetailID order; a line whose material has no Materials row is left out.
        ''' </summary>
        Public DocDetailList As List(Of DocDetail_Data)
        Public DocSummary As DocSummary_Data
    End Class

    Public Class DocDetail_Data
        Public MaterialCode As String
        Public MaterialName As String
        Public Amount As Decimal
        Public PricePerUnit As Decimal
        Public UnitName As String
        Public MaterialDiscount As Decimal
        Public MaterialVAT As Decimal
        Public MaterialVATType As Integer
        ''' <summary>
        ''' Amount × PricePerUnit − MaterialDiscount, less MaterialVAT when MaterialVATType is 2;
        ''' for example 1 × 107 − 0 − 7 = 100.
        ''' </summary>
        Public MaterialNetPrice As Decimal
    End Class

    ''' <summary>
    ''' Sums over the lines; GrandTotal is NetPrice plus TotalVAT, for example 490 + 28 = 518.
    ''' </summary>
    Public Class DocSummary_Data
        Public SubTotal As Decimal
        Public Discount As Decimal
        Public NetPrice As Decimal
        Public TotalVAT As Decimal
        Public GrandTotal As Decimal
    End Class
End Namespace
