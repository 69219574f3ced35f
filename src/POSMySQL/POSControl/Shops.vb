Namespace POSMySQL.POSControl
    Public Class Shops
        'The inventories that the staff role may work in
        Public Shared Sub InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByRef shopList As List(Of Shop_Data), ByRef resultText As String)
            ' Rows come in ProductLevelID order: when role 1 is linked to inventories 3 and 2, the
            ' list gets the name of 2 and then of 3.
            Dim dt As DataTable = objDB.List("SELECT p.ProductLevelName FROM ProductLevel p INNER JOIN StaffRoleInventory r ON r.ProductLevelID=p.ProductLevelID WHERE r.StaffRoleID=@p0 ORDER BY p.ProductLevelID", objCnn, staffRoleID)
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim sData As New Shop_Data
                sData.ProductLevelName = dt.Rows(i)("ProductLevelName").ToString
                ' This appends to the caller's list without clearing it, so shopList must exist
                ' beforehand; with no matching rows it stays unchanged, and resultText is never
                ' set.
                shopList.Add(sData)
            Next
        End Sub

        Public Shared Function ShopInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByRef sData As Shop_Data, ByRef resultText As String) As Boolean
            ' shopID is looked up as a ProductLevelID, so the same table serves both shops and
            ' inventories.
            Dim dt As DataTable = objDB.List("SELECT ProductLevelName FROM ProductLevel WHERE ProductLevelID=@p0", objCnn, shopID)
            If dt.Rows.Count = 0 Then
                resultText = "Shop not found"
                Return False
            End If
            sData.ProductLevelName = dt.Rows(0)("ProductLevelName").ToString
            Return True
        End Function
    End Class
End Namespace
