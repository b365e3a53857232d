''' <summary>
''' Removes auditing for Audit.DefaultSql and closes once InstallAuditing.IsInstalled reports it
''' gone. On load the install state is checked, so the form closes at once if there is nothing to
''' remove. The click handler locks the UI and runs the removal on BackgroundWorkerInstall.
''' RunWorkerCompleted restores the UI, shows any error and rechecks the state.
''' </summary>
Public Class AuditingUnInstall

    Private Sub AuditingInstalled_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        IsInstalled()
    End Sub
    '-------------------------------------------
    Private Sub ButtonInstall_Click(sender As System.Object, e As System.EventArgs) Handles ButtonInstall.Click

        ' When the process is not elevated, the handler asks for elevation and returns without
        ' starting the worker.
        If Not SeldaRio.Security.UAC.IsElevatedProcess Then
            SeldaRio.Security.UAC.ElevateCurrentProcess()
            Return
        End If

        ' Locking the close paths and hiding the button prevents closing mid-run or calling
        ' RunWorkerAsync again while the worker is busy, which would throw.
        ButtonInstall.Visible = False
        ButtonClose.Enabled = False
        PictureBoxLoading.Visible = True
        Me.ControlBox = False
        BackgroundWorkerInstall.RunWorkerAsync()
    End Sub
    '-------------------------------------------
    Private Sub IsInstalled()
        If Not InstallAuditing.IsInstalled(Audit.DefaultSql) Then
            Me.Close()
        End If
    End Sub
    '-------------------------------------------
    Private Sub ButtonClose_Click(sender As System.Object, e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
    '-------------------------------------------
    Private Sub BackgroundWorkerInstall_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerInstall.DoWork
        InstallAuditing.UnInstallAuditing(Audit.DefaultSql)
    End Sub
    '-------------------------------------------
    Private Sub BackgroundWorkerInstall_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerInstall.RunWorkerCompleted

        ButtonInstall.Visible = True
        ButtonClose.Enabled = True
        PictureBoxLoading.Visible = False
        Me.ControlBox = True

        ' An exception from DoWork is not caught there, so it arrives here as e.Error; after the
        ' message the form stays open if auditing is still installed.
        If e.Error IsNot Nothing Then
            MessageBox.Show(Me, e.Error.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        IsInstalled()
    End Sub
    '-------------------------------------------
End Class
