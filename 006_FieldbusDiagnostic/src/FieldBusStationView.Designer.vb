<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldBusStationView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FieldBusStationView))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PaFildbusDrop = New System.Windows.Forms.Panel()
        Me.lblID = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.pbOnError = New System.Windows.Forms.PictureBox()
        Me.pbModuleMaintenance = New System.Windows.Forms.PictureBox()
        Me.pbModuleError = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbOnError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbModuleMaintenance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbModuleError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Lime
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'PaFildbusDrop
        '
        Me.PaFildbusDrop.BackColor = System.Drawing.Color.Lime
        resources.ApplyResources(Me.PaFildbusDrop, "PaFildbusDrop")
        Me.PaFildbusDrop.Name = "PaFildbusDrop"
        '
        'lblID
        '
        resources.ApplyResources(Me.lblID, "lblID")
        Me.lblID.Name = "lblID"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'pbOnError
        '
        resources.ApplyResources(Me.pbOnError, "pbOnError")
        Me.pbOnError.Name = "pbOnError"
        Me.pbOnError.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbOnError, resources.GetString("pbOnError.ToolTip"))
        '
        'pbModuleMaintenance
        '
        resources.ApplyResources(Me.pbModuleMaintenance, "pbModuleMaintenance")
        Me.pbModuleMaintenance.Name = "pbModuleMaintenance"
        Me.pbModuleMaintenance.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbModuleMaintenance, resources.GetString("pbModuleMaintenance.ToolTip"))
        '
        'pbModuleError
        '
        resources.ApplyResources(Me.pbModuleError, "pbModuleError")
        Me.pbModuleError.Name = "pbModuleError"
        Me.pbModuleError.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbModuleError, resources.GetString("pbModuleError.ToolTip"))
        '
        'FieldBusStationView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pbModuleError)
        Me.Controls.Add(Me.pbModuleMaintenance)
        Me.Controls.Add(Me.pbOnError)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.PaFildbusDrop)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "FieldBusStationView"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbOnError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbModuleMaintenance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbModuleError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PaFildbusDrop As System.Windows.Forms.Panel
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents pbOnError As System.Windows.Forms.PictureBox
    Friend WithEvents pbModuleMaintenance As System.Windows.Forms.PictureBox
    Friend WithEvents pbModuleError As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
