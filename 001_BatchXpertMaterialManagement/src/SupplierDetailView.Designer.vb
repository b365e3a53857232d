<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SupplierDetailView
  Inherits DetailViewBase

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SupplierDetailView))
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.TextBoxCountry = New System.Windows.Forms.TextBox()
    Me.BindingSourceSupplier = New System.Windows.Forms.BindingSource(Me.components)
    Me.TextBoxState = New System.Windows.Forms.TextBox()
    Me.TextBoxCity = New System.Windows.Forms.TextBox()
    Me.TextBoxPostCode = New System.Windows.Forms.TextBox()
    Me.TextBoxStreet = New System.Windows.Forms.TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.TextBoxName = New System.Windows.Forms.TextBox()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.DataGridViewContacts = New System.Windows.Forms.DataGridView()
    Me.IDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FIRSTNAMEDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NAMEDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.EMAILDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TELEPHONEDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.MOBILEPHONEDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FAXDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TITELDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.REMARKDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DataGridViewContextMenu = New SeldaRio.DataGridViewContextMenu()
    Me.BindingSourceContacts = New System.Windows.Forms.BindingSource(Me.components)
    Me.BindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
    Me.BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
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
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.RibbonTab1 = New System.Windows.Forms.RibbonTab()
    Me.RibbonPanel1 = New System.Windows.Forms.RibbonPanel()
    Me.RibbonButtonAddContact = New System.Windows.Forms.RibbonButton()
    Me.TableLayoutPanel1.SuspendLayout()
    CType(Me.BindingSourceSupplier, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox1.SuspendLayout()
    CType(Me.DataGridViewContacts, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.BindingSourceContacts, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.BindingNavigator.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.SuspendLayout()
    '
    'TableLayoutPanel1
    '
    resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
    Me.TableLayoutPanel1.Controls.Add(Me.TextBoxCountry, 1, 5)
    Me.TableLayoutPanel1.Controls.Add(Me.TextBoxState, 1, 4)
    Me.TableLayoutPanel1.Controls.Add(Me.TextBoxCity, 1, 3)
    Me.TableLayoutPanel1.Controls.Add(Me.TextBoxPostCode, 1, 2)
    Me.TableLayoutPanel1.Controls.Add(Me.TextBoxStreet, 1, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 2)
    Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 3)
    Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 4)
    Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 5)
    Me.TableLayoutPanel1.Controls.Add(Me.TextBoxName, 1, 0)
    Me.TableLayoutPanel1.DataBindings.Add(New System.Windows.Forms.Binding("Font", Global.BatchXpert_Material_Management.My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    Me.TableLayoutPanel1.Font = Global.BatchXpert_Material_Management.My.MySettings.Default.DetailViewFont
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    '
    'TextBoxCountry
    '
    Me.TextBoxCountry.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplier, "COUNTRY", True))
    resources.ApplyResources(Me.TextBoxCountry, "TextBoxCountry")
    Me.TextBoxCountry.Name = "TextBoxCountry"
    '
    'BindingSourceSupplier
    '
    Me.BindingSourceSupplier.DataMember = "M_SUPPLIER"
    Me.BindingSourceSupplier.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
    '
    'TextBoxState
    '
    Me.TextBoxState.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplier, "STATE", True))
    resources.ApplyResources(Me.TextBoxState, "TextBoxState")
    Me.TextBoxState.Name = "TextBoxState"
    '
    'TextBoxCity
    '
    Me.TextBoxCity.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplier, "CITY", True))
    resources.ApplyResources(Me.TextBoxCity, "TextBoxCity")
    Me.TextBoxCity.Name = "TextBoxCity"
    '
    'TextBoxPostCode
    '
    Me.TextBoxPostCode.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplier, "ZIPCODE", True))
    resources.ApplyResources(Me.TextBoxPostCode, "TextBoxPostCode")
    Me.TextBoxPostCode.Name = "TextBoxPostCode"
    '
    'TextBoxStreet
    '
    Me.TextBoxStreet.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplier, "STREET", True))
    resources.ApplyResources(Me.TextBoxStreet, "TextBoxStreet")
    Me.TextBoxStreet.Name = "TextBoxStreet"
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
    'Label8
    '
    resources.ApplyResources(Me.Label8, "Label8")
    Me.Label8.Name = "Label8"
    '
    'Label7
    '
    resources.ApplyResources(Me.Label7, "Label7")
    Me.Label7.Name = "Label7"
    '
    'TextBoxName
    '
    Me.TextBoxName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplier, "NAME", True))
    resources.ApplyResources(Me.TextBoxName, "TextBoxName")
    Me.TextBoxName.Name = "TextBoxName"
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.DataGridViewContacts)
    Me.GroupBox1.Controls.Add(Me.BindingNavigator)
    Me.GroupBox1.DataBindings.Add(New System.Windows.Forms.Binding("Font", Global.BatchXpert_Material_Management.My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    resources.ApplyResources(Me.GroupBox1, "GroupBox1")
    Me.GroupBox1.Font = Global.BatchXpert_Material_Management.My.MySettings.Default.DetailViewFont
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.TabStop = False
    '
    'DataGridViewContacts
    '
    Me.DataGridViewContacts.AllowUserToResizeRows = False
    Me.DataGridViewContacts.AutoGenerateColumns = False
    Me.DataGridViewContacts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.DataGridViewContacts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IDDataGridViewTextBoxColumn, Me.FIRSTNAMEDataGridViewTextBoxColumn, Me.NAMEDataGridViewTextBoxColumn, Me.EMAILDataGridViewTextBoxColumn, Me.TELEPHONEDataGridViewTextBoxColumn, Me.MOBILEPHONEDataGridViewTextBoxColumn, Me.FAXDataGridViewTextBoxColumn, Me.TITELDataGridViewTextBoxColumn, Me.REMARKDataGridViewTextBoxColumn})
    Me.DataGridViewContacts.ContextMenuStrip = Me.DataGridViewContextMenu
    Me.DataGridViewContacts.DataSource = Me.BindingSourceContacts
    resources.ApplyResources(Me.DataGridViewContacts, "DataGridViewContacts")
    Me.DataGridViewContacts.Name = "DataGridViewContacts"
    Me.DataGridViewContacts.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
    '
    'IDDataGridViewTextBoxColumn
    '
    Me.IDDataGridViewTextBoxColumn.DataPropertyName = "ID"
    resources.ApplyResources(Me.IDDataGridViewTextBoxColumn, "IDDataGridViewTextBoxColumn")
    Me.IDDataGridViewTextBoxColumn.Name = "IDDataGridViewTextBoxColumn"
    '
    'FIRSTNAMEDataGridViewTextBoxColumn
    '
    Me.FIRSTNAMEDataGridViewTextBoxColumn.DataPropertyName = "FIRSTNAME"
    resources.ApplyResources(Me.FIRSTNAMEDataGridViewTextBoxColumn, "FIRSTNAMEDataGridViewTextBoxColumn")
    Me.FIRSTNAMEDataGridViewTextBoxColumn.Name = "FIRSTNAMEDataGridViewTextBoxColumn"
    '
    'NAMEDataGridViewTextBoxColumn
    '
    Me.NAMEDataGridViewTextBoxColumn.DataPropertyName = "NAME"
    resources.ApplyResources(Me.NAMEDataGridViewTextBoxColumn, "NAMEDataGridViewTextBoxColumn")
    Me.NAMEDataGridViewTextBoxColumn.Name = "NAMEDataGridViewTextBoxColumn"
    '
    'EMAILDataGridViewTextBoxColumn
    '
    Me.EMAILDataGridViewTextBoxColumn.DataPropertyName = "EMAIL"
    resources.ApplyResources(Me.EMAILDataGridViewTextBoxColumn, "EMAILDataGridViewTextBoxColumn")
    Me.EMAILDataGridViewTextBoxColumn.Name = "EMAILDataGridViewTextBoxColumn"
    '
    'TELEPHONEDataGridViewTextBoxColumn
    '
    Me.TELEPHONEDataGridViewTextBoxColumn.DataPropertyName = "TELEPHONE"
    resources.ApplyResources(Me.TELEPHONEDataGridViewTextBoxColumn, "TELEPHONEDataGridViewTextBoxColumn")
    Me.TELEPHONEDataGridViewTextBoxColumn.Name = "TELEPHONEDataGridViewTextBoxColumn"
    '
    'MOBILEPHONEDataGridViewTextBoxColumn
    '
    Me.MOBILEPHONEDataGridViewTextBoxColumn.DataPropertyName = "MOBILEPHONE"
    resources.ApplyResources(Me.MOBILEPHONEDataGridViewTextBoxColumn, "MOBILEPHONEDataGridViewTextBoxColumn")
    Me.MOBILEPHONEDataGridViewTextBoxColumn.Name = "MOBILEPHONEDataGridViewTextBoxColumn"
    '
    'FAXDataGridViewTextBoxColumn
    '
    Me.FAXDataGridViewTextBoxColumn.DataPropertyName = "FAX"
    resources.ApplyResources(Me.FAXDataGridViewTextBoxColumn, "FAXDataGridViewTextBoxColumn")
    Me.FAXDataGridViewTextBoxColumn.Name = "FAXDataGridViewTextBoxColumn"
    '
    'TITELDataGridViewTextBoxColumn
    '
    Me.TITELDataGridViewTextBoxColumn.DataPropertyName = "TITEL"
    resources.ApplyResources(Me.TITELDataGridViewTextBoxColumn, "TITELDataGridViewTextBoxColumn")
    Me.TITELDataGridViewTextBoxColumn.Name = "TITELDataGridViewTextBoxColumn"
    '
    'REMARKDataGridViewTextBoxColumn
    '
    Me.REMARKDataGridViewTextBoxColumn.DataPropertyName = "REMARK"
    resources.ApplyResources(Me.REMARKDataGridViewTextBoxColumn, "REMARKDataGridViewTextBoxColumn")
    Me.REMARKDataGridViewTextBoxColumn.Name = "REMARKDataGridViewTextBoxColumn"
    '
    'DataGridViewContextMenu
    '
    Me.DataGridViewContextMenu.Name = "DataGridViewContextMenu"
    resources.ApplyResources(Me.DataGridViewContextMenu, "DataGridViewContextMenu")
    '
    'BindingSourceContacts
    '
    Me.BindingSourceContacts.DataMember = "M_SUPPLIER_CONTACT"
    Me.BindingSourceContacts.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
    '
    'BindingNavigator
    '
    Me.BindingNavigator.AddNewItem = Me.BindingNavigatorAddNewItem
    Me.BindingNavigator.BindingSource = Me.BindingSourceContacts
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
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.TableLayoutPanel1)
    resources.ApplyResources(Me.GroupBox2, "GroupBox2")
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.TabStop = False
    '
    'RibbonTab1
    '
    Me.RibbonTab1.Panels.Add(Me.RibbonPanel1)
    resources.ApplyResources(Me.RibbonTab1, "RibbonTab1")
    '
    'RibbonPanel1
    '
    Me.RibbonPanel1.ButtonMoreEnabled = False
    Me.RibbonPanel1.ButtonMoreVisible = False
    Me.RibbonPanel1.Items.Add(Me.RibbonButtonAddContact)
    resources.ApplyResources(Me.RibbonPanel1, "RibbonPanel1")
    '
    'RibbonButtonAddContact
    '
    Me.RibbonButtonAddContact.Image = CType(resources.GetObject("RibbonButtonAddContact.Image"), System.Drawing.Image)
    Me.RibbonButtonAddContact.SmallImage = CType(resources.GetObject("RibbonButtonAddContact.SmallImage"), System.Drawing.Image)
    resources.ApplyResources(Me.RibbonButtonAddContact, "RibbonButtonAddContact")
    '
    'SupplierDetailView
    '
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.GroupBox2)
    Me.Name = "SupplierDetailView"
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel1.PerformLayout()
    CType(Me.BindingSourceSupplier, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    CType(Me.DataGridViewContacts, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.BindingSourceContacts, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
    Me.BindingNavigator.ResumeLayout(False)
    Me.BindingNavigator.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents TextBoxCountry As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxState As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxCity As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxPostCode As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxStreet As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents DataGridViewContacts As System.Windows.Forms.DataGridView
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents BindingSourceContacts As System.Windows.Forms.BindingSource
  Friend WithEvents BindingNavigator As System.Windows.Forms.BindingNavigator
  Friend WithEvents BindingNavigatorAddNewItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
  Friend WithEvents BindingNavigatorDeleteItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
  Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents RibbonTab1 As System.Windows.Forms.RibbonTab
  Friend WithEvents RibbonPanel1 As System.Windows.Forms.RibbonPanel
  Friend WithEvents DataGridViewContextMenu As SeldaRio.DataGridViewContextMenu
  Friend WithEvents BindingSourceSupplier As System.Windows.Forms.BindingSource
  Friend WithEvents IDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FIRSTNAMEDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents NAMEDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents EMAILDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents TELEPHONEDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents MOBILEPHONEDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FAXDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents TITELDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents REMARKDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents RibbonButtonAddContact As System.Windows.Forms.RibbonButton
End Class
