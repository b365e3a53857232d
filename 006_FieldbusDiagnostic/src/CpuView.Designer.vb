<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CpuView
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CpuView))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PaFildbusDrop = New System.Windows.Forms.Panel()
        Me.lblName = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ledBusF2 = New Fieldbus_Diagnostic.CpuLed()
        Me.ledBF1 = New Fieldbus_Diagnostic.CpuLed()
        Me.ledStop = New Fieldbus_Diagnostic.CpuLed()
        Me.ledRun = New Fieldbus_Diagnostic.CpuLed()
        Me.ledSF = New Fieldbus_Diagnostic.CpuLed()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 125)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Lime
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(138, 5)
        Me.Panel1.TabIndex = 1
        '
        'PaFildbusDrop
        '
        Me.PaFildbusDrop.BackColor = System.Drawing.Color.Lime
        Me.PaFildbusDrop.Location = New System.Drawing.Point(17, 4)
        Me.PaFildbusDrop.Name = "PaFildbusDrop"
        Me.PaFildbusDrop.Size = New System.Drawing.Size(5, 92)
        Me.PaFildbusDrop.TabIndex = 2
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(4, 152)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 5
        Me.lblName.Text = "Name"
        '
        'ledBusF2
        '
        Me.ledBusF2.LedName = "BusF2"
        Me.ledBusF2.Location = New System.Drawing.Point(3, 128)
        Me.ledBusF2.Name = "ledBusF2"
        Me.ledBusF2.OffColor = System.Drawing.SystemColors.Control
        Me.ledBusF2.OnColor = System.Drawing.Color.Red
        Me.ledBusF2.Size = New System.Drawing.Size(46, 20)
        Me.ledBusF2.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.ledBusF2, "Bus Fault on Bus conector 2 (Profinet)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "At least one Fieldbus station is missing or has an error")
        '
        'ledBF1
        '
        Me.ledBF1.LedName = "BusF1"
        Me.ledBF1.Location = New System.Drawing.Point(3, 102)
        Me.ledBF1.Name = "ledBF1"
        Me.ledBF1.OffColor = System.Drawing.SystemColors.Control
        Me.ledBF1.OnColor = System.Drawing.Color.Red
        Me.ledBF1.Size = New System.Drawing.Size(46, 20)
        Me.ledBF1.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.ledBF1, "Bus Fault on Bus conector 1 (Profibus)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "At least one Fieldbus station is" & _
        " missing or has an error")
        '
        'ledStop
        '
        Me.ledStop.LedName = "Stop"
        Me.ledStop.Location = New System.Drawing.Point(55, 128)
        Me.ledStop.Name = "ledStop"
        Me.ledStop.OffColor = System.Drawing.SystemColors.Control
        Me.ledStop.OnColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledStop.Size = New System.Drawing.Size(46, 20)
        Me.ledStop.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.ledStop, "CPU is stopped and does not execute its Application")
        '
        'ledRun
        '
        Me.ledRun.LedName = "Run"
        Me.ledRun.Location = New System.Drawing.Point(55, 128)
        Me.ledRun.Name = "ledRun"
        Me.ledRun.OffColor = System.Drawing.SystemColors.Control
        Me.ledRun.OnColor = System.Drawing.Color.Lime
        Me.ledRun.Size = New System.Drawing.Size(46, 20)
        Me.ledRun.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.ledRun, "CPU is in Run" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "if Flashing, the CPU is starting up")
        '
        'ledSF
        '
        Me.ledSF.LedName = "SF"
        Me.ledSF.Location = New System.Drawing.Point(55, 102)
        Me.ledSF.Name = "ledSF"
        Me.ledSF.OffColor = System.Drawing.SystemColors.Control
        Me.ledSF.OnColor = System.Drawing.Color.Red
        Me.ledSF.Size = New System.Drawing.Size(46, 20)
        Me.ledSF.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.ledSF, "System Fault" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The CPU has an internal system fault" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "if" & _
        " together with an Bus-Fault, then probably this erorr is an result " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of a missing Fieldbus Station")
        '
        'CpuView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ledBusF2)
        Me.Controls.Add(Me.ledBF1)
        Me.Controls.Add(Me.ledStop)
        Me.Controls.Add(Me.ledRun)
        Me.Controls.Add(Me.ledSF)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.PaFildbusDrop)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "CpuView"
        Me.Size = New System.Drawing.Size(138, 176)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PaFildbusDrop As System.Windows.Forms.Panel
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ledSF As Fieldbus_Diagnostic.CpuLed
    Friend WithEvents ledRun As Fieldbus_Diagnostic.CpuLed
    Friend WithEvents ledStop As Fieldbus_Diagnostic.CpuLed
    Friend WithEvents ledBF1 As Fieldbus_Diagnostic.CpuLed
    Friend WithEvents ledBusF2 As Fieldbus_Diagnostic.CpuLed
End Class
