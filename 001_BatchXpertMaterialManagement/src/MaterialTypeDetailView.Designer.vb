<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaterialTypeDetailView
    Inherits DetailViewBase


    'Erforderlich für den Windows Form-Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RibbonTab1 As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanel1 As System.Windows.Forms.RibbonPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TextBoxEngineeringUnit As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxText_2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxText_1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelName0 As System.Windows.Forms.Label
    Friend WithEvents LabelName1 As System.Windows.Forms.Label
    Friend WithEvents LabelName2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxText_0 As System.Windows.Forms.TextBox
    Friend WithEvents ltName As SeldaRio.Localization.LocalizedText
    Friend WithEvents ComboBoxBaseMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRemark As System.Windows.Forms.TextBox
    Friend WithEvents TabControlMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDetail As System.Windows.Forms.TabPage
    Friend WithEvents TabPageMaterial As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MaterialsView1 As BatchXpert_Material_Management.MaterialListView
    Friend WithEvents MMATERIALTYPEBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents MMATERIALBASICBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents RibbonButtonAddContact As System.Windows.Forms.RibbonButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MaterialTypeDetailView))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxRemark = New System.Windows.Forms.TextBox()
        Me.MMATERIALTYPEBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TextBoxEngineeringUnit = New System.Windows.Forms.TextBox()
        Me.TextBoxText_2 = New System.Windows.Forms.TextBox()
        Me.TextBoxText_1 = New System.Windows.Forms.TextBox()
        Me.LabelName0 = New System.Windows.Forms.Label()
        Me.LabelName1 = New System.Windows.Forms.Label()
        Me.LabelName2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBoxText_0 = New System.Windows.Forms.TextBox()
        Me.ComboBoxBaseMaterial = New System.Windows.Forms.ComboBox()
        Me.MMATERIALBASICBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.RibbonTab1 = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanel1 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAddContact = New System.Windows.Forms.RibbonButton()
        Me.ltName = New SeldaRio.Localization.LocalizedText()
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TabPageDetail = New System.Windows.Forms.TabPage()
        Me.TabPageMaterial = New System.Windows.Forms.TabPage()
        Me.MaterialsView1 = New BatchXpert_Material_Management.MaterialListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.MMATERIALTYPEBindingSource,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.MMATERIALBASICBindingSource,System.ComponentModel.ISupportInitialize).BeginInit
        Me.TabControlMain.SuspendLayout
        Me.TabPageDetail.SuspendLayout
        Me.TabPageMaterial.SuspendLayout
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxRemark, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxEngineeringUnit, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName0, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_0, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxBaseMaterial, 1, 4)
        Me.TableLayoutPanel1.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "DetailViewFont", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TableLayoutPanel1.Font = My.MySettings.Default.DetailViewFont
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBoxRemark
        '
        Me.TextBoxRemark.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALTYPEBindingSource, "REMARK", true))
        resources.ApplyResources(Me.TextBoxRemark, "TextBoxRemark")
        Me.TextBoxRemark.Name = "TextBoxRemark"
        '
        'MMATERIALTYPEBindingSource
        '
        Me.MMATERIALTYPEBindingSource.DataMember = "M_MATERIAL_TYPE"
        Me.MMATERIALTYPEBindingSource.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'TextBoxEngineeringUnit
        '
        Me.TextBoxEngineeringUnit.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALTYPEBindingSource, "ENG_UNIT", true))
        resources.ApplyResources(Me.TextBoxEngineeringUnit, "TextBoxEngineeringUnit")
        Me.TextBoxEngineeringUnit.Name = "TextBoxEngineeringUnit"
        '
        'TextBoxText_2
        '
        Me.TextBoxText_2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALTYPEBindingSource, "TEXT_2", true))
        resources.ApplyResources(Me.TextBoxText_2, "TextBoxText_2")
        Me.TextBoxText_2.Name = "TextBoxText_2"
        '
        'TextBoxText_1
        '
        Me.TextBoxText_1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALTYPEBindingSource, "TEXT_1", true))
        resources.ApplyResources(Me.TextBoxText_1, "TextBoxText_1")
        Me.TextBoxText_1.Name = "TextBoxText_1"
        '
        'LabelName0
        '
        resources.ApplyResources(Me.LabelName0, "LabelName0")
        Me.LabelName0.Name = "LabelName0"
        '
        'LabelName1
        '
        resources.ApplyResources(Me.LabelName1, "LabelName1")
        Me.LabelName1.Name = "LabelName1"
        '
        'LabelName2
        '
        resources.ApplyResources(Me.LabelName2, "LabelName2")
        Me.LabelName2.Name = "LabelName2"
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
        'TextBoxText_0
        '
        Me.TextBoxText_0.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALTYPEBindingSource, "TEXT_0", true))
        resources.ApplyResources(Me.TextBoxText_0, "TextBoxText_0")
        Me.TextBoxText_0.Name = "TextBoxText_0"
        '
        'ComboBoxBaseMaterial
        '
        Me.ComboBoxBaseMaterial.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.MMATERIALTYPEBindingSource, "M_MATERIAL_BASIC_NO", true))
        Me.ComboBoxBaseMaterial.DataSource = Me.MMATERIALBASICBindingSource
        Me.ComboBoxBaseMaterial.DisplayMember = "TEXT_0"
        resources.ApplyResources(Me.ComboBoxBaseMaterial, "ComboBoxBaseMaterial")
        Me.ComboBoxBaseMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBaseMaterial.FormattingEnabled = true
        Me.ComboBoxBaseMaterial.Name = "ComboBoxBaseMaterial"
        Me.ComboBoxBaseMaterial.ValueMember = "NO"
        '
        'MMATERIALBASICBindingSource
        '
        Me.MMATERIALBASICBindingSource.DataMember = "M_MATERIAL_BASIC"
        Me.MMATERIALBASICBindingSource.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Panels.Add(Me.RibbonPanel1)
        resources.ApplyResources(Me.RibbonTab1, "RibbonTab1")
        '
        'RibbonPanel1
        '
        Me.RibbonPanel1.ButtonMoreEnabled = false
        Me.RibbonPanel1.ButtonMoreVisible = false
        Me.RibbonPanel1.Items.Add(Me.RibbonButtonAddContact)
        resources.ApplyResources(Me.RibbonPanel1, "RibbonPanel1")
        '
        'RibbonButtonAddContact
        '
        Me.RibbonButtonAddContact.Image = CType(resources.GetObject("RibbonButtonAddContact.Image"),System.Drawing.Image)
        Me.RibbonButtonAddContact.SmallImage = CType(resources.GetObject("RibbonButtonAddContact.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonAddContact, "RibbonButtonAddContact")
        '
        'ltName
        '
        resources.ApplyResources(Me.ltName, "ltName")
        '
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.TabPageDetail)
        Me.TabControlMain.Controls.Add(Me.TabPageMaterial)
        resources.ApplyResources(Me.TabControlMain, "TabControlMain")
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        '
        'TabPageDetail
        '
        Me.TabPageDetail.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.TabPageDetail, "TabPageDetail")
        Me.TabPageDetail.Name = "TabPageDetail"
        Me.TabPageDetail.UseVisualStyleBackColor = true
        '
        'TabPageMaterial
        '
        Me.TabPageMaterial.Controls.Add(Me.MaterialsView1)
        resources.ApplyResources(Me.TabPageMaterial, "TabPageMaterial")
        Me.TabPageMaterial.Name = "TabPageMaterial"
        Me.TabPageMaterial.UseVisualStyleBackColor = true
        '
        'MaterialsView1
        '
        resources.ApplyResources(Me.MaterialsView1, "MaterialsView1")
        Me.MaterialsView1.Name = "MaterialsView1"
        Me.MaterialsView1.TypedViewModel = Nothing
        Me.MaterialsView1.ViewModel = Nothing
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = false
        '
        'MaterialTypeDetailView
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TabControlMain)
        Me.Controls.Add(Me.Label2)
        Me.Name = "MaterialTypeDetailView"
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.TableLayoutPanel1.PerformLayout
        CType(Me.MMATERIALTYPEBindingSource,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.MMATERIALBASICBindingSource,System.ComponentModel.ISupportInitialize).EndInit
        Me.TabControlMain.ResumeLayout(false)
        Me.TabPageDetail.ResumeLayout(false)
        Me.TabPageMaterial.ResumeLayout(false)
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

End Class
