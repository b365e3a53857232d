''' <summary>
''' Installs auditing for Audit.DefaultSql and closes once InstallAuditing.IsInstalled reports it
''' present. The click handler needs an elevated process, locks the UI and runs Install on
''' BackgroundWorkerInstall. Failures are shown from inside DoWork. RunWorkerCompleted restores the
''' UI and rechecks the state.
''' </summary>
Public Class Auditinginstalls

    Private Sub ButtonInstall_Click(sender As System.Object, e As System.EventArgs) Handles ButtonInstall.Click

        If Not SeldaRio.Security.UAC.IsElevatedProcess Then
            SeldaRio.Security.UAC.ElevateCurrentProcess()
            Return
        End If

        ButtonInstall.Visible = False
        ButtonClose.Enabled = False
        PictureBoxLoading.Visible = True
        Me.ControlBox = False
        BackgroundWorkerInstall.RunWorkerAsync()
    End Sub
    '-------------------------------------------
    Private Sub IsInstalled()
        ' The check is the inverse of the uninstall form's: the form closes when auditing is
        ' present, so it stays open after a failed install.
        If InstallAuditing.IsInstalled(Audit.DefaultSql) Then
            Me.Close()
        End If
    End Sub
    '-------------------------------------------
    Private Sub ButtonClose_Click(sender As System.Object, e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
    '-------------------------------------------
    Private Sub BackgroundWorkerInstall_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerInstall.DoWork
        Try
            InstallAuditing.Install(Audit.DefaultSql)
        Catch ex As Exception
            ' DoWork runs off the UI thread, so the dialog is marshalled through Invoke and blocks
            ' the worker until dismissed; because the exception is caught, e.Error in
            ' RunWorkerCompleted stays Nothing.
            Me.Invoke(New Action(Sub()
                                     Using frd As New SeldaRio.Forms.ExceptionDialog(ex)
                                         frd.ShowDialog(Me)
                                     End Using
                                 End Sub))
        End Try

    End Sub
    '-------------------------------------------
    Private Sub BackgroundWorkerInstall_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerInstall.RunWorkerCompleted

        ButtonInstall.Visible = True
        ButtonClose.Enabled = True
        PictureBoxLoading.Visible = False
        Me.ControlBox = True

        ' No load handler calls IsInstalled here, so the state is checked only after an install
        ' attempt finishes.
        IsInstalled()
    End Sub
    '-------------------------------------------
End Class
