' Writes control-module tag values into the BC_CM_TAG_VALUES table. Each export loads the whole
' table and indexes its rows by lookup key. Each tag that passes the filters then either updates
' the matching row's value and date or adds a new row, and the table adapter saves the changes.
' The batch method saves and raises ModuleExported per module and stops when CancelationPending is
' set. The single-module method does the same once, with progress 1 of 1.
Imports SeldaRio.BatchXpert.PLC.ControlModules

Public Class CMDatabaseExporter
    Inherits CMExporterBase

    Property Connection As SqlClient.SqlConnection

    Public Sub New(ByVal connection As String)
        Me.New(New SqlClient.SqlConnection(connection))
    End Sub

    Public Sub New(ByVal connection As SqlClient.SqlConnection)
        Me.Connection = connection
    End Sub

    Public Overrides Sub ExportModules(ByVal cms As System.Collections.Generic.IList(Of SeldaRio.BatchXpert.PLC.ControlModules.CMBase))
        Try
            ' Clears any earlier cancel request so a new run starts; a cancel set during the run
            ' is seen before the next module.
            CancelationPending = False
            Dim dataSet As New TagValuesDataSet
            Dim dataAdapter As New TagValuesDataSetTableAdapters.BC_CM_TAG_VALUESTableAdapter
            dataAdapter.Connection = Me.Connection
            dataAdapter.Fill(dataSet.BC_CM_TAG_VALUES)

            ' Dictionary.Add throws on a duplicate key, so two table rows giving the same key stop
            ' the export before anything is written.
            Dim dict = New Dictionary(Of String, DataRow)
            For Each row As DataRow In dataSet.BC_CM_TAG_VALUES.Rows
                dict.Add(GetLookupKey(row), row)
            Next

            ' Index counts every module, filtered or not, so progress stays relative to cms.Count:
            ' with three modules and the second filtered out, events report 1 of 3 and 3 of 3.
            Dim index As Integer = 0
            For Each cm As CMBase In cms
                If CancelationPending Then Return
                index += 1
                If CheckExportFilterModule(cm) Then
                    For Each tag As CMTag In cm.Tags.Values
                        If CheckExportFilterTag(tag) Then
                            Dim row As DataRow = Nothing
                            If dict.TryGetValue(GetLookupKey(tag, cm), row) Then
                                row.Item("TAG_VALUE") = tag.Value
                                row.Item("TAG_DATE") = Now
                            Else
                                dataSet.BC_CM_TAG_VALUES.AddBC_CM_TAG_VALUESRow(cm.GetType.Name, cm.No, cm.PlcNo, tag.Name, tag.Value, Now)
                            End If
                        End If
                    Next
                    ' Saving after each module means modules handled before a cancel or failure
                    ' stay written.
                    dataAdapter.Update(dataSet.BC_CM_TAG_VALUES)
                    OnModuleExported(New ModuleExportedEventArgs(cm, index, cms.Count))
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub ExportModule(ByVal cm As SeldaRio.BatchXpert.PLC.ControlModules.CMBase)
        Try
            Dim dataSet As New TagValuesDataSet
            Dim dataAdapter As New TagValuesDataSetTableAdapters.BC_CM_TAG_VALUESTableAdapter
            dataAdapter.Connection = Me.Connection
            dataAdapter.Fill(dataSet.BC_CM_TAG_VALUES)

            Dim dict = New Dictionary(Of String, DataRow)
            For Each row As DataRow In dataSet.BC_CM_TAG_VALUES.Rows
                dict.Add(GetLookupKey(row), row)
            Next

            For Each tag As CMTag In cm.Tags.Values
                If CheckExportFilterTag(tag) Then
                    Dim row As DataRow = Nothing
                    If dict.TryGetValue(GetLookupKey(tag, cm), row) Then
                        row.Item("TAG_VALUE") = tag.Value
                        row.Item("TAG_DATE") = Now
                    Else
                        dataSet.BC_CM_TAG_VALUES.AddBC_CM_TAG_VALUESRow(cm.GetType.Name, cm.No, cm.PlcNo, tag.Name, tag.Value, Now)
                    End If
                End If
            Next
            dataAdapter.Update(dataSet.BC_CM_TAG_VALUES)
            ' Progress is reported as 1 of 1 because only this module is exported, and no cancel
            ' check is made here.
            OnModuleExported(New ModuleExportedEventArgs(cm, 1, 1))
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
