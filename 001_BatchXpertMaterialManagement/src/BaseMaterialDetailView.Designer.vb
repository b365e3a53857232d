Partial Class BaseMaterialDetailView
    Inherits DetailViewBase

    'Wird vom Komponenten-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BaseMaterialDetailView))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxRemark = New System.Windows.Forms.TextBox()
        Me.MMATERIALBASICBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TextBoxText_2 = New System.Windows.Forms.TextBox()
        Me.TextBoxText_1 = New System.Windows.Forms.TextBox()
        Me.LabelName0 = New System.Windows.Forms.Label()
        Me.LabelName1 = New System.Windows.Forms.Label()
        Me.LabelName2 = New System.Windows.Forms.Label()
        Me.TextBoxText_0 = New System.Windows.Forms.TextBox()
        Me.RibbonTab1 = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanel1 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAddContact = New System.Windows.Forms.RibbonButton()
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TabPageDetail = New System.Windows.Forms.TabPage()
        Me.TabPageMaterialType = New System.Windows.Forms.TabPage()
        Me.MaterialTypesView = New BatchXpert_Material_Management.MaterialTypeListView()
        Me.TabPageMaterials = New System.Windows.Forms.TabPage()
        Me.MaterialsView = New BatchXpert_Material_Management.MaterialListView()
        Me.ltName = New SeldaRio.Localization.LocalizedText()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.MMATERIALBASICBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlMain.SuspendLayout()
        Me.TabPageDetail.SuspendLayout()
        Me.TabPageMaterialType.SuspendLayout()
        Me.TabPageMaterials.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxRemark, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName0, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_0, 1, 0)
        Me.TableLayoutPanel1.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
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
        Me.TextBoxRemark.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALBASICBindingSource, "REMARK", True))
        resources.ApplyResources(Me.TextBoxRemark, "TextBoxRemark")
        Me.TextBoxRemark.Name = "TextBoxRemark"
        '
        'MMATERIALBASICBindingSource
        '
        Me.MMATERIALBASICBindingSource.DataMember = "M_MATERIAL_BASIC"
        Me.MMATERIALBASICBindingSource.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'TextBoxText_2
        '
        Me.TextBoxText_2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALBASICBindingSource, "TEXT_2", True))
        resources.ApplyResources(Me.TextBoxText_2, "TextBoxText_2")
        Me.TextBoxText_2.Name = "TextBoxText_2"
        '
        'TextBoxText_1
        '
        Me.TextBoxText_1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALBASICBindingSource, "TEXT_1", True))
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
        'TextBoxText_0
        '
        Me.TextBoxText_0.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.MMATERIALBASICBindingSource, "TEXT_0", True))
        resources.ApplyResources(Me.TextBoxText_0, "TextBoxText_0")
        Me.TextBoxText_0.Name = "TextBoxText_0"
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
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.TabPageDetail)
        Me.TabControlMain.Controls.Add(Me.TabPageMaterialType)
        Me.TabControlMain.Controls.Add(Me.TabPageMaterials)
        resources.ApplyResources(Me.TabControlMain, "TabControlMain")
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        '
        'TabPageDetail
        '
        Me.TabPageDetail.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.TabPageDetail, "TabPageDetail")
        Me.TabPageDetail.Name = "TabPageDetail"
        Me.TabPageDetail.UseVisualStyleBackColor = True
        '
        'TabPageMaterialType
        '
        Me.TabPageMaterialType.Controls.Add(Me.MaterialTypesView)
        resources.ApplyResources(Me.TabPageMaterialType, "TabPageMaterialType")
        Me.TabPageMaterialType.Name = "TabPageMaterialType"
        Me.TabPageMaterialType.UseVisualStyleBackColor = True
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
        'ltName
        '
        resources.ApplyResources(Me.ltName, "ltName")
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
        Me.PictureBox1.TabStop = False
        '
        'BaseMaterialDetailView
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TabControlMain)
        Me.Controls.Add(Me.Label2)
        Me.Name = "BaseMaterialDetailView"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.MMATERIALBASICBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPageDetail.ResumeLayout(False)
        Me.TabPageMaterialType.ResumeLayout(False)
        Me.TabPageMaterials.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RibbonTab1 As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanel1 As System.Windows.Forms.RibbonPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TextBoxText_2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxText_1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelName0 As System.Windows.Forms.Label
    Friend WithEvents LabelName1 As System.Windows.Forms.Label
    Friend WithEvents LabelName2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxText_0 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRemark As System.Windows.Forms.TextBox
    Friend WithEvents TabControlMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDetail As System.Windows.Forms.TabPage
    Friend WithEvents TabPageMaterialType As System.Windows.Forms.TabPage
    Friend WithEvents TabPageMaterials As System.Windows.Forms.TabPage
    Friend WithEvents MMATERIALBASICBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ltName As SeldaRio.Localization.LocalizedText
    Friend WithEvents MaterialTypesView As BatchXpert_Material_Management.MaterialTypeListView
    Friend WithEvents MaterialsView As BatchXpert_Material_Management.MaterialListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents RibbonButtonAddContact As System.Windows.Forms.RibbonButton
End Class
