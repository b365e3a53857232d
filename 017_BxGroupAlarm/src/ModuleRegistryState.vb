' Shows whether the module is registered and lets the user register or unregister it, re-reading
' the state on load and after each change, with failures shown in an exception dialog.
Imports SeldaRio.Forms

Public Class ModuleRegistryState

    Private Sub HandleError(ByVal ex As System.Exception)
        Dim dlg As New ExceptionDialog(ex)
        Call dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' The label is set from a fresh IsModuleRegistered query, not from which button was pressed.
    ''' </summary>
    Private Sub RefreshReistryState()
        If GaldaTiaTools.IsModuleRegistered() Then
            Label1.Text = "Registered"
        Else
            Label1.Text = "Not Registered"
        End If
    End Sub

    Private Sub ButtonRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRegister.Click
        Try
            GaldaTiaTools.RegisterModule()
            ' Runs only if registration did not throw, so on failure the label keeps its previous
            ' text.
            RefreshReistryState()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub ButtonUnregister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnregister.Click
        Try
            GaldaTiaTools.UnregisterModule()
            RefreshReistryState()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub ModuleRegistryState_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshReistryState()
    End Sub

End Class
