<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DPModuleCPView
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DPModuleCPView))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pbModuleError = New System.Windows.Forms.PictureBox()
        Me.pbModuleMaintenance = New System.Windows.Forms.PictureBox()
        Me.pbOnError = New System.Windows.Forms.PictureBox()
        Me.lblIO = New System.Windows.Forms.Label()
        Me.lblSlot = New System.Windows.Forms.Label()
        Me.pbProfibus = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbModuleError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbModuleMaintenance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbOnError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbProfibus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'pbModuleError
        '
        resources.ApplyResources(Me.pbModuleError, "pbModuleError")
        Me.pbModuleError.Name = "pbModuleError"
        Me.pbModuleError.TabStop = False
        '
        'pbModuleMaintenance
        '
        resources.ApplyResources(Me.pbModuleMaintenance, "pbModuleMaintenance")
        Me.pbModuleMaintenance.Name = "pbModuleMaintenance"
        Me.pbModuleMaintenance.TabStop = False
        '
        'pbOnError
        '
        resources.ApplyResources(Me.pbOnError, "pbOnError")
        Me.pbOnError.Name = "pbOnError"
        Me.pbOnError.TabStop = False
        '
        'lblIO
        '
        resources.ApplyResources(Me.lblIO, "lblIO")
        Me.lblIO.Name = "lblIO"
        '
        'lblSlot
        '
        resources.ApplyResources(Me.lblSlot, "lblSlot")
        Me.lblSlot.Name = "lblSlot"
        '
        'pbProfibus
        '
        resources.ApplyResources(Me.pbProfibus, "pbProfibus")
        Me.pbProfibus.Name = "pbProfibus"
        Me.pbProfibus.TabStop = False
        '
        'DPModuleCPView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblSlot)
        Me.Controls.Add(Me.lblIO)
        Me.Controls.Add(Me.pbModuleError)
        Me.Controls.Add(Me.pbModuleMaintenance)
        Me.Controls.Add(Me.pbOnError)
        Me.Controls.Add(Me.pbProfibus)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "DPModuleCPView"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbModuleError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbModuleMaintenance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbOnError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbProfibus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbModuleError As System.Windows.Forms.PictureBox
    Friend WithEvents pbModuleMaintenance As System.Windows.Forms.PictureBox
    Friend WithEvents pbOnError As System.Windows.Forms.PictureBox
    Friend WithEvents lblIO As System.Windows.Forms.Label
    Friend WithEvents lblSlot As System.Windows.Forms.Label
    Friend WithEvents pbProfibus As System.Windows.Forms.PictureBox
End Class
