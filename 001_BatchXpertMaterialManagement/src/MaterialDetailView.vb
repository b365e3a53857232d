' Shows one material record in a form that can be edited and printed. The constructor that takes a
' view model binds the form to the model's row and fills three lookup combo boxes. It ties each
' input's ReadOnly or Enabled state to the view model. The name labels are rebuilt from the
' configured system languages at construction and again on every UI culture change, and that
' subscription is dropped when the form is disposed.
Imports System.Drawing.Printing
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Forms.Printing
Imports SeldaRio.BatchXpert.Utils
Imports System.Globalization
Imports SeldaRio.BatchXpert
Imports SeldaRio.Localization

Public Class MaterialDetailView
    Implements IPrintable

    Public ReadOnly Property TypedViewModel As MaterialVM
        Get
            ' CType throws InvalidCastException when the base ViewModel is not a MaterialVM.
            Return CType(ViewModel, MaterialVM)
        End Get
    End Property

    ''' <summary>
    ''' This constructor sets only the name labels; no data source or binding is attached.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        RefreshNameTexts()
    End Sub

    Public Sub New(ViewModel As MaterialVM)
        MyBase.New(ViewModel)
        InitializeComponent()
        RefreshNameTexts()

        BindingSourceMaterial.DataSource = ViewModel.TypedModel
        BindingSourceMaterialType.DataSource = ViewModel.TypedModel.M_MATERIAL_TYPERow

        ' The status list comes from the enum rather than a table, and SelectedValue is bound to
        ' M_STATUS_NO, so the stored integer selects the matching enum name.
        ComboBoxStatus.DataSource = GetStatusTable()
        ComboBoxStatus.DisplayMember = "Name"
        ComboBoxStatus.ValueMember = "No"
        ComboBoxStatus.DataBindings.Add(New Binding("SelectedValue", ViewModel.Model, "M_STATUS_NO"))

        ComboBoxSupplier.DataSource = ViewModel.MaterialConfig.DataSet.M_SUPPLIER
        ComboBoxSupplier.DisplayMember = "Name"
        ComboBoxSupplier.ValueMember = "No"
        ComboBoxSupplier.DataBindings.Add(New Binding("SelectedValue", ViewModel.Model, "M_SUPPLIER_NO"))

        ComboBoxMaterialType.DataSource = ViewModel.MaterialConfig.DataSet.M_MATERIAL_TYPE
        ' The display column follows the configured language, so a LanguageID that converts to 2
        ' shows column TEXT_2.
        ComboBoxMaterialType.DisplayMember = "TEXT_" & CInt(TypedViewModel.MaterialConfig.LanguageID).ToString()
        ComboBoxMaterialType.ValueMember = "No"
        ComboBoxMaterialType.DataBindings.Add(New Binding("SelectedValue", ViewModel.Model, "M_MATERIAL_TYPE_NO"))

        ' Text boxes follow the view model's ReadOnly flag, so they stay selectable while locked.
        Me.TextBoxText_0.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        Me.TextBoxText_1.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        Me.TextBoxText_2.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        Me.TextBoxRemark.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        Me.TextBoxID1.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        Me.TextBoxID2.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        Me.TextBoxDeliveryCode.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        ' Date pickers and combo boxes have no ReadOnly property, so they are locked through
        ' Enabled instead.
        Me.DateTimePickerDeliveryDate.DataBindings.Add(New Binding("Enabled", ViewModel, "Enabled"))
        Me.DateTimePickerExpirationDate.DataBindings.Add(New Binding("Enabled", ViewModel, "Enabled"))
        Me.TextBoxDeliveryQuantity.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        Me.ComboBoxStatus.DataBindings.Add(New Binding("Enabled", ViewModel, "Enabled"))
        Me.ComboBoxSupplier.DataBindings.Add(New Binding("Enabled", ViewModel, "Enabled"))
        Me.ComboBoxMaterialType.DataBindings.Add(New Binding("Enabled", ViewModel, "Enabled"))

        AddHandler UICultureChanger.UICultureChanged, AddressOf LanguageChanged
        ' Unsubscribing on dispose keeps a closed form from still handling culture changes.
        AddHandler Disposed, Sub() RemoveHandler UICultureChanger.UICultureChanged, AddressOf LanguageChanged

        ' Reading fields of a deleted DataRow throws DeletedRowInaccessibleException, so the texts
        ' are copied only for rows that are not deleted.
        If ViewModel.TypedModel.RowState <> DataRowState.Deleted Then
            Me.TextBoxText_0.Text = ViewModel.TypedModel.TEXT_0
            Me.TextBoxText_1.Text = ViewModel.TypedModel.TEXT_1
            Me.TextBoxText_2.Text = ViewModel.TypedModel.TEXT_2
        End If
    End Sub

    Private ReadOnly Property Config() As GeneralBatchXpertSettings
        Get
            Return GeneralBatchXpertSettings.Instance
        End Get
    End Property

    Private Sub RefreshNameTexts()
        ' Each label inserts the native name of its configured culture, for example "de-DE" gives
        ' "Deutsch (Deutschland)".
        Me.LabelName0.Text = Me.ltName.ToString(New CultureInfo(Config.SystemLanguage0).NativeName)
        Me.LabelName1.Text = Me.ltName.ToString(New CultureInfo(Config.SystemLanguage1).NativeName)
        Me.LabelName2.Text = Me.ltName.ToString(New CultureInfo(Config.SystemLanguage2).NativeName)
    End Sub

    Private Function GetStatusTable() As DataTable
        Dim t As New DataTable
        ' Columns.Add returns the new column, so its type is set before any rows exist.
        t.Columns.Add("No").DataType = GetType(Integer)
        t.Columns.Add("Name").DataType = GetType(String)

        For Each e As EnumMaterialStatus In [Enum].GetValues(GetType(EnumMaterialStatus))
            ' Each enum value is stored in the integer No column, with its name as the displayed
            ' text.
            t.Rows.Add(e, [Enum].GetName(GetType(EnumMaterialStatus), e))
        Next

        Return t
    End Function

    Private Sub LanguageChanged(sender As Object, e As UICultureChangedEventArgs)
        RefreshNameTexts()
    End Sub

    Public Function GetPrintDocument() As PrintDocument Implements IPrintable.GetPrintDocument
        ' The whole control is printed, titled with the view model's ToString text.
        Return PrintHelper.PrintControl(Me, ViewModel.ToString())
    End Function
End Class
