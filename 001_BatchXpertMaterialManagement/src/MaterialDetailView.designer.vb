<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaterialDetailView
    Inherits DetailViewBase

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBoxDeliveryCode As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxText_2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxText_1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelName0 As System.Windows.Forms.Label
    Friend WithEvents LabelName1 As System.Windows.Forms.Label
    Friend WithEvents LabelName2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxText_0 As System.Windows.Forms.TextBox
    Friend WithEvents ltName As SeldaRio.Localization.LocalizedText
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerDeliveryDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents ComboBoxMaterialType As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSupplier As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxStatus As System.Windows.Forms.ComboBox
    Friend WithEvents BindingSourceMaterial As System.Windows.Forms.BindingSource
    Friend WithEvents BindingSourceMaterialType As System.Windows.Forms.BindingSource
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TextBoxDeliveryQuantity As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxUoM As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerExpirationDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRemark As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxID2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxID1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MaterialDetailView))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TextBoxText_0 = New System.Windows.Forms.TextBox()
        Me.BindingSourceMaterial = New System.Windows.Forms.BindingSource(Me.components)
        Me.TextBoxText_1 = New System.Windows.Forms.TextBox()
        Me.TextBoxText_2 = New System.Windows.Forms.TextBox()
        Me.TextBoxDeliveryCode = New System.Windows.Forms.TextBox()
        Me.DateTimePickerDeliveryDate = New System.Windows.Forms.DateTimePicker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextBoxDeliveryQuantity = New System.Windows.Forms.TextBox()
        Me.TextBoxUoM = New System.Windows.Forms.TextBox()
        Me.BindingSourceMaterialType = New System.Windows.Forms.BindingSource(Me.components)
        Me.ComboBoxStatus = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSupplier = New System.Windows.Forms.ComboBox()
        Me.ComboBoxMaterialType = New System.Windows.Forms.ComboBox()
        Me.DateTimePickerExpirationDate = New System.Windows.Forms.DateTimePicker()
        Me.TextBoxID1 = New System.Windows.Forms.TextBox()
        Me.TextBoxID2 = New System.Windows.Forms.TextBox()
        Me.TextBoxRemark = New System.Windows.Forms.TextBox()
        Me.LabelName0 = New System.Windows.Forms.Label()
        Me.LabelName1 = New System.Windows.Forms.Label()
        Me.LabelName2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ltName = New SeldaRio.Localization.LocalizedText()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.BindingSourceMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.BindingSourceMaterialType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_0, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxText_2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxDeliveryCode, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.DateTimePickerDeliveryDate, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxStatus, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxSupplier, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxMaterialType, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.DateTimePickerExpirationDate, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxID1, 1, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxID2, 1, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxRemark, 1, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName0, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 12)
        Me.TableLayoutPanel1.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TableLayoutPanel1.Font = My.MySettings.Default.DetailViewFont
        Me.TableLayoutPanel1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'TextBoxText_0
        '
        Me.TextBoxText_0.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterial, "TEXT_0", True))
        resources.ApplyResources(Me.TextBoxText_0, "TextBoxText_0")
        Me.TextBoxText_0.Name = "TextBoxText_0"
        '
        'BindingSourceMaterial
        '
        Me.BindingSourceMaterial.DataMember = "M_MATERIAL"
        Me.BindingSourceMaterial.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'TextBoxText_1
        '
        Me.TextBoxText_1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterial, "TEXT_1", True))
        resources.ApplyResources(Me.TextBoxText_1, "TextBoxText_1")
        Me.TextBoxText_1.Name = "TextBoxText_1"
        '
        'TextBoxText_2
        '
        Me.TextBoxText_2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterial, "TEXT_2", True))
        resources.ApplyResources(Me.TextBoxText_2, "TextBoxText_2")
        Me.TextBoxText_2.Name = "TextBoxText_2"
        '
        'TextBoxDeliveryCode
        '
        Me.TextBoxDeliveryCode.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterial, "DELIVERY_CODE", True))
        resources.ApplyResources(Me.TextBoxDeliveryCode, "TextBoxDeliveryCode")
        Me.TextBoxDeliveryCode.Name = "TextBoxDeliveryCode"
        '
        'DateTimePickerDeliveryDate
        '
        resources.ApplyResources(Me.DateTimePickerDeliveryDate, "DateTimePickerDeliveryDate")
        Me.DateTimePickerDeliveryDate.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSourceMaterial, "DELIVERY_DATE", True))
        Me.DateTimePickerDeliveryDate.Name = "DateTimePickerDeliveryDate"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TextBoxDeliveryQuantity)
        Me.Panel1.Controls.Add(Me.TextBoxUoM)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'TextBoxDeliveryQuantity
        '
        Me.TextBoxDeliveryQuantity.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterial, "DELIVERY_QUANTITY", True))
        resources.ApplyResources(Me.TextBoxDeliveryQuantity, "TextBoxDeliveryQuantity")
        Me.TextBoxDeliveryQuantity.Name = "TextBoxDeliveryQuantity"
        '
        'TextBoxUoM
        '
        Me.TextBoxUoM.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterialType, "ENG_UNIT", True))
        resources.ApplyResources(Me.TextBoxUoM, "TextBoxUoM")
        Me.TextBoxUoM.Name = "TextBoxUoM"
        Me.TextBoxUoM.ReadOnly = True
        '
        'BindingSourceMaterialType
        '
        Me.BindingSourceMaterialType.DataMember = "M_MATERIAL_TYPE"
        Me.BindingSourceMaterialType.DataSource = GetType(SeldaRio.BatchXpert.MaterialDataSet)
        '
        'ComboBoxStatus
        '
        resources.ApplyResources(Me.ComboBoxStatus, "ComboBoxStatus")
        Me.ComboBoxStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStatus.FormattingEnabled = True
        Me.ComboBoxStatus.Name = "ComboBoxStatus"
        '
        'ComboBoxSupplier
        '
        resources.ApplyResources(Me.ComboBoxSupplier, "ComboBoxSupplier")
        Me.ComboBoxSupplier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSupplier.FormattingEnabled = True
        Me.ComboBoxSupplier.Name = "ComboBoxSupplier"
        '
        'ComboBoxMaterialType
        '
        resources.ApplyResources(Me.ComboBoxMaterialType, "ComboBoxMaterialType")
        Me.ComboBoxMaterialType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxMaterialType.FormattingEnabled = True
        Me.ComboBoxMaterialType.Name = "ComboBoxMaterialType"
        '
        'DateTimePickerExpirationDate
        '
        resources.ApplyResources(Me.DateTimePickerExpirationDate, "DateTimePickerExpirationDate")
        Me.DateTimePickerExpirationDate.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSourceMaterial, "EXPIRATION_DATE", True))
        Me.DateTimePickerExpirationDate.Name = "DateTimePickerExpirationDate"
        '
        'TextBoxID1
        '
        Me.TextBoxID1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterial, "CUSTOM_ID1", True))
        resources.ApplyResources(Me.TextBoxID1, "TextBoxID1")
        Me.TextBoxID1.Name = "TextBoxID1"
        '
        'TextBoxID2
        '
        Me.TextBoxID2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterial, "CUSTOM_ID2", True))
        resources.ApplyResources(Me.TextBoxID2, "TextBoxID2")
        Me.TextBoxID2.Name = "TextBoxID2"
        '
        'TextBoxRemark
        '
        Me.TextBoxRemark.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceMaterial, "REMARK", True))
        resources.ApplyResources(Me.TextBoxRemark, "TextBoxRemark")
        Me.TextBoxRemark.Name = "TextBoxRemark"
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
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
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
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'ltName
        '
        resources.ApplyResources(Me.ltName, "ltName")
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'MaterialDetailView
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label10)
        Me.Name = "MaterialDetailView"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.BindingSourceMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.BindingSourceMaterialType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
