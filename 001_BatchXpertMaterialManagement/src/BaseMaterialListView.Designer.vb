<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BaseMaterialListView
    Inherits DetailViewBase

    Friend WithEvents DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorDeleteItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents BindingNavigatorAddNewItem As System.Windows.Forms.ToolStripButton
    Private components As System.ComponentModel.IContainer
    Friend WithEvents BindingNavigator As System.Windows.Forms.BindingNavigator
    Friend WithEvents DataGridViewContextMenu As SeldaRio.DataGridViewContextMenu
    Friend WithEvents ColumnNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEXT0DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEXT1DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEXT2DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabControlMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBaseMaterials As System.Windows.Forms.TabPage
    Friend WithEvents TabPageMaterialTypes As System.Windows.Forms.TabPage
    Friend WithEvents TabPageMaterials As System.Windows.Forms.TabPage
    Friend WithEvents MaterialTypesView As BatchXpert_Material_Management.MaterialTypeListView
    Friend WithEvents MaterialsView As BatchXpert_Material_Management.MaterialListView
    Friend WithEvents ltName As SeldaRio.Localization.LocalizedText

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BaseMaterialListView))
        Me.BindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorDeleteItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DataGridView = New System.Windows.Forms.DataGridView()
        Me.ColumnNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEXT0DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEXT1DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEXT2DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewContextMenu = New SeldaRio.DataGridViewContextMenu()
        Me.ltName = New SeldaRio.Localization.LocalizedText()
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TabPageBaseMaterials = New System.Windows.Forms.TabPage()
        Me.TabPageMaterialTypes = New System.Windows.Forms.TabPage()
        Me.MaterialTypesView = New BatchXpert_Material_Management.MaterialTypeListView()
        Me.TabPageMaterials = New System.Windows.Forms.TabPage()
        Me.MaterialsView = New BatchXpert_Material_Management.MaterialListView()
        CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BindingNavigator.SuspendLayout()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlMain.SuspendLayout()
        Me.TabPageBaseMaterials.SuspendLayout()
        Me.TabPageMaterialTypes.SuspendLayout()
        Me.TabPageMaterials.SuspendLayout()
        Me.SuspendLayout()
        '
        'BindingNavigator
        '
        Me.BindingNavigator.AddNewItem = Me.BindingNavigatorAddNewItem
        Me.BindingNavigator.BindingSource = Me.BindingSource
        Me.BindingNavigator.CountItem = Me.BindingNavigatorCountItem
        Me.BindingNavigator.DeleteItem = Me.BindingNavigatorDeleteItem
        Me.BindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.BindingNavigatorAddNewItem, Me.BindingNavigatorDeleteItem})
        resources.ApplyResources(Me.BindingNavigator, "BindingNavigator")
        Me.BindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.BindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.BindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.BindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.BindingNavigator.Name = "BindingNavigator"
        Me.BindingNavigator.PositionItem = Me.BindingNavigatorPositionItem
        '
        'BindingNavigatorAddNewItem
        '
        Me.BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BindingNavigatorAddNewItem, "BindingNavigatorAddNewItem")
        Me.BindingNavigatorAddNewItem.Name = "BindingNavigatorAddNewItem"
        '
        'BindingSource
        '
        Me.BindingSource.DataMember = "M_MATERIAL_BASIC"
        Me.BindingSource.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        resources.ApplyResources(Me.BindingNavigatorCountItem, "BindingNavigatorCountItem")
        '
        'BindingNavigatorDeleteItem
        '
        Me.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BindingNavigatorDeleteItem, "BindingNavigatorDeleteItem")
        Me.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem"
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BindingNavigatorMoveFirstItem, "BindingNavigatorMoveFirstItem")
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BindingNavigatorMovePreviousItem, "BindingNavigatorMovePreviousItem")
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        resources.ApplyResources(Me.BindingNavigatorSeparator, "BindingNavigatorSeparator")
        '
        'BindingNavigatorPositionItem
        '
        resources.ApplyResources(Me.BindingNavigatorPositionItem, "BindingNavigatorPositionItem")
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        resources.ApplyResources(Me.BindingNavigatorSeparator1, "BindingNavigatorSeparator1")
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BindingNavigatorMoveNextItem, "BindingNavigatorMoveNextItem")
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BindingNavigatorMoveLastItem, "BindingNavigatorMoveLastItem")
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        '
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        resources.ApplyResources(Me.BindingNavigatorSeparator2, "BindingNavigatorSeparator2")
        '
        'DataGridView
        '
        Me.DataGridView.AllowUserToOrderColumns = True
        Me.DataGridView.AllowUserToResizeRows = False
        Me.DataGridView.AutoGenerateColumns = False
        Me.DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnNo, Me.TEXT0DataGridViewTextBoxColumn, Me.TEXT1DataGridViewTextBoxColumn, Me.TEXT2DataGridViewTextBoxColumn})
        Me.DataGridView.ContextMenuStrip = Me.DataGridViewContextMenu
        Me.DataGridView.DataSource = Me.BindingSource
        resources.ApplyResources(Me.DataGridView, "DataGridView")
        Me.DataGridView.Name = "DataGridView"
        Me.DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        '
        'ColumnNo
        '
        Me.ColumnNo.DataPropertyName = "NO"
        resources.ApplyResources(Me.ColumnNo, "ColumnNo")
        Me.ColumnNo.Name = "ColumnNo"
        '
        'TEXT0DataGridViewTextBoxColumn
        '
        Me.TEXT0DataGridViewTextBoxColumn.DataPropertyName = "TEXT_0"
        resources.ApplyResources(Me.TEXT0DataGridViewTextBoxColumn, "TEXT0DataGridViewTextBoxColumn")
        Me.TEXT0DataGridViewTextBoxColumn.Name = "TEXT0DataGridViewTextBoxColumn"
        '
        'TEXT1DataGridViewTextBoxColumn
        '
        Me.TEXT1DataGridViewTextBoxColumn.DataPropertyName = "TEXT_1"
        resources.ApplyResources(Me.TEXT1DataGridViewTextBoxColumn, "TEXT1DataGridViewTextBoxColumn")
        Me.TEXT1DataGridViewTextBoxColumn.Name = "TEXT1DataGridViewTextBoxColumn"
        '
        'TEXT2DataGridViewTextBoxColumn
        '
        Me.TEXT2DataGridViewTextBoxColumn.DataPropertyName = "TEXT_2"
        resources.ApplyResources(Me.TEXT2DataGridViewTextBoxColumn, "TEXT2DataGridViewTextBoxColumn")
        Me.TEXT2DataGridViewTextBoxColumn.Name = "TEXT2DataGridViewTextBoxColumn"
        '
        'DataGridViewContextMenu
        '
        Me.DataGridViewContextMenu.Name = "DataGridViewContextMenu"
        resources.ApplyResources(Me.DataGridViewContextMenu, "DataGridViewContextMenu")
        '
        'ltName
        '
        resources.ApplyResources(Me.ltName, "ltName")
        '
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.TabPageBaseMaterials)
        Me.TabControlMain.Controls.Add(Me.TabPageMaterialTypes)
        Me.TabControlMain.Controls.Add(Me.TabPageMaterials)
        resources.ApplyResources(Me.TabControlMain, "TabControlMain")
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        '
        'TabPageBaseMaterials
        '
        Me.TabPageBaseMaterials.Controls.Add(Me.DataGridView)
        Me.TabPageBaseMaterials.Controls.Add(Me.BindingNavigator)
        resources.ApplyResources(Me.TabPageBaseMaterials, "TabPageBaseMaterials")
        Me.TabPageBaseMaterials.Name = "TabPageBaseMaterials"
        Me.TabPageBaseMaterials.UseVisualStyleBackColor = True
        '
        'TabPageMaterialTypes
        '
        Me.TabPageMaterialTypes.Controls.Add(Me.MaterialTypesView)
        resources.ApplyResources(Me.TabPageMaterialTypes, "TabPageMaterialTypes")
        Me.TabPageMaterialTypes.Name = "TabPageMaterialTypes"
        Me.TabPageMaterialTypes.UseVisualStyleBackColor = True
        '
        'MaterialTypesView
        '
        resources.ApplyResources(Me.MaterialTypesView, "MaterialTypesView")
        Me.MaterialTypesView.Name = "MaterialTypesView"
        Me.MaterialTypesView.TypedViewModel = Nothing
        Me.MaterialTypesView.ViewModel = Nothing
        '
        'TabPageMaterials
        '
        Me.TabPageMaterials.Controls.Add(Me.MaterialsView)
        resources.ApplyResources(Me.TabPageMaterials, "TabPageMaterials")
        Me.TabPageMaterials.Name = "TabPageMaterials"
        Me.TabPageMaterials.UseVisualStyleBackColor = True
        '
        'MaterialsView
        '
        resources.ApplyResources(Me.MaterialsView, "MaterialsView")
        Me.MaterialsView.Name = "MaterialsView"
        Me.MaterialsView.TypedViewModel = Nothing
        Me.MaterialsView.ViewModel = Nothing
        '
        'BaseMaterialListView
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControlMain)
        Me.Name = "BaseMaterialListView"
        CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BindingNavigator.ResumeLayout(False)
        Me.BindingNavigator.PerformLayout()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPageBaseMaterials.ResumeLayout(False)
        Me.TabPageBaseMaterials.PerformLayout()
        Me.TabPageMaterialTypes.ResumeLayout(False)
        Me.TabPageMaterials.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
