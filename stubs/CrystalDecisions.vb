' Stand-in for the Crystal Reports runtime, which no package serves off Windows. It renders no report:
' ExportToHttpResponse writes the loaded report file's name and the data set it was given, as XML.
Imports System.Web

Namespace CrystalDecisions.Web
    Public Class CrystalReportViewer
        Inherits System.Web.UI.WebControls.WebControl
    End Class
End Namespace

Namespace CrystalDecisions.[Shared]
    Public Enum ExportFormatType
        PortableDocFormat
    End Enum
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Inherits System.ComponentModel.Component
        Private reportFile As String
        Private reportData As DataSet

        Public Sub Load(ByVal filename As String)
            If Not IO.File.Exists(filename) Then Throw New IO.FileNotFoundException("Load report failed.", filename)
            reportFile = filename
        End Sub

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            reportData = dataSet
        End Sub

        Public Sub ExportToHttpResponse(ByVal formatType As CrystalDecisions.Shared.ExportFormatType, ByVal response As HttpResponse, ByVal asAttachment As Boolean, ByVal attachmentName As String)
            response.Clear()
            response.ContentType = "text/xml"
            response.Write("<Report File=""" & IO.Path.GetFileName(reportFile) & """>" & reportData.GetXml() & "</Report>")
            response.Flush()
            response.SuppressContent = True
            response.End()
        End Sub
    End Class
End Namespace
