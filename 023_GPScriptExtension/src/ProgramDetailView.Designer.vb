<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgramDetailView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgramDetailView))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxRecNo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxVersion = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxCreated = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxChanged = New System.Windows.Forms.TextBox()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.TextBoxStatus = New System.Windows.Forms.TextBox()
        Me.LabelType = New System.Windows.Forms.Label()
        Me.TextBoxType = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxComment = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelRecipeName = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxRecNo, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxVersion, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxCreated, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxChanged, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelStatus, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxStatus, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelType, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxType, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxComment, 1, 6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBoxRecNo
        '
        resources.ApplyResources(Me.TextBoxRecNo, "TextBoxRecNo")
        Me.TextBoxRecNo.Name = "TextBoxRecNo"
        Me.TextBoxRecNo.ReadOnly = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBoxVersion
        '
        resources.ApplyResources(Me.TextBoxVersion, "TextBoxVersion")
        Me.TextBoxVersion.Name = "TextBoxVersion"
        Me.TextBoxVersion.ReadOnly = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBoxCreated
        '
        resources.ApplyResources(Me.TextBoxCreated, "TextBoxCreated")
        Me.TextBoxCreated.Name = "TextBoxCreated"
        Me.TextBoxCreated.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBoxChanged
        '
        resources.ApplyResources(Me.TextBoxChanged, "TextBoxChanged")
        Me.TextBoxChanged.Name = "TextBoxChanged"
        Me.TextBoxChanged.ReadOnly = True
        '
        'LabelStatus
        '
        resources.ApplyResources(Me.LabelStatus, "LabelStatus")
        Me.LabelStatus.Name = "LabelStatus"
        '
        'TextBoxStatus
        '
        resources.ApplyResources(Me.TextBoxStatus, "TextBoxStatus")
        Me.TextBoxStatus.Name = "TextBoxStatus"
        Me.TextBoxStatus.ReadOnly = True
        '
        'LabelType
        '
        resources.ApplyResources(Me.LabelType, "LabelType")
        Me.LabelType.Name = "LabelType"
        '
        'TextBoxType
        '
        resources.ApplyResources(Me.TextBoxType, "TextBoxType")
        Me.TextBoxType.Name = "TextBoxType"
        Me.TextBoxType.ReadOnly = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TextBoxComment
        '
        resources.ApplyResources(Me.TextBoxComment, "TextBoxComment")
        Me.TextBoxComment.Name = "TextBoxComment"
        Me.TextBoxComment.ReadOnly = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LabelRecipeName)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'LabelRecipeName
        '
        resources.ApplyResources(Me.LabelRecipeName, "LabelRecipeName")
        Me.LabelRecipeName.Name = "LabelRecipeName"
        Me.LabelRecipeName.UseVisualStyleBackColor = True
        '
        'ProgramDetailView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ProgramDetailView"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TextBoxComment As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBoxChanged As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBoxCreated As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBoxVersion As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBoxRecNo As TextBox
    Friend WithEvents LabelRecipeName As Button
    Friend WithEvents TextBoxType As TextBox
    Friend WithEvents TextBoxStatus As TextBox
    Friend WithEvents LabelType As Label
    Friend WithEvents LabelStatus As Label
End Class
