<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectPhaseIDDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectPhaseIDDialog))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.TreeViewParameters = New System.Windows.Forms.TreeView()
        Me.ilTree = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOK)
        Me.Panel1.Name = "Panel1"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'TreeViewParameters
        '
        resources.ApplyResources(Me.TreeViewParameters, "TreeViewParameters")
        Me.TreeViewParameters.ImageList = Me.ilTree
        Me.TreeViewParameters.Name = "TreeViewParameters"
        '
        'ilTree
        '
        Me.ilTree.ImageStream = CType(resources.GetObject("ilTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTree.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTree.Images.SetKeyName(0, "Default")
        Me.ilTree.Images.SetKeyName(1, "BatchArea")
        Me.ilTree.Images.SetKeyName(2, "Class")
        Me.ilTree.Images.SetKeyName(3, "BatchAreas")
        Me.ilTree.Images.SetKeyName(4, "Common Settings")
        Me.ilTree.Images.SetKeyName(5, "EUnit.png")
        Me.ilTree.Images.SetKeyName(6, "Enumerations.png")
        Me.ilTree.Images.SetKeyName(7, "Enumeration.png")
        Me.ilTree.Images.SetKeyName(8, "Hardware")
        Me.ilTree.Images.SetKeyName(9, "Materials")
        Me.ilTree.Images.SetKeyName(10, "Material")
        Me.ilTree.Images.SetKeyName(11, "Phases")
        Me.ilTree.Images.SetKeyName(12, "Phase")
        Me.ilTree.Images.SetKeyName(13, "Parameter")
        Me.ilTree.Images.SetKeyName(14, "Properties.png")
        Me.ilTree.Images.SetKeyName(15, "Property.png")
        Me.ilTree.Images.SetKeyName(16, "Recipes")
        Me.ilTree.Images.SetKeyName(17, "RecipeTexts")
        Me.ilTree.Images.SetKeyName(18, "Recipe")
        Me.ilTree.Images.SetKeyName(19, "Information.ico")
        Me.ilTree.Images.SetKeyName(20, "PLC.png")
        Me.ilTree.Images.SetKeyName(21, "Actuators Small.png")
        Me.ilTree.Images.SetKeyName(22, "Analog Input Small.png")
        Me.ilTree.Images.SetKeyName(23, "Counter Small.png")
        Me.ilTree.Images.SetKeyName(24, "Digital Input Small.png")
        Me.ilTree.Images.SetKeyName(25, "Message Small.png")
        Me.ilTree.Images.SetKeyName(26, "Polygon Table Small.png")
        Me.ilTree.Images.SetKeyName(27, "Regulator Small.png")
        Me.ilTree.Images.SetKeyName(28, "Switch Small.png")
        Me.ilTree.Images.SetKeyName(29, "Unit Small.png")
        Me.ilTree.Images.SetKeyName(30, "Frequency Converter small.png")
        Me.ilTree.Images.SetKeyName(31, "product-icon.png")
        Me.ilTree.Images.SetKeyName(32, "Value Small.png")
        Me.ilTree.Images.SetKeyName(33, "computer.png")
        '
        'SelectPhaseIDDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.TreeViewParameters)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "SelectPhaseIDDialog"
        Me.ShowInTaskbar = False
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TreeViewParameters As System.Windows.Forms.TreeView
    Private WithEvents ilTree As System.Windows.Forms.ImageList

End Class
