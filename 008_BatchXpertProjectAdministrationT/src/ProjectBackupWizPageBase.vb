''' <summary>
''' Wizard page base with a dark blue header panel whose link leaves the wizard, opening the
''' advanced main form and closing the form hosting this page.
''' </summary>
Public Class ProjectBackupWizPageBase
    Inherits PreviousNextWizPage

    Sub New()
        Me.InitializeComponent()
        Me.Panelheader.BackColor = Drawing.Color.FromArgb(23, 54, 93)
    End Sub


    Private Sub SwitchToAdvancedView()
        Dim frmAdvancedMain As New AdvancedMain
        frmAdvancedMain.Show()
        Me.FindForm.Close()
        ' The startup-wizard setting is switched off only after the advanced form is open and the
        ' wizard form has been closed.
        My.Settings.StartupWizzardView = False
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        SwitchToAdvancedView()
    End Sub
End Class
