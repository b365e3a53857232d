''' <summary>
''' Warns that the SQL Server is newer than the one the project's database files were last started on: attaching them upgrades the files for good. OK goes on, Cancel stops the start-up.
''' </summary>
Public Class ProjectSQLUpgradeWarning
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelMessage As New System.Windows.Forms.Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12), .TextAlign = ContentAlignment.MiddleLeft}
    Friend WithEvents ButtonOK As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = DialogResult.OK, .AutoSize = True}
    Friend WithEvents ButtonCancel As New System.Windows.Forms.Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .AutoSize = True}

    Public Sub New(ByVal serverVersion As Version, ByVal fileVersion As Version)
        Text = "SQL Server upgrade"
        ClientSize = New Size(460, 170)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        TopMost = True
        LabelMessage.Text = String.Format("The SQL Server (version {0}) is newer than the server the database files of the project were last started on (version {1}). Starting the project upgrades the files, which cannot be undone. Go on?", serverVersion, fileVersion)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        buttons.Controls.AddRange({ButtonCancel, ButtonOK})
        Controls.Add(LabelMessage)
        Controls.Add(buttons)
        AcceptButton = ButtonOK
        CancelButton = ButtonCancel
    End Sub

End Class
