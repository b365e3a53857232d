''' <summary>
''' Asks the user how a dropped material should be handled. Each button stores Copy, Move or Cancel
''' in MaterialDropOperation, then closes the dialog. Copy and Move return OK and Cancel returns
''' Cancel. If no button is pressed, the value stays User. RememberSelection reports the state of
''' the don't-ask-again check box.
''' </summary>
Public Class MaterialDropOperationDialog

#Region "Properties"

    Public Property MaterialDropOperation As Main.EnumMaterialDropOperation = Main.EnumMaterialDropOperation.User

    Public ReadOnly Property RememberSelection As Boolean
        Get
            Return Me.CheckBoxDontAskAgain.Checked
        End Get
    End Property

#End Region

#Region "Button Events"

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        MaterialDropOperation = Main.EnumMaterialDropOperation.Cancel
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonCopy_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCopy.Click
        MaterialDropOperation = Main.EnumMaterialDropOperation.Copy
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonMove_Click(sender As System.Object, e As System.EventArgs) Handles ButtonMove.Click
        MaterialDropOperation = Main.EnumMaterialDropOperation.Move
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#End Region

End Class
