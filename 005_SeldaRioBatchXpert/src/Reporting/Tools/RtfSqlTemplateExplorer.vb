' Lists RTF templates stored as rows of the BDE_REPORT_TEMPLATES table, either all of them or only
' those for one report type. Both queries read the REPORT and TEMPLATE_ID columns and wrap each
' row in an RtfSqlTemplate that is handed the same connection string. The parameterless
' constructor falls back to BDE.DefaultSQLConnectionString.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.BatchXpert.DataBase

Namespace SeldaRio.BatchXpert.Reporting.Tools
    Public Class RtfSqlTemplateExplorer
        Public Property SQLConnection As String

        Public Sub New(sqlConnection As String)
            Me.SQLConnection = sqlConnection
        End Sub

        Public Sub New()
            Me.New(BDE.DefaultSQLConnectionString)
        End Sub

        Public Function GetTemplates() As IEnumerable(Of RtfSqlTemplate)
            Using Connection As New SqlConnection(SQLConnection)
                Dim result As New List(Of RtfSqlTemplate)
                Dim sql As String = "Select REPORT, TEMPLATE_ID from BDE_REPORT_TEMPLATES"
                Dim cmd As New SqlCommand(sql, Connection)
                Dim sqd As New SqlDataAdapter(cmd)
                Dim dt As New DataTable()
                ' Fill opens the still-closed connection itself and closes it again afterwards;
                ' the Using block then disposes it.
                sqd.Fill(dt)
                For Each row As DataRow In dt.Rows
                    ' REPORT goes through ToString, so a DBNull becomes an empty string, while
                    ' CStr on a DBNull TEMPLATE_ID throws InvalidCastException.
                    Dim template As New RtfSqlTemplate(row("REPORT").ToString(), CStr(row("TEMPLATE_ID")), SQLConnection)
                    result.Add(template)
                Next

                Return result
            End Using
        End Function

        Public Function GetTemplates(ReportType As Type) As IEnumerable(Of RtfSqlTemplate)
            ' Passing Nothing falls back to the unfiltered list, the same as the file-based
            ' explorer does.
            If ReportType Is Nothing Then Return GetTemplates()
            Using Connection As New SqlConnection(SQLConnection)
                Dim result As New List(Of RtfSqlTemplate)
                Dim sql As String = "Select REPORT, TEMPLATE_ID from BDE_REPORT_TEMPLATES Where REPORT = @Report"
                Dim cmd As New SqlCommand(sql, Connection)
                ' The filter matches the namespace-qualified FullName, so the REPORT column has to
                ' store names in that form. The value is passed as a parameter rather than placed
                ' into the SQL text.
                cmd.Parameters.Add("@Report", SqlDbType.NVarChar).Value = ReportType.FullName
                Dim sqd As New SqlDataAdapter(cmd)
                Dim dt As New DataTable()
                sqd.Fill(dt)
                For Each row As DataRow In dt.Rows
                    Dim template As New RtfSqlTemplate(row("REPORT").ToString(), CStr(row("TEMPLATE_ID")), SQLConnection)
                    result.Add(template)
                Next

                Return result
            End Using
        End Function
    End Class
End Namespace
