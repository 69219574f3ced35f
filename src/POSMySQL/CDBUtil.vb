Namespace POSMySQL
    Public Class CDBUtil
        'Opens the connection named POSConnection in the site's configuration
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("POSConnection").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        'Rows of a query; values go into its parameters @p0, @p1, ...
        Public Function List(ByVal sqlStatement As String, ByVal objCnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim objCmd As New MySqlCommand(sqlStatement, objCnn)
            For i As Integer = 0 To values.Length - 1
                objCmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dt As New DataTable
            Dim objAdapter As New MySqlDataAdapter(objCmd)
            objAdapter.Fill(dt)
            Return dt
        End Function
    End Class
End Namespace
