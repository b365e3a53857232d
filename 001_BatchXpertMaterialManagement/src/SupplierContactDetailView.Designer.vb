Partial Class SupplierContactDetailView

    'required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SupplierContactDetailView))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxRemark = New System.Windows.Forms.TextBox()
        Me.BindingSourceSupplierContact = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxMobile = New System.Windows.Forms.TextBox()
        Me.TextBoxPhone = New System.Windows.Forms.TextBox()
        Me.TextBoxEMail = New System.Windows.Forms.TextBox()
        Me.TextBoxTitle = New System.Windows.Forms.TextBox()
        Me.TextBoxFirstName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxFax = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxLastName = New System.Windows.Forms.TextBox()
        Me.RibbonTab1 = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanel1 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAddContact = New System.Windows.Forms.RibbonButton()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.BindingSourceSupplierContact, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxRemark, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxMobile, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxPhone, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxEMail, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxTitle, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxFirstName, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxFax, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxLastName, 1, 0)
        Me.TableLayoutPanel1.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TableLayoutPanel1.Font = My.MySettings.Default.DetailViewFont
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBoxRemark
        '
        Me.TextBoxRemark.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplierContact, "REMARK", True))
        resources.ApplyResources(Me.TextBoxRemark, "TextBoxRemark")
        Me.TextBoxRemark.Name = "TextBoxRemark"
        '
        'BindingSourceSupplierContact
        '
        Me.BindingSourceSupplierContact.DataMember = "M_SUPPLIER_CONTACT"
        Me.BindingSourceSupplierContact.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBoxMobile
        '
        Me.TextBoxMobile.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplierContact, "MOBILEPHONE", True))
        resources.ApplyResources(Me.TextBoxMobile, "TextBoxMobile")
        Me.TextBoxMobile.Name = "TextBoxMobile"
        '
        'TextBoxPhone
        '
        Me.TextBoxPhone.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplierContact, "TELEPHONE", True))
        resources.ApplyResources(Me.TextBoxPhone, "TextBoxPhone")
        Me.TextBoxPhone.Name = "TextBoxPhone"
        '
        'TextBoxEMail
        '
        Me.TextBoxEMail.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplierContact, "EMAIL", True))
        resources.ApplyResources(Me.TextBoxEMail, "TextBoxEMail")
        Me.TextBoxEMail.Name = "TextBoxEMail"
        '
        'TextBoxTitle
        '
        Me.TextBoxTitle.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplierContact, "TITEL", True))
        resources.ApplyResources(Me.TextBoxTitle, "TextBoxTitle")
        Me.TextBoxTitle.Name = "TextBoxTitle"
        '
        'TextBoxFirstName
        '
        Me.TextBoxFirstName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplierContact, "FIRSTNAME", True))
        resources.ApplyResources(Me.TextBoxFirstName, "TextBoxFirstName")
        Me.TextBoxFirstName.Name = "TextBoxFirstName"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBoxFax
        '
        Me.TextBoxFax.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplierContact, "FAX", True))
        resources.ApplyResources(Me.TextBoxFax, "TextBoxFax")
        Me.TextBoxFax.Name = "TextBoxFax"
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
        'TextBoxLastName
        '
        Me.TextBoxLastName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceSupplierContact, "NAME", True))
        resources.ApplyResources(Me.TextBoxLastName, "TextBoxLastName")
        Me.TextBoxLastName.Name = "TextBoxLastName"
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
        'SupplierContactDetailView
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "SupplierContactDetailView"
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.BindingSourceSupplierContact, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RibbonTab1 As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanel1 As System.Windows.Forms.RibbonPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRemark As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMobile As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPhone As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxEMail As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFirstName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxFax As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLastName As System.Windows.Forms.TextBox
    Friend WithEvents BindingSourceSupplierContact As System.Windows.Forms.BindingSource
    Friend WithEvents RibbonButtonAddContact As System.Windows.Forms.RibbonButton
End Class
