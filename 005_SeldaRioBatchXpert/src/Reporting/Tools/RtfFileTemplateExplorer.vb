' Finds RTF report templates on disk under a root directory that holds one subdirectory per
' report. GetTemplates either walks every subdirectory or maps a report type to a single
' subdirectory, then hands each folder to one of two scanners. The "BatchSummary" folder is
' searched recursively, and each file keeps a path made of its parent folder, its own folder and
' its name. Any other folder is scanned at its top level only, and its templates are named after
' the folder and the file name without its extension. A missing directory yields an empty list,
' not an error.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports SeldaRio.BatchXpert.Reporting.BatchSummary
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf

Namespace SeldaRio.BatchXpert.Reporting.Tools
    Public Class RtfFileTemplateExplorer
        Public Property ReportDirectory As String

        Public Sub New(ReportDir As String)
            ReportDirectory = ReportDir
        End Sub

        Public Sub New()
            Me.New(RtfFileTemplate.TemplateDiskPath)
        End Sub

        Public Function GetTemplates() As IEnumerable(Of RtfFileTemplate)
            Dim result As New List(Of RtfFileTemplate)
            Dim directory As New DirectoryInfo(ReportDirectory)
            If Not directory.Exists Then Return result
            For Each reportdir As DirectoryInfo In directory.GetDirectories()
                ' The comparison is case-sensitive, so a folder named "batchsummary" goes to the
                ' standard scanner.
                If reportdir.Name = "BatchSummary" Then
                    result.AddRange(GetBatchSummaryTemplates(reportdir))
                Else
                    result.AddRange(GetStandardTemplates(reportdir))
                End If
            Next
            Return result
        End Function

        Public Function GetTemplates(ReportType As Type) As IEnumerable(Of RtfFileTemplate)
            If ReportType Is Nothing Then Return GetTemplates()
            ' The parts are joined as plain strings, so the separator must come from
            ' ReportDirectory's trailing slash or from the value GetReportSubDir returns.
            Dim SubDir As String = ReportDirectory & RtfFileTemplate.GetReportSubDir(ReportType)
            ' This is an exact type identity test, so a subclass of RtfBatchSummaryReport takes
            ' the standard, non-recursive path.
            If ReportType Is GetType(RtfBatchSummaryReport) Then
                Return GetBatchSummaryTemplates(New DirectoryInfo(SubDir))
            Else
                Return GetStandardTemplates(New DirectoryInfo(SubDir))
            End If
        End Function

        Private Function GetBatchSummaryTemplates(ReportDir As DirectoryInfo) As IEnumerable(Of RtfFileTemplate)
            Dim result As New List(Of RtfFileTemplate)
            If Not ReportDir.Exists Then Return result
            For Each file As FileInfo In ReportDir.GetFiles("*.rtf", SearchOption.AllDirectories)
                ' Only two folder levels are kept. For example, Root\BatchSummary\Line1\x.rtf
                ' gives "BatchSummary\Line1\x.rtf", and a deeper file Root\BatchSummary\A\B\x.rtf
                ' gives "A\B\x.rtf".
                Dim subdir As String = file.Directory.Parent.Name & "\" & file.Directory.Name & "\" & file.Name
                Dim FileTemplate As New RtfFileTemplate(GetType(RtfBatchSummaryReport), subdir, file.FullName)
                FileTemplate.DislplayName = file.Name
                result.Add(FileTemplate)
            Next
            Return result
        End Function

        Private Function GetStandardTemplates(ReportDir As DirectoryInfo) As IEnumerable(Of RtfFileTemplate)
            Dim result As New List(Of RtfFileTemplate)
            If Not ReportDir.Exists Then Return result
            For Each file As FileInfo In ReportDir.GetFiles("*.rtf")
                ' The name is cut at the last dot, so "Daily.v2.rtf" becomes "Daily.v2".
                Dim FileTemplate As New RtfFileTemplate(ReportDir.Name, file.Name.Remove(file.Name.LastIndexOf(".")))
                FileTemplate.FileName = file
                result.Add(FileTemplate)
            Next
            Return result
        End Function
    End Class
End Namespace
