' Shows and edits one material type. The ViewModel constructor binds the base-material combo to
' the basic-material table and the type fields to the view model's model, and it gives the
' embedded materials list a list view model built from the same configuration and typed model. It
' also ties the text boxes' ReadOnly and the combo's Enabled to view-model properties. The three
' language labels are refreshed at construction and on each UI culture change. Printing outputs
' only the selected tab.
Imports SeldaRio.Forms
Imports SeldaRio.Forms.Printing
Imports SeldaRio.Localization
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Configuration
Imports System.Globalization
Imports System.ComponentModel

Public Class MaterialTypeDetailView
    Inherits DetailViewBase
    Implements Printing.IPrintable

    ''' <summary>
    ''' Sets up controls and language labels only; no data source or binding is attached.
    ''' </summary>
    Public Sub New()
        MyBase.New
        InitializeComponent()
        RefreshNameTexts()
    End Sub

    Public Sub New(ByVal ViewModel As MaterialTypeVM)
        MyBase.new(ViewModel)
        InitializeComponent
        RefreshNameTexts()
        MMATERIALBASICBindingSource.DataSource = ViewModel.MaterialConfig.DataSet.M_MATERIAL_BASIC
        MMATERIALTYPEBindingSource.DataSource = ViewModel.Model
        ' The display column follows the configured language, e.g. LanguageID 1 selects "TEXT_1".
        ComboBoxBaseMaterial.DisplayMember = "TEXT_" & CStr(ViewModel.MaterialConfig.LanguageID)
        MaterialsView1.TypedViewModel = New MaterialListVM(ViewModel.MaterialConfig, ViewModel.TypedModel)
        TextBoxText_0.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxText_1.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxText_2.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxRemark.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxEngineeringUnit.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        ComboBoxBaseMaterial.DataBindings.Add(New Binding("Enabled", ViewModel, "Enabled"))
        AddHandler UICultureChanger.UICultureChanged, AddressOf LanguageChanged
        ' Detaching on disposal stops the disposed form from receiving culture changes.
        AddHandler Disposed, Sub() RemoveHandler UICultureChanger.UICultureChanged, AddressOf LanguageChanged
    End Sub

    Private Sub RefreshNameTexts()
        Dim CConfig As GeneralBatchXpertSettings = GeneralBatchXpertSettings.Instance
        ' Builds the label from the setting's culture display name; an invalid culture setting
        ' makes the CultureInfo constructor throw.
        LabelName0.Text = ltName.ToString(New CultureInfo(CConfig.SystemLanguage0).DisplayName)
        LabelName1.Text = ltName.ToString(New CultureInfo(CConfig.SystemLanguage1).DisplayName)
        LabelName2.Text = ltName.ToString(New CultureInfo(CConfig.SystemLanguage2).DisplayName)
    End Sub

    Private Function GetStatusTable() As DataTable
        Dim T As New DataTable
        T.Columns.Add("No").DataType = GetType(Integer)
        T.Columns.Add("Name").DataType = GetType(String)
        ' Adds one row per defined value: No holds the number and Name holds the enum member name.
        For Each ID As Integer In [Enum].GetValues(GetType(EnumMaterialStatus))
            T.Rows.Add(ID, [Enum].GetName(GetType(EnumMaterialStatus), ID))
        Next
        GetStatusTable = T
    End Function

    Private Sub LanguageChanged(ByVal sender As Object, ByVal e As UICultureChangedEventArgs)
        RefreshNameTexts()
    End Sub

    Public Function GetPrintDocument() As Drawing.Printing.PrintDocument Implements Printing.IPrintable.GetPrintDocument
        ' The title is the view model's text, then ": " and the tab caption.
        Return PrintHelper.PrintControl(TabControlMain.SelectedTab, ViewModel.ToString & ": " & TabControlMain.SelectedTab.Text)
    End Function

End Class
