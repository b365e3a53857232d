Partial Class MaterialTypeListView
    Inherits DetailViewBase

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingSource As System.Windows.Forms.BindingSource
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MaterialTypeListView))
        Me.BindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorDeleteItem = New System.Windows.Forms.ToolStripButton()
        Me.DataGridView = New System.Windows.Forms.DataGridView()
        Me.MMATERIALBASICBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataGridViewContextMenu = New SeldaRio.DataGridViewContextMenu()
        Me.DataGridviewGroupExtender = New SeldaRio.Forms.DataGridviewGroupExtender()
        Me.ltChildItems = New SeldaRio.Localization.LocalizedText()
        Me.ltName = New SeldaRio.Localization.LocalizedText()
        Me.ColumnID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEXT0DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEXT1DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEXT2DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnEngUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnBaseMaterial = New System.Windows.Forms.DataGridViewComboBoxColumn()
        CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BindingNavigator.SuspendLayout()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MMATERIALBASICBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BindingNavigator
        '
        resources.ApplyResources(Me.BindingNavigator, "BindingNavigator")
        Me.BindingNavigator.AddNewItem = Nothing
        Me.BindingNavigator.BindingSource = Me.BindingSource
        Me.BindingNavigator.CountItem = Me.BindingNavigatorCountItem
        Me.BindingNavigator.CountItemFormat = "de {0}"
        Me.BindingNavigator.DeleteItem = Nothing
        Me.BindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.BindingNavigatorAddNewItem, Me.BindingNavigatorDeleteItem})
        Me.BindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.BindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.BindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.BindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.BindingNavigator.Name = "BindingNavigator"
        Me.BindingNavigator.PositionItem = Me.BindingNavigatorPositionItem
        '
        'BindingSource
        '
        Me.BindingSource.DataMember = "M_MATERIAL_TYPE"
        Me.BindingSource.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'BindingNavigatorCountItem
        '
        resources.ApplyResources(Me.BindingNavigatorCountItem, "BindingNavigatorCountItem")
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        '
        'BindingNavigatorMoveFirstItem
        '
        resources.ApplyResources(Me.BindingNavigatorMoveFirstItem, "BindingNavigatorMoveFirstItem")
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        '
        'BindingNavigatorMovePreviousItem
        '
        resources.ApplyResources(Me.BindingNavigatorMovePreviousItem, "BindingNavigatorMovePreviousItem")
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        '
        'BindingNavigatorSeparator
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator, "BindingNavigatorSeparator")
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        '
        'BindingNavigatorPositionItem
        '
        resources.ApplyResources(Me.BindingNavigatorPositionItem, "BindingNavigatorPositionItem")
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        '
        'BindingNavigatorSeparator1
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator1, "BindingNavigatorSeparator1")
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        '
        'BindingNavigatorMoveNextItem
        '
        resources.ApplyResources(Me.BindingNavigatorMoveNextItem, "BindingNavigatorMoveNextItem")
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        '
        'BindingNavigatorMoveLastItem
        '
        resources.ApplyResources(Me.BindingNavigatorMoveLastItem, "BindingNavigatorMoveLastItem")
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        '
        'BindingNavigatorSeparator2
        '
        resources.ApplyResources(Me.BindingNavigatorSeparator2, "BindingNavigatorSeparator2")
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        '
        'BindingNavigatorAddNewItem
        '
        resources.ApplyResources(Me.BindingNavigatorAddNewItem, "BindingNavigatorAddNewItem")
        Me.BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorAddNewItem.Name = "BindingNavigatorAddNewItem"
        '
        'BindingNavigatorDeleteItem
        '
        resources.ApplyResources(Me.BindingNavigatorDeleteItem, "BindingNavigatorDeleteItem")
        Me.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem"
        '
        'DataGridView
        '
        resources.ApplyResources(Me.DataGridView, "DataGridView")
        Me.DataGridView.AllowUserToOrderColumns = True
        Me.DataGridView.AllowUserToResizeRows = False
        Me.DataGridView.AutoGenerateColumns = False
        Me.DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnID, Me.TEXT0DataGridViewTextBoxColumn, Me.TEXT1DataGridViewTextBoxColumn, Me.TEXT2DataGridViewTextBoxColumn, Me.ColumnEngUnit, Me.ColumnBaseMaterial})
        Me.DataGridView.ContextMenuStrip = Me.DataGridViewContextMenu
        Me.DataGridView.DataSource = Me.BindingSource
        Me.DataGridView.Name = "DataGridView"
        Me.DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        '
        'MMATERIALBASICBindingSource
        '
        Me.MMATERIALBASICBindingSource.DataMember = "M_MATERIAL_BASIC"
        Me.MMATERIALBASICBindingSource.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'DataGridViewContextMenu
        '
        resources.ApplyResources(Me.DataGridViewContextMenu, "DataGridViewContextMenu")
        Me.DataGridViewContextMenu.Name = "DataGridViewContextMenu"
        '
        'DataGridviewGroupExtender
        '
        Me.DataGridviewGroupExtender.Columns = CType(resources.GetObject("DataGridviewGroupExtender.Columns"), System.Collections.Generic.List(Of Integer))
        Me.DataGridviewGroupExtender.DataGridView = Me.DataGridView
        '
        'ltChildItems
        '
        resources.ApplyResources(Me.ltChildItems, "ltChildItems")
        '
        'ltName
        '
        resources.ApplyResources(Me.ltName, "ltName")
        '
        'ColumnID
        '
        Me.ColumnID.DataPropertyName = "NO"
        resources.ApplyResources(Me.ColumnID, "ColumnID")
        Me.ColumnID.Name = "ColumnID"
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
        'ColumnEngUnit
        '
        Me.ColumnEngUnit.DataPropertyName = "ENG_UNIT"
        resources.ApplyResources(Me.ColumnEngUnit, "ColumnEngUnit")
        Me.ColumnEngUnit.Name = "ColumnEngUnit"
        '
        'ColumnBaseMaterial
        '
        Me.ColumnBaseMaterial.DataPropertyName = "M_MATERIAL_BASIC_NO"
        Me.ColumnBaseMaterial.DataSource = Me.MMATERIALBASICBindingSource
        Me.ColumnBaseMaterial.DisplayMember = "TEXT_0"
        Me.ColumnBaseMaterial.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        resources.ApplyResources(Me.ColumnBaseMaterial, "ColumnBaseMaterial")
        Me.ColumnBaseMaterial.Name = "ColumnBaseMaterial"
        Me.ColumnBaseMaterial.ReadOnly = True
        Me.ColumnBaseMaterial.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnBaseMaterial.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColumnBaseMaterial.ValueMember = "NO"
        '
        'MaterialTypeListView
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.DataGridView)
        Me.Controls.Add(Me.BindingNavigator)
        Me.Name = "MaterialTypeListView"
        CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BindingNavigator.ResumeLayout(False)
        Me.BindingNavigator.PerformLayout()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MMATERIALBASICBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BindingNavigator As System.Windows.Forms.BindingNavigator
    Friend WithEvents DataGridviewGroupExtender As SeldaRio.Forms.DataGridviewGroupExtender
    Friend WithEvents DataGridViewContextMenu As SeldaRio.DataGridViewContextMenu
    Friend WithEvents BindingNavigatorAddNewItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents ltChildItems As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltName As SeldaRio.Localization.LocalizedText
    Friend WithEvents MMATERIALBASICBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ColumnID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEXT0DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEXT1DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEXT2DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnEngUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnBaseMaterial As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents BindingNavigatorDeleteItem As System.Windows.Forms.ToolStripButton

End Class
