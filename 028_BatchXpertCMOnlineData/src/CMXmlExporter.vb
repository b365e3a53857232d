' Exports the parameter tag values of control modules as XML. It fills a TagValuesDataSet with one
' row per tag and raises ModuleExported for each module. Once all modules are processed, it writes
' the data set to the file.
Imports SeldaRio.BatchXpert.PLC.ControlModules

Public Class CMXmlExporter
    Inherits CMExporterBase

    Public Property Filename As System.IO.FileInfo

    Public Sub New(ByVal Filename As System.IO.FileInfo)
        _Filename = Filename
    End Sub

    Public Overrides Sub ExportModules(ByVal cms As System.Collections.Generic.IList(Of SeldaRio.BatchXpert.PLC.ControlModules.CMBase))
        Try
            Me.CancelationPending = False
            Dim ds = New TagValuesDataSet

            Dim Count As Integer = 0
            For Each cm As CMBase In cms
                ' A cancel returns here before WriteXml, so no file is written for a canceled run.
                If Me.CancelationPending Then Exit Sub

                Count += 1
                If Not Me.CheckExportFilterModule(cm) Then Continue For
                For Each tag In cm.Tags.Values
                    If Not Me.CheckExportFilterTag(tag) Then Continue For

                    ds.BC_CM_TAG_VALUES.AddBC_CM_TAG_VALUESRow(cm.GetType().Name, cm.No, cm.PlcNo, tag.Name, CStr(tag.Value), CStr(Now))
                Next
                Me.OnModuleExported(New CMExporterBase.ModuleExportedEventArgs(cm, Count, cms.Count))
            Next
            ' Unlike the other exporters, this class does not create the folder, so the target
            ' directory must already exist.
            ds.WriteXml(Me.Filename.FullName)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub ExportModule(ByVal cm As SeldaRio.BatchXpert.PLC.ControlModules.CMBase)
        Try
            Dim ds = New TagValuesDataSet
            For Each Tag In cm.Tags.Values
                If Not Me.CheckExportFilterTag(Tag) Then Continue For
                ds.BC_CM_TAG_VALUES.AddBC_CM_TAG_VALUESRow(cm.GetType().Name, cm.No, cm.PlcNo, Tag.Name, CStr(Tag.Value), CStr(Now))
            Next
            ' Reports 1 of 1 and, as in ExportModules, raises the event before the file is
            ' written.
            Me.OnModuleExported(New CMExporterBase.ModuleExportedEventArgs(cm, 1, 1))
            ds.WriteXml(Me.Filename.FullName)

        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
