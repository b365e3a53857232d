''' <summary>
''' Asks whether the access rights of the project folder shall be repaired, which needs administrator rights: OK repairs them, Cancel starts without.
''' </summary>
Public Class VisuProjectAclWarning
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelMessage As New System.Windows.Forms.Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12), .TextAlign = ContentAlignment.MiddleLeft}
    Friend WithEvents ButtonOK As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = DialogResult.OK, .AutoSize = True}
    Friend WithEvents ButtonCancel As New System.Windows.Forms.Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .AutoSize = True}

    Public Sub New()
        Text = "Access rights of the project"
        ClientSize = New Size(460, 170)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        TopMost = True
        LabelMessage.Text = "The access rights of the project folder do not let the visualisation and the SQL Server use its files. Repair them now? This needs administrator rights."
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        buttons.Controls.AddRange({ButtonCancel, ButtonOK})
        Controls.Add(LabelMessage)
        Controls.Add(buttons)
        AcceptButton = ButtonOK
        CancelButton = ButtonCancel
    End Sub

End Class
