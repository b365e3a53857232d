<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnitRecipePhasesView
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
        Me.ListView = New System.Windows.Forms.ListView()
        Me.ColumnHeaderStepNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderPhaseName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._BatchConfig = New SeldaRio.BatchXpert.DataBase.BatchConfig()
        Me._RecipeReader = New SeldaRio.BatchXpert.DataBase.RecipeReader()
        Me.SuspendLayout()
        '
        'ListView
        '
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderStepNo, Me.ColumnHeaderPhaseName})
        Me.ListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView.FullRowSelect = True
        Me.ListView.Location = New System.Drawing.Point(0, 0)
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(219, 429)
        Me.ListView.TabIndex = 0
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderStepNo
        '
        Me.ColumnHeaderStepNo.Text = "#"
        Me.ColumnHeaderStepNo.Width = 26
        '
        'ColumnHeaderPhaseName
        '
        Me.ColumnHeaderPhaseName.Text = "Name"
        Me.ColumnHeaderPhaseName.Width = 187
        '
        '_BatchConfig
        '
        Me._BatchConfig.ConnectionString = "Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;" & _
    "Data Source=.\GALDATIA"
        Me._BatchConfig.LanguageID = SeldaRio.BatchXpert.DataBase.EnumLanguageID.LangID0
        '
        '_RecipeReader
        '
        Me._RecipeReader.BatchConfig = Me._BatchConfig
        '
        'UnitRecipePhasesView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListView)
        Me.Name = "UnitRecipePhasesView"
        Me.Size = New System.Drawing.Size(219, 429)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderStepNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderPhaseName As System.Windows.Forms.ColumnHeader
    Friend WithEvents _BatchConfig As SeldaRio.BatchXpert.DataBase.BatchConfig
    Friend WithEvents _RecipeReader As SeldaRio.BatchXpert.DataBase.RecipeReader

End Class
