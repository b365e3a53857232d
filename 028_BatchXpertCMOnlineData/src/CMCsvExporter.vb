' Exports the parameter tag values of control modules to a CSV file, one row per tag holding
' module type name, module number, PLC number, tag name, value and export time. Each export fills
' a fresh TagValuesDataSet table and raises ModuleExported for each module. Only after that does
' it turn the whole table into CSV text and overwrite the file in a single write.
Imports SeldaRio.BatchXpert.PLC.ControlModules

Public Class CMCsvExporter
    Inherits CMExporterBase

    Public Property Filename As System.IO.FileInfo

    Public Sub New(ByVal Filename As System.IO.FileInfo)
        _Filename = Filename
    End Sub

    Public Overrides Sub ExportModules(ByVal cms As System.Collections.Generic.IList(Of SeldaRio.BatchXpert.PLC.ControlModules.CMBase))
        Try
            ' Clearing the flag keeps an earlier Cancel from aborting this run; a Cancel during
            ' the loop returns before the file is written, so any existing file stays as it was.
            Me.CancelationPending = False
            If Not Me.Filename.Directory.Exists Then Me.Filename.Directory.Create()
            Dim ds = New TagValuesDataSet

            Dim Count As Integer = 0
            For Each cm As CMBase In cms
                If Me.CancelationPending Then Exit Sub

                ' Counted before the module filter, so the reported position follows the input
                ' list, e.g. the third item reports 3 of cms.Count.
                Count += 1
                If Not Me.CheckExportFilterModule(cm) Then Continue For
                For Each tag In cm.Tags.Values
                    If Not Me.CheckExportFilterTag(tag) Then Continue For

                    ds.BC_CM_TAG_VALUES.AddBC_CM_TAG_VALUESRow(cm.GetType().Name, cm.No, cm.PlcNo, tag.Name, CStr(tag.Value), CStr(Now))
                Next
                Me.OnModuleExported(New CMExporterBase.ModuleExportedEventArgs(cm, Count, cms.Count))
            Next

            Dim s As New SeldaRio.Strings.CSVStringWriter()
            Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(Me.Filename.FullName, s.toString(ds.BC_CM_TAG_VALUES), False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub ExportModule(ByVal cm As SeldaRio.BatchXpert.PLC.ControlModules.CMBase)
        Try
            If Not Me.Filename.Directory.Exists Then Me.Filename.Directory.Create()
            Dim ds = New TagValuesDataSet

            For Each Tag In cm.Tags.Values
                If Not Me.CheckExportFilterTag(Tag) Then Continue For
                ds.BC_CM_TAG_VALUES.AddBC_CM_TAG_VALUESRow(cm.GetType().Name, cm.No, cm.PlcNo, Tag.Name, CStr(Tag.Value), CStr(Now))
            Next
            ' Raised with 1 of 1 before the file is written; unlike ExportModules this neither
            ' clears the cancel flag nor applies the module filter.
            Me.OnModuleExported(New CMExporterBase.ModuleExportedEventArgs(cm, 1, 1))
            Dim s As New SeldaRio.Strings.CSVStringWriter()
            Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(Me.Filename.FullName, s.toString(ds.BC_CM_TAG_VALUES), False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
