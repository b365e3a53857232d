<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DPModuleView
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DPModuleView))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pbModuleError = New System.Windows.Forms.PictureBox()
        Me.pbModuleMaintenance = New System.Windows.Forms.PictureBox()
        Me.pbOnError = New System.Windows.Forms.PictureBox()
        Me.lblIO = New System.Windows.Forms.Label()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.lblSlot = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbModuleError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbModuleMaintenance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbOnError, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'lblAddress
        '
        resources.ApplyResources(Me.lblAddress, "lblAddress")
        Me.lblAddress.Name = "lblAddress"
        '
        'lblSlot
        '
        resources.ApplyResources(Me.lblSlot, "lblSlot")
        Me.lblSlot.Name = "lblSlot"
        '
        'DPModuleView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblSlot)
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.lblIO)
        Me.Controls.Add(Me.pbModuleError)
        Me.Controls.Add(Me.pbModuleMaintenance)
        Me.Controls.Add(Me.pbOnError)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "DPModuleView"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbModuleError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbModuleMaintenance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbOnError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbModuleError As System.Windows.Forms.PictureBox
    Friend WithEvents pbModuleMaintenance As System.Windows.Forms.PictureBox
    Friend WithEvents pbOnError As System.Windows.Forms.PictureBox
    Friend WithEvents lblIO As System.Windows.Forms.Label
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents lblSlot As System.Windows.Forms.Label

End Class
