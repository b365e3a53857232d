''' <summary>
''' Exports the batch configuration as it stood at a point in time (AuditBatchConfigDataSetExporter) to an XML
''' file of the BatchConfigDataSet.
''' </summary>
Public Class ExportDataDialog
    Inherits Form

    ''' <summary>
    ''' The logger is named after the form's runtime type.
    ''' </summary>
    Private Log As New SeldaRio.Logging.Logger(Me.GetType.Name)

    ''' <summary>
    ''' The format shows seconds, so the point in time can be set to the second.
    ''' </summary>
    Friend WithEvents DateTimePickerPointInTime As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "dd.MM.yyyy HH:mm:ss", .Location = New Point(120, 12), .Width = 160}
    Friend WithEvents TextBoxFile As New TextBox With {.Location = New Point(120, 42), .Width = 260}
    Friend WithEvents ButtonBrowse As New Button With {.Text = "...", .Location = New Point(386, 41), .Width = 30}
    Friend WithEvents ProgressBar As New ProgressBar With {.Location = New Point(12, 76), .Width = 404}
    Friend WithEvents ButtonExport As New Button With {.Text = "Export", .Location = New Point(250, 110), .Width = 80}
    ''' <summary>
    ''' DialogResult Cancel, together with CancelButton, lets Close and Esc dismiss the dialog
    ''' without a click handler.
    ''' </summary>
    Friend WithEvents ButtonClose As New Button With {.Text = "Close", .Location = New Point(336, 110), .Width = 80, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Export configuration at a point in time"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(428, 146)
        Controls.Add(New Label With {.Text = "Point in time", .Location = New Point(12, 15), .AutoSize = True})
        Controls.Add(New Label With {.Text = "File", .Location = New Point(12, 45), .AutoSize = True})
        Controls.AddRange(New Control() {DateTimePickerPointInTime, TextBoxFile, ButtonBrowse, ProgressBar, ButtonExport, ButtonClose})
        CancelButton = ButtonClose
        ' Starts at the present, so an export without any change gives the configuration as it is
        ' now.
        DateTimePickerPointInTime.Value = Now
    End Sub

    Private Sub ButtonBrowse_Click(sender As Object, e As EventArgs) Handles ButtonBrowse.Click
        ' The current text seeds the file name, and only OK writes a choice back; Using disposes
        ' the dialog.
        Using dlg As New SaveFileDialog With {.Filter = "XML (*.xml)|*.xml", .FileName = TextBoxFile.Text}
            If dlg.ShowDialog(Me) = DialogResult.OK Then TextBoxFile.Text = dlg.FileName
        End Using
    End Sub

    Private Sub ButtonExport_Click(sender As Object, e As EventArgs) Handles ButtonExport.Click
        ' With no path, the browse dialog opens first. If the path is still blank, for example
        ' because the user cancelled, nothing is exported.
        If String.IsNullOrWhiteSpace(TextBoxFile.Text) Then ButtonBrowse.PerformClick()
        If String.IsNullOrWhiteSpace(TextBoxFile.Text) Then Return
        Try
            Cursor = Cursors.WaitCursor
            ' The exporter reads over the shared Audit.HistoricalDataSql connection.
            Dim Exporter As New AuditBatchConfigDataSetExporter(Audit.HistoricalDataSql)
            ProgressBar.Value = 0
            ' One step per table of a fresh BatchConfigDataSet; the TableExported handler adds one
            ' step per table.
            ProgressBar.Maximum = New BatchConfigDataSet().Tables.Count
            ' Math.Min keeps Value at or below Maximum, because a higher Value throws. With 40
            ' tables, a 41st event leaves the bar at 40.
            AddHandler Exporter.TableExported, Sub() ProgressBar.Value = Math.Min(ProgressBar.Maximum, ProgressBar.Value + 1)
            ' WriteSchema puts the schema into the file along with the rows, so the column types
            ' are kept.
            Exporter.CreateDataSet(DateTimePickerPointInTime.Value).WriteXml(TextBoxFile.Text, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            ' Any failure, including one while writing the file, is logged and shown to the user
            ' instead of ending the program.
            Log.Error(ex)
            Dim dialog As New SeldaRio.Forms.ExceptionDialog(ex)
            dialog.ShowDialog()
        Finally
            ' Runs on success and on failure, so the wait cursor never stays.
            Cursor = Cursors.Default
        End Try
    End Sub
End Class
