<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizzardMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WizzardMain))
        Me.ProjectBackupWizzard1 = New BatchXpert_Project_Administration_Tool.ProjectBackupWizzard()
        Me.SuspendLayout()
        '
        'ProjectBackupWizzard1
        '
        resources.ApplyResources(Me.ProjectBackupWizzard1, "ProjectBackupWizzard1")
        Me.ProjectBackupWizzard1.Name = "ProjectBackupWizzard1"
        '
        'WizzardMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProjectBackupWizzard1)
        Me.DoubleBuffered = True
        Me.Name = "WizzardMain"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProjectBackupWizzard1 As BatchXpert_Project_Administration_Tool.ProjectBackupWizzard

End Class
