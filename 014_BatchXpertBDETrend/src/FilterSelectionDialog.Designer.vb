<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterSelectionDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterSelectionDialog))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.DateTimePickerEndTime = New System.Windows.Forms.DateTimePicker()
		Me.DateTimePickerStartTime = New System.Windows.Forms.DateTimePicker()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.NumericUpDownEndBatch = New System.Windows.Forms.NumericUpDown()
		Me.NumericUpDownStartBatch = New System.Windows.Forms.NumericUpDown()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.ButtonOK = New System.Windows.Forms.Button()
		Me.ButtonCancel = New System.Windows.Forms.Button()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		CType(Me.NumericUpDownEndBatch, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumericUpDownStartBatch, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		resources.ApplyResources(Me.GroupBox1, "GroupBox1")
		Me.GroupBox1.Controls.Add(Me.DateTimePickerEndTime)
		Me.GroupBox1.Controls.Add(Me.DateTimePickerStartTime)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.TabStop = False
		'
		'DateTimePickerEndTime
		'
		resources.ApplyResources(Me.DateTimePickerEndTime, "DateTimePickerEndTime")
		Me.DateTimePickerEndTime.Name = "DateTimePickerEndTime"
		'
		'DateTimePickerStartTime
		'
		resources.ApplyResources(Me.DateTimePickerStartTime, "DateTimePickerStartTime")
		Me.DateTimePickerStartTime.Name = "DateTimePickerStartTime"
		'
		'Label2
		'
		resources.ApplyResources(Me.Label2, "Label2")
		Me.Label2.Name = "Label2"
		'
		'Label1
		'
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.Name = "Label1"
		'
		'GroupBox2
		'
		resources.ApplyResources(Me.GroupBox2, "GroupBox2")
		Me.GroupBox2.Controls.Add(Me.NumericUpDownEndBatch)
		Me.GroupBox2.Controls.Add(Me.NumericUpDownStartBatch)
		Me.GroupBox2.Controls.Add(Me.Label3)
		Me.GroupBox2.Controls.Add(Me.Label4)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.TabStop = False
		'
		'NumericUpDownEndBatch
		'
		resources.ApplyResources(Me.NumericUpDownEndBatch, "NumericUpDownEndBatch")
		Me.NumericUpDownEndBatch.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
		Me.NumericUpDownEndBatch.Name = "NumericUpDownEndBatch"
		'
		'NumericUpDownStartBatch
		'
		resources.ApplyResources(Me.NumericUpDownStartBatch, "NumericUpDownStartBatch")
		Me.NumericUpDownStartBatch.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
		Me.NumericUpDownStartBatch.Name = "NumericUpDownStartBatch"
		'
		'Label3
		'
		resources.ApplyResources(Me.Label3, "Label3")
		Me.Label3.Name = "Label3"
		'
		'Label4
		'
		resources.ApplyResources(Me.Label4, "Label4")
		Me.Label4.Name = "Label4"
		'
		'ButtonOK
		'
		resources.ApplyResources(Me.ButtonOK, "ButtonOK")
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.UseVisualStyleBackColor = True
		'
		'ButtonCancel
		'
		resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.UseVisualStyleBackColor = True
		'
		'FilterSelectionDialog
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ControlBox = False
		Me.Controls.Add(Me.ButtonCancel)
		Me.Controls.Add(Me.ButtonOK)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "FilterSelectionDialog"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		CType(Me.NumericUpDownEndBatch, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumericUpDownStartBatch, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents DateTimePickerEndTime As System.Windows.Forms.DateTimePicker
	Friend WithEvents DateTimePickerStartTime As System.Windows.Forms.DateTimePicker
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents NumericUpDownEndBatch As System.Windows.Forms.NumericUpDown
	Friend WithEvents NumericUpDownStartBatch As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents ButtonOK As System.Windows.Forms.Button
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
