<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnitSequenceView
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabelProgramName = New System.Windows.Forms.ToolStripLabel()
        Me.BatchConfig = New SeldaRio.BatchXpert.DataBase.BatchConfig()
        Me.BxPlcConnection = New SeldaRio.BatchXpert.PLC.BxPlcConnection()
        Me.TimerAutoClose = New System.Windows.Forms.Timer(Me.components)
        Me.UnitRecipePhasesView = New UnitRecipePhasesView()
        Me.ToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip
        '
        Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabelProgramName})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Size = New System.Drawing.Size(219, 25)
        Me.ToolStrip.TabIndex = 1
        Me.ToolStrip.Text = "ToolStrip1"
        '
        'ToolStripLabelProgramName
        '
        Me.ToolStripLabelProgramName.Name = "ToolStripLabelProgramName"
        Me.ToolStripLabelProgramName.Size = New System.Drawing.Size(53, 22)
        Me.ToolStripLabelProgramName.Text = "Program"
        '
        'BatchConfig
        '
        Me.BatchConfig.LanguageID = SeldaRio.BatchXpert.DataBase.EnumLanguageID.LangID0
        '
        'BxPlcConnection
        '
        Me.BxPlcConnection.CpuSlot = My.MySettings.Default.DefaultCpuSlot
        Me.BxPlcConnection.IPAdress = My.MySettings.Default.DefaultIPAdress
        Me.BxPlcConnection.PLCNo = My.MySettings.Default.DefaultPlcNo
        Me.BxPlcConnection.Rack = My.MySettings.Default.DefaultCpuRack
        '
        'TimerAutoClose
        '
        Me.TimerAutoClose.Interval = 10000
        '
        'UnitRecipePhasesView
        '
        Me.UnitRecipePhasesView.ActiveStep = -1
        Me.UnitRecipePhasesView.BatchConfig = Me.BatchConfig
        Me.UnitRecipePhasesView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UnitRecipePhasesView.Location = New System.Drawing.Point(0, 25)
        Me.UnitRecipePhasesView.Name = "UnitRecipePhasesView"
        Me.UnitRecipePhasesView.PLCNo = 1
        Me.UnitRecipePhasesView.ProgNo = 1
        Me.UnitRecipePhasesView.Size = New System.Drawing.Size(219, 357)
        Me.UnitRecipePhasesView.TabIndex = 2
        Me.UnitRecipePhasesView.UnitNo = -1
        '
        'UnitSequenceView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(219, 382)
        Me.Controls.Add(Me.UnitRecipePhasesView)
        Me.Controls.Add(Me.ToolStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnitSequenceView"
        Me.ShowIcon = False
        Me.Text = "UnitSequenceView"
        Me.TopMost = True
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BatchConfig As SeldaRio.BatchXpert.DataBase.BatchConfig
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents UnitRecipePhasesView As UnitRecipePhasesView
    Friend WithEvents ToolStripLabelProgramName As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BxPlcConnection As SeldaRio.BatchXpert.PLC.BxPlcConnection
    Friend WithEvents TimerAutoClose As System.Windows.Forms.Timer
End Class
