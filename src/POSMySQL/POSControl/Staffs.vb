Namespace POSMySQL.POSControl
    Public Class Staffs
        Public Shared Function StaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByRef staffData As Staff_Data, ByRef resultText As String) As Boolean
            ' An unknown StaffID returns False with resultText set; staffData must be an existing
            ' object, since its two fields are written directly.
            Dim dt As DataTable = objDB.List("SELECT StaffFirstName, StaffLastName FROM Staffs WHERE StaffID=@p0", objCnn, staffID)
            If dt.Rows.Count = 0 Then
                resultText = "Staff not found"
                Return False
            End If
            ' Database nulls come back as empty strings.
            staffData.StaffFirstName = dt.Rows(0)("StaffFirstName").ToString
            staffData.StaffLastName = dt.Rows(0)("StaffLastName").ToString
            Return True
        End Function
    End Class
End Namespace
