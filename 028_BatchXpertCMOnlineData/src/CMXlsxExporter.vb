' Exports the parameter tag values of control modules into a "Tag Values" worksheet of an Excel
' workbook, reusing the file if it exists. Each export deletes and re-creates that sheet, so other
' sheets in the workbook survive. It writes a header row and then one row of strings per tag
' through ApendRow. It raises ModuleExported for each module and saves the package at the end.
Imports SeldaRio.BatchXpert.PLC.ControlModules

Public Class CMXlsxExporter
    Inherits CMExporterBase

    Public Property Filename As System.IO.FileInfo

    Public Sub New(ByVal Filename As System.IO.FileInfo)
        _Filename = Filename
    End Sub

    Public Overrides Sub ExportModules(ByVal cms As System.Collections.Generic.IList(Of SeldaRio.BatchXpert.PLC.ControlModules.CMBase))
        Me.CancelationPending = False
        If Not Me.Filename.Directory.Exists Then Me.Filename.Directory.Create()

        ' If the file exists its workbook is loaded; otherwise the package starts empty and Save
        ' creates the file.
        Using xlsxPackage As New OfficeOpenXml.ExcelPackage(Me.Filename)
            Dim xlsxWorkbook = xlsxPackage.Workbook
            Dim xlsxWorksheet As OfficeOpenXml.ExcelWorksheet = Nothing
            For Each sheet As OfficeOpenXml.ExcelWorksheet In xlsxWorkbook.Worksheets

                If sheet.Name = "Tag Values" Then

                    xlsxWorksheet = sheet
                    Exit For
                End If
            Next
            ' Deleting and re-adding the sheet discards earlier values, so rows never pile up
            ' across exports.
            If Not xlsxWorksheet Is Nothing Then xlsxWorkbook.Worksheets.Delete(xlsxWorksheet)
            xlsxWorksheet = xlsxWorkbook.Worksheets.Add("Tag Values")
            Me.ApendRow(xlsxWorksheet, {"Cm.Type", "Cm.No", "Cm.PlcNo", "Tag.Name", "Tag.Value", "Date"})

            Dim cmCount As Integer = 0
            For Each cm As CMBase In cms
                ' Leaving here skips Save, so a canceled export leaves the file on disk as it was.
                If Me.CancelationPending Then Exit Sub

                ' Counts every input module, including ones the filter skips, so ModuleNo matches
                ' the input position.
                cmCount += 1
                If Not Me.CheckExportFilterModule(cm) Then Continue For

                'Write DataRows
                For Each tag In cm.Tags.Values
                    If Not Me.CheckExportFilterTag(tag) Then Continue For
                    Me.ApendRow(xlsxWorksheet, {cm.GetType().Name, CStr(cm.No), CStr(cm.PlcNo), tag.Name, CStr(tag.Value), CStr(Now)})
                Next
                Me.OnModuleExported(New CMExporterBase.ModuleExportedEventArgs(cm, cmCount, cms.Count))
            Next

            xlsxPackage.Save()
        End Using
    End Sub

    ''' <summary>
    ''' Single-module variant of ExportModules; it does not reset the cancel flag or apply the
    ''' module filter, and always reports 1 of 1.
    ''' </summary>
    Public Overrides Sub ExportModule(ByVal cm As SeldaRio.BatchXpert.PLC.ControlModules.CMBase)
        If Not Me.Filename.Directory.Exists Then Me.Filename.Directory.Create()

        Using xlsxPackage As New OfficeOpenXml.ExcelPackage(Me.Filename)
            Dim existingSheet As OfficeOpenXml.ExcelWorksheet = Nothing
            For Each sheet As OfficeOpenXml.ExcelWorksheet In xlsxPackage.Workbook.Worksheets
                If sheet.Name = "Tag Values" Then
                    existingSheet = sheet
                    Exit For
                End If
            Next
            If Not existingSheet Is Nothing Then xlsxPackage.Workbook.Worksheets.Delete(existingSheet)
            Dim xlsxWorksheet = xlsxPackage.Workbook.Worksheets.Add("Tag Values")
            Me.ApendRow(xlsxWorksheet, {"Cm.Type", "Cm.No", "Cm.PlcNo", "Tag.Name", "Tag.Value", "Date"})

            'Write DataRows
            For Each tag In cm.Tags.Values
                If Not Me.CheckExportFilterTag(tag) Then Continue For
                Me.ApendRow(xlsxWorksheet, {cm.GetType().Name, CStr(cm.No), CStr(cm.PlcNo), tag.Name, CStr(tag.Value), CStr(Now)})
            Next
            Me.OnModuleExported(New CMExporterBase.ModuleExportedEventArgs(cm, 1, 1))
            xlsxPackage.Save()
        End Using
    End Sub

    ''' <summary>
    ''' Appends after the last used row. An empty sheet has no Dimension, so the first row goes to
    ''' row 1. After the header, End.Row is 1, so the first data row goes to row 2. Values fill
    ''' columns 1 onward in array order.
    ''' </summary>
    Private Sub ApendRow(ByVal worksheet As OfficeOpenXml.ExcelWorksheet, ByVal Data As String())
        Dim rowNo As Integer

        If worksheet.Dimension Is Nothing Then
            rowNo = 1
        Else
            rowNo = worksheet.Dimension.End.Row + 1
        End If


        Dim columnNo As Integer = 1
        For Each value As String In Data
            worksheet.Cells(rowNo, columnNo).Value = value
            columnNo += 1
        Next
    End Sub

End Class
