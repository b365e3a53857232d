''' <summary>
''' The launcher's OK/Cancel questions: a title, a message, and OK (accept) or Cancel.
''' </summary>
Public Class QuestionDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The label is docked to fill, so it takes all the space the button panel leaves.
    ''' </summary>
    Friend WithEvents LabelMessage As New System.Windows.Forms.Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12), .TextAlign = ContentAlignment.MiddleLeft}
    ''' <summary>
    ''' Because each button has a DialogResult, a click closes the modal dialog with that result,
    ''' and no click handler is needed.
    ''' </summary>
    Friend WithEvents ButtonOK As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = DialogResult.OK, .AutoSize = True}
    Friend WithEvents ButtonCancel As New System.Windows.Forms.Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .AutoSize = True}

    ''' <summary>
    ''' The constructor is protected, so only derived dialogs supply the title and the message.
    ''' </summary>
    Protected Sub New(ByVal title As String, ByVal message As String)
        Text = title
        ClientSize = New Size(460, 170)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        TopMost = True
        LabelMessage.Text = message
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        ' With right-to-left flow the first control goes to the right edge: Cancel is rightmost
        ' and OK sits to its left.
        buttons.Controls.AddRange({ButtonCancel, ButtonOK})
        ' The fill label is added before the bottom panel, because docking is laid out from the
        ' last added control back; the panel takes its strip first and the label fills the rest.
        Controls.Add(LabelMessage)
        Controls.Add(buttons)
        ' Enter presses OK and Esc presses Cancel.
        AcceptButton = ButtonOK
        CancelButton = ButtonCancel
    End Sub

End Class
