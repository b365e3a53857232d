''' <summary>
''' Asks before the project is shut down from the tray menu: OK shuts it down, Cancel leaves it running.
''' </summary>
Public Class ProjectShutdownWarning
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelMessage As New System.Windows.Forms.Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12), .TextAlign = ContentAlignment.MiddleLeft}
    Friend WithEvents ButtonOK As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = DialogResult.OK, .AutoSize = True}
    Friend WithEvents ButtonCancel As New System.Windows.Forms.Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .AutoSize = True}

    Public Sub New()
        Text = "Shut down project"
        ClientSize = New Size(460, 170)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        TopMost = True
        LabelMessage.Text = "The project will be shut down: the visualisation and the programs of the suite are closed and the databases of the project are detached. Shut down now?"
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        buttons.Controls.AddRange({ButtonCancel, ButtonOK})
        Controls.Add(LabelMessage)
        Controls.Add(buttons)
        AcceptButton = ButtonOK
        CancelButton = ButtonCancel
    End Sub

End Class
