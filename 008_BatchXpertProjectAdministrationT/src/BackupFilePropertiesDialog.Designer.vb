<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackupFilePropertiesDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackupFilePropertiesDialog))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxMachineName = New System.Windows.Forms.TextBox()
        Me.TextBoxUserNAme = New System.Windows.Forms.TextBox()
        Me.TextBoxWindowsVersion = New System.Windows.Forms.TextBox()
        Me.TextBoxApplicationName = New System.Windows.Forms.TextBox()
        Me.TextBoxApplicationVersion = New System.Windows.Forms.TextBox()
        Me.TextBoxComment = New System.Windows.Forms.TextBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.TextBoxDate = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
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
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TextBoxMachineName
        '
        resources.ApplyResources(Me.TextBoxMachineName, "TextBoxMachineName")
        Me.TextBoxMachineName.Name = "TextBoxMachineName"
        Me.TextBoxMachineName.ReadOnly = True
        '
        'TextBoxUserNAme
        '
        resources.ApplyResources(Me.TextBoxUserNAme, "TextBoxUserNAme")
        Me.TextBoxUserNAme.Name = "TextBoxUserNAme"
        '
        'TextBoxWindowsVersion
        '
        resources.ApplyResources(Me.TextBoxWindowsVersion, "TextBoxWindowsVersion")
        Me.TextBoxWindowsVersion.Name = "TextBoxWindowsVersion"
        Me.TextBoxWindowsVersion.ReadOnly = True
        '
        'TextBoxApplicationName
        '
        resources.ApplyResources(Me.TextBoxApplicationName, "TextBoxApplicationName")
        Me.TextBoxApplicationName.Name = "TextBoxApplicationName"
        Me.TextBoxApplicationName.ReadOnly = True
        '
        'TextBoxApplicationVersion
        '
        resources.ApplyResources(Me.TextBoxApplicationVersion, "TextBoxApplicationVersion")
        Me.TextBoxApplicationVersion.Name = "TextBoxApplicationVersion"
        Me.TextBoxApplicationVersion.ReadOnly = True
        '
        'TextBoxComment
        '
        resources.ApplyResources(Me.TextBoxComment, "TextBoxComment")
        Me.TextBoxComment.Name = "TextBoxComment"
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'TextBoxDate
        '
        resources.ApplyResources(Me.TextBoxDate, "TextBoxDate")
        Me.TextBoxDate.Name = "TextBoxDate"
        Me.TextBoxDate.ReadOnly = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'BackupFilePropertiesDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxDate)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TextBoxComment)
        Me.Controls.Add(Me.TextBoxApplicationVersion)
        Me.Controls.Add(Me.TextBoxApplicationName)
        Me.Controls.Add(Me.TextBoxWindowsVersion)
        Me.Controls.Add(Me.TextBoxUserNAme)
        Me.Controls.Add(Me.TextBoxMachineName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackupFilePropertiesDialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMachineName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxUserNAme As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWindowsVersion As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxApplicationName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxApplicationVersion As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxComment As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxDate As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
