<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SplashScreen
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelApplicationTitle = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelApplicationTitle
        '
        Me.LabelApplicationTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelApplicationTitle.Location = New System.Drawing.Point(24, 60)
        Me.LabelApplicationTitle.Name = "LabelApplicationTitle"
        Me.LabelApplicationTitle.Size = New System.Drawing.Size(432, 44)
        '
        'LabelVersion
        '
        Me.LabelVersion.Location = New System.Drawing.Point(26, 108)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(430, 20)
        '
        'LabelStatus
        '
        Me.LabelStatus.Location = New System.Drawing.Point(26, 210)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(430, 36)
        '
        'ButtonClose
        '
        Me.ButtonClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonClose.Location = New System.Drawing.Point(448, 4)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(28, 24)
        Me.ButtonClose.Text = "X"
        Me.ButtonClose.Visible = False
        '
        'SplashScreen
        '
        Me.BackColor = System.Drawing.Color.FromArgb(24, 56, 96)
        Me.ClientSize = New System.Drawing.Size(480, 260)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LabelApplicationTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelApplicationTitle As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
