Imports POSMySQL.POSControl

Namespace ClsWebInventory
    Public Class Documents
        'Document statuses, the values of Document.DocumentStatus: 0 cancelled, 1 saved, not yet approved, 2 approved
        Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
            ' The array index becomes the status value, so the names must stay in the order
            ' cancelled, saved, approved to match DocumentStatus.
            Dim statusNames() As String = {"Cancelled", "Saved", "Approved"}
            ' Only langID 2 gives the Thai names; any other value keeps the English ones.
            If langID = 2 Then statusNames = {"ยกเลิก", "บันทึก", "อนุมัติ"}
            Dim sList As New List(Of ListItem_Data)
            For i As Integer = 0 To statusNames.Length - 1
                sList.Add(New ListItem_Data With {.Value = i, .Text = statusNames(i)})
            Next
            Return sList
        End Function
    End Class
End Namespace
