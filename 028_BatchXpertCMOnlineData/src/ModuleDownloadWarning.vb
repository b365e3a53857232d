''' <summary>
''' Asks before the parameters of the selected modules are written to their PLC: lists the modules and warns that the
''' values in the PLC are overwritten. Download writes the parameter values the modules hold (as last read) to their PLCs
''' and closes it with DialogResult.OK; an error is shown.
''' </summary>
Public Class ModuleDownloadWarning
    Inherits Form

    Private ReadOnly Modules As List(Of CMListViewItemBase)

    Public Sub New(modules As List(Of CMListViewItemBase))
        Me.Modules = modules
        Text = "Download to PLC"
        ClientSize = New Size(420, 300)
        StartPosition = FormStartPosition.CenterParent
        Dim warning As New Label With {.Dock = DockStyle.Top, .Height = 48, .ForeColor = Color.Red,
            .Text = String.Format("The parameters of these {0} modules are written to the PLC and overwrite the values there.", modules.Count)}
        Dim list As New ListBox With {.Dock = DockStyle.Fill}
        For Each item As CMListViewItemBase In modules
            list.Items.Add(String.Format("{0} {1} (PLC {2})", item.PlcTagData.GetType.Name, item.Symbol, item.PlcTagData.PlcNo))
        Next
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim ok As New Button With {.Text = "Download", .DialogResult = DialogResult.OK, .Enabled = modules.Count > 0}
        buttons.Controls.AddRange({cancel, ok})
        Controls.AddRange({list, warning, buttons})
        AcceptButton = ok
        CancelButton = cancel
        AddHandler ok.Click, AddressOf Download
    End Sub

    Private Sub Download(sender As Object, e As EventArgs)
        Try
            For Each plcModules In Modules.Select(Function(item) item.PlcTagData).GroupBy(Function(m) m.PlcNo)
                Using connection As New SeldaRio.BatchXpert.PLC.BxPlcConnection
                    connection.Configure(New SeldaRio.BatchXpert.DataBase.BatchConfig, plcModules.Key)
                    Dim writer As New SeldaRio.BatchXpert.PLC.CMReader(connection)
                    writer.WriteModules(plcModules.ToList())
                End Using
            Next
        Catch ex As Exception
            Dim dialog As New SeldaRio.Forms.ExceptionDialog(ex)
            dialog.ShowDialog()
        End Try
    End Sub
End Class
