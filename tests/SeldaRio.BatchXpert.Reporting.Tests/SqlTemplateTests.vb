Imports TestSupport
Imports SeldaRio.BatchXpert.Reporting.BatchSummary
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.Forms.Rtf

Public Class SqlTemplateTests
    ''' <summary>
    ''' One template object in the BDE database of the SQL Server stand-in: saved twice, then deleted and saved again;
    ''' each save leaves one row with the latest text.
    ''' </summary>
    <Fact>
    Public Sub EachSaveOfOneTemplateStoresIt()
        Using server As New SqlStandIn()
            server.CreateDatabases("BDE")
            Dim template As New RtfSqlTemplate(GetType(RtfBatchSummaryReport), "Summary", server.ConnectionString("BDE")) With {.Rtf = New RtfDocument("{\rtf1 first\par}")}
            template.Save()
            template.Rtf = New RtfDocument("{\rtf1 second\par}")
            template.Save()
            Assert.Equal(1, Convert.ToInt32(server.Scalar("BDE", "SELECT COUNT(*) FROM BDE_REPORT_TEMPLATES")))

            template.Delete()
            template.Save()
            Dim stored = server.Scalar("BDE", "SELECT TEMPLATE_DATA FROM BDE_REPORT_TEMPLATES WHERE TEMPLATE_ID = @p0", "Summary")
            Assert.IsType(Of Byte())(stored)
            Assert.Contains("second", Text.Encoding.ASCII.GetString(CType(stored, Byte())))
        End Using
    End Sub
End Class
