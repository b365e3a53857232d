Partial Class MaterialListView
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
  Friend WithEvents DataGridviewGroupExtender As SeldaRio.Forms.DataGridviewGroupExtender
  Friend WithEvents DataGridViewContextMenu As SeldaRio.DataGridViewContextMenu
  Friend WithEvents ltName As SeldaRio.Localization.LocalizedText
  Friend WithEvents BindingSourceMaterialTypes As System.Windows.Forms.BindingSource
  Friend WithEvents BindingSourcSupplier As System.Windows.Forms.BindingSource
  Friend WithEvents ColumnID As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents TEXT0DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents TEXT1DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents TEXT2DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ColumnMaterialType As System.Windows.Forms.DataGridViewComboBoxColumn
  Friend WithEvents ColumnSupplier As System.Windows.Forms.DataGridViewComboBoxColumn
  Friend WithEvents ColumnDeliveryCode As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ColumnDeliveryDate As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ColumnDeliveryQuantity As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ColumnStatus As System.Windows.Forms.DataGridViewComboBoxColumn
  Friend WithEvents BindingSourceStatus As System.Windows.Forms.BindingSource
  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MaterialListView))
    Me.BindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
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
    Me.BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
    Me.DataGridView = New System.Windows.Forms.DataGridView()
    Me.ColumnID = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TEXT0DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TEXT1DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TEXT2DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ColumnMaterialType = New System.Windows.Forms.DataGridViewComboBoxColumn()
    Me.BindingSourceMaterialTypes = New System.Windows.Forms.BindingSource(Me.components)
    Me.ColumnSupplier = New System.Windows.Forms.DataGridViewComboBoxColumn()
    Me.BindingSourcSupplier = New System.Windows.Forms.BindingSource(Me.components)
    Me.ColumnDeliveryCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ColumnDeliveryDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ColumnDeliveryQuantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ColumnStatus = New System.Windows.Forms.DataGridViewComboBoxColumn()
    Me.BindingSourceStatus = New System.Windows.Forms.BindingSource(Me.components)
    Me.DataGridViewContextMenu = New SeldaRio.DataGridViewContextMenu()
    Me.DataGridviewGroupExtender = New SeldaRio.Forms.DataGridviewGroupExtender()
    Me.ltName = New SeldaRio.Localization.LocalizedText()
    CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.BindingNavigator.SuspendLayout()
    CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.BindingSourceMaterialTypes, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.BindingSourcSupplier, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.BindingSourceStatus, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'BindingNavigator
    '
    Me.BindingNavigator.AddNewItem = Nothing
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
    'BindingSource
    '
    Me.BindingSource.DataMember = "M_MATERIAL"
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
    'BindingNavigatorAddNewItem
    '
    Me.BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    resources.ApplyResources(Me.BindingNavigatorAddNewItem, "BindingNavigatorAddNewItem")
    Me.BindingNavigatorAddNewItem.Name = "BindingNavigatorAddNewItem"
    '
    'DataGridView
    '
    Me.DataGridView.AllowUserToOrderColumns = True
    Me.DataGridView.AllowUserToResizeRows = False
    Me.DataGridView.AutoGenerateColumns = False
    Me.DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnID, Me.TEXT0DataGridViewTextBoxColumn, Me.TEXT1DataGridViewTextBoxColumn, Me.TEXT2DataGridViewTextBoxColumn, Me.ColumnMaterialType, Me.ColumnSupplier, Me.ColumnDeliveryCode, Me.ColumnDeliveryDate, Me.ColumnDeliveryQuantity, Me.ColumnStatus})
    Me.DataGridView.ContextMenuStrip = Me.DataGridViewContextMenu
    Me.DataGridView.DataSource = Me.BindingSource
    resources.ApplyResources(Me.DataGridView, "DataGridView")
    Me.DataGridView.Name = "DataGridView"
    Me.DataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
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
    'ColumnMaterialType
    '
    Me.ColumnMaterialType.DataPropertyName = "M_MATERIAL_TYPE_NO"
    Me.ColumnMaterialType.DataSource = Me.BindingSourceMaterialTypes
    Me.ColumnMaterialType.DisplayMember = "TEXT_0"
    Me.ColumnMaterialType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
    resources.ApplyResources(Me.ColumnMaterialType, "ColumnMaterialType")
    Me.ColumnMaterialType.Name = "ColumnMaterialType"
    Me.ColumnMaterialType.ReadOnly = True
    Me.ColumnMaterialType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ColumnMaterialType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.ColumnMaterialType.ValueMember = "NO"
    '
    'BindingSourceMaterialTypes
    '
    Me.BindingSourceMaterialTypes.DataMember = "M_MATERIAL_TYPE"
    Me.BindingSourceMaterialTypes.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
    '
    'ColumnSupplier
    '
    Me.ColumnSupplier.DataPropertyName = "M_SUPPLIER_NO"
    Me.ColumnSupplier.DataSource = Me.BindingSourcSupplier
    Me.ColumnSupplier.DisplayMember = "NAME"
    Me.ColumnSupplier.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
    resources.ApplyResources(Me.ColumnSupplier, "ColumnSupplier")
    Me.ColumnSupplier.Name = "ColumnSupplier"
    Me.ColumnSupplier.ReadOnly = True
    Me.ColumnSupplier.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ColumnSupplier.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.ColumnSupplier.ValueMember = "NO"
    '
    'BindingSourcSupplier
    '
    Me.BindingSourcSupplier.DataMember = "M_SUPPLIER"
    Me.BindingSourcSupplier.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
    '
    'ColumnDeliveryCode
    '
    Me.ColumnDeliveryCode.DataPropertyName = "DELIVERY_CODE"
    resources.ApplyResources(Me.ColumnDeliveryCode, "ColumnDeliveryCode")
    Me.ColumnDeliveryCode.Name = "ColumnDeliveryCode"
    '
    'ColumnDeliveryDate
    '
    Me.ColumnDeliveryDate.DataPropertyName = "DELIVERY_DATE"
    resources.ApplyResources(Me.ColumnDeliveryDate, "ColumnDeliveryDate")
    Me.ColumnDeliveryDate.Name = "ColumnDeliveryDate"
    '
    'ColumnDeliveryQuantity
    '
    Me.ColumnDeliveryQuantity.DataPropertyName = "DELIVERY_QUANTITY"
    resources.ApplyResources(Me.ColumnDeliveryQuantity, "ColumnDeliveryQuantity")
    Me.ColumnDeliveryQuantity.Name = "ColumnDeliveryQuantity"
    '
    'ColumnStatus
    '
    Me.ColumnStatus.DataPropertyName = "M_STATUS_NO"
    Me.ColumnStatus.DataSource = Me.BindingSourceStatus
    Me.ColumnStatus.DisplayMember = "TEXT_0"
    Me.ColumnStatus.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
    resources.ApplyResources(Me.ColumnStatus, "ColumnStatus")
    Me.ColumnStatus.Name = "ColumnStatus"
    Me.ColumnStatus.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ColumnStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.ColumnStatus.ValueMember = "NO"
    '
    'BindingSourceStatus
    '
    Me.BindingSourceStatus.DataMember = "M_STATUS"
    Me.BindingSourceStatus.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
    '
    'DataGridViewContextMenu
    '
    Me.DataGridViewContextMenu.Name = "DataGridViewContextMenu"
    resources.ApplyResources(Me.DataGridViewContextMenu, "DataGridViewContextMenu")
    '
    'DataGridviewGroupExtender
    '
    Me.DataGridviewGroupExtender.Columns = CType(resources.GetObject("DataGridviewGroupExtender.Columns"), System.Collections.Generic.List(Of Integer))
    Me.DataGridviewGroupExtender.DataGridView = Me.DataGridView
    '
    'ltName
    '
    resources.ApplyResources(Me.ltName, "ltName")
    '
    'MaterialsView
    '
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.DataGridView)
    Me.Controls.Add(Me.BindingNavigator)
    Me.Name = "MaterialsView"
    CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
    Me.BindingNavigator.ResumeLayout(False)
    Me.BindingNavigator.PerformLayout()
    CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.BindingSourceMaterialTypes, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.BindingSourcSupplier, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.BindingSourceStatus, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
