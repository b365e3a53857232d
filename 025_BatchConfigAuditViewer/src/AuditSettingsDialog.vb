' Lets the user edit three audit setting rows (archive age, archive deletion age and data source)
' and saves them without blocking the form. Load binds each row to its own binding source. Save
' locks the inputs and starts the background worker, which saves changes and runs a stored rebuild
' procedure when the data source row changed. Completion unlocks the inputs and closes the dialog.
Imports System.ComponentModel

Imports SeldaRio.BatchXpert.DataBase

Imports Log4Seldario = SeldaRio.Logging.Logger

Public Class AuditSettingsDialog

    Private Log As Log4Seldario = New Log4Seldario(Me.GetType().Name)

    ''' <summary>
    ''' All three settings come from this one context, so a single SaveChanges writes every edited
    ''' row.
    ''' </summary>
    Private Audits As AuditEntities = Audit.Instance


    ''' <summary>
    ''' Kept in a field so DoWork can test whether the data source row was edited.
    ''' </summary>
    Private DataSourceSetting As AuditSetting


    Private Sub AuditSettings_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' First throws if the setting row is missing, so Load fails rather than binding to
        ' nothing.
        BindingSourceArchiveAuditData.DataSource = (From x In Audits.AuditSettings Where x.AuditSettingID = Constants.SettingArchivAuditData).First()

        BindingSourceDeleteAchiveData.DataSource = (From x In Audits.AuditSettings Where x.AuditSettingID = Constants.SettingDeleteArchivAuditData).First()

        DataSourceSetting = (From x In Audits.AuditSettings Where x.AuditSettingID = Constants.SettingDatasourceAuditData).First()
        BindingSourceDatasource.DataSource = DataSourceSetting
    End Sub

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click
        Try
            ' Inputs stay locked while the worker saves, so bound values cannot change mid-save.
            ButtonCancel.Enabled = False
            ButtonSave.Enabled = False
            ControlBox = False
            NumericUpDownArchiveData.Enabled = False
            NumericUpDownDeleteData.Enabled = False
            ComboBoxDatasource.Enabled = False
            PictureBoxLoading.Visible = True
            BackgroundWorkerSave.RunWorkerAsync()
        Catch ex As Exception
            Log.Error(ex)
            Dim dialog As New SeldaRio.Forms.ExceptionDialog(ex)
            dialog.ShowDialog()
        End Try
    End Sub

    Private Sub BackgroundWorkerSave_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerSave.RunWorkerCompleted
        ButtonCancel.Enabled = True
        ButtonSave.Enabled = True
        ControlBox = True
        NumericUpDownArchiveData.Enabled = True
        NumericUpDownDeleteData.Enabled = True
        ComboBoxDatasource.Enabled = True
        PictureBoxLoading.Visible = False

        ' Closes even after a failed save, because DoWork catches its own exceptions.
        Me.Close()
    End Sub

    Private Sub BackgroundWorkerSave_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerSave.DoWork
        Try
            ' Saving happens first, so the rebuild procedure sees the new data source. The
            ' 180-second timeout is reset in Finally even if the procedure fails.
            If DataSourceSetting.EntityState = System.Data.Entity.EntityState.Modified Then
                Audits.SaveChanges()
                Audits.CommandTimeout = 180
                Try
                    Audits.ExecuteStoreCommand("EXECUTE [Audit].[pAutoAuditRebuildAll]")
                Finally
                    Audits.CommandTimeout = Nothing
                End Try
            Else
                Audits.SaveChanges()
            End If
        Catch ex As Exception
            Log.Error(ex)
            ' DoWork runs off the UI thread, so the error dialog is marshalled back through
            ' Invoke.
            Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
                                                                  Dim dialog As New SeldaRio.Forms.ExceptionDialog(ex)
                                                                  dialog.ShowDialog()
                                                              End Sub))
        End Try
    End Sub

End Class
