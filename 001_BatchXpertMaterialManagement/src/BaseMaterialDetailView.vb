Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports SeldaRio.BatchXpert.Configuration

Public Class BaseMaterialDetailView
    Inherits DetailViewBase
    Implements IPrintable

    Private ReadOnly Property TypedViewModel As BaseMaterialVM
        Get
            Return DirectCast(ViewModel, BaseMaterialVM)
        End Get
    End Property
    Private MaterialTypes As SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPEDataTable

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        RefreshNameTexts()

    End Sub

    ''' <summary>
    ''' Designer use goes through the parameterless constructor, which sets up no data or ReadOnly
    ''' bindings.
    ''' </summary>
    Public Sub New(ViewModel As BaseMaterialVM)
        MyBase.New(ViewModel)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        RefreshNameTexts()

        ' Binds ReadOnly to the view model, so all four edit boxes are locked or unlocked
        ' together.
        TextBoxText_0.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxText_1.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxText_2.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxRemark.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))


        ' Relabels the three language names whenever the UI culture changes.
        AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, AddressOf LanguageChanged
        AddHandler Disposed, Sub() RemoveHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, AddressOf LanguageChanged

        ' Replaces the designer's type-only data source, so the name and remark boxes show this
        ' view model's record.
        MMATERIALBASICBindingSource.DataSource = ViewModel.Model
        MaterialTypesView.TypedViewModel = New BatchXpert_Material_Management.MaterialTypeListVM(ViewModel.MaterialConfig, TypedViewModel.TypedModel)

        ' On a deleted row the Materials tab gets no view model and stays empty; the Material
        ' Types tab is still bound.
        If TypedViewModel.TypedModel.RowState <> DataRowState.Deleted Then     'this throws an error, when the viewmodel was made on a deleted row.
            ' Selects materials whose parent material type belongs to this base material. For NO 7
            ' the filter is "Parent(FK_M_MATERIAL_TYPE_M_MATERIAL).M_MATERIAL_BASIC_NO=7".
            MaterialsView.TypedViewModel = New MaterialListVM(ViewModel.MaterialConfig, "Parent(FK_M_MATERIAL_TYPE_M_MATERIAL).M_MATERIAL_BASIC_NO=" & TypedViewModel.TypedModel.NO)
        End If

    End Sub

    ''' <summary>
    ''' Sets the text of the labels next to the different structure numbers to
    ''' the value of the appropriate configuration item.
    ''' </summary>
    Private Sub RefreshNameTexts()

        With GeneralBatchXpertSettings.Instance

            ' Each SystemLanguage setting must be a culture name the CultureInfo constructor
            ' accepts, or building the label throws.
            LabelName0.Text = ltName.ToString(New System.Globalization.CultureInfo(.SystemLanguage0).DisplayName)
            LabelName1.Text = ltName.ToString(New System.Globalization.CultureInfo(.SystemLanguage1).DisplayName)
            LabelName2.Text = ltName.ToString(New System.Globalization.CultureInfo(.SystemLanguage2).DisplayName)

        End With

    End Sub

    ''' <summary>
    ''' Returns a DataTable that contains the no and name value of the enumeration EnumMaterialStatus.
    ''' </summary>
    Private Function GetStatusTable() As DataTable

        Dim t As New DataTable()
        t.Columns.Add("No").DataType = GetType(Integer)
        t.Columns.Add("Name").DataType = GetType(String)
        For Each No As Integer In [Enum].GetValues(GetType(SeldaRio.BatchXpert.DataBase.EnumMaterialStatus))
            t.Rows.Add(No, [Enum].GetName(GetType(SeldaRio.BatchXpert.DataBase.EnumMaterialStatus), No))
        Next
        Return t

    End Function

    Private Sub LanguageChanged(sender As Object, e As SeldaRio.Localization.UICultureChangedEventArgs)
        RefreshNameTexts()
    End Sub

    Public Function GetPrintDocument() As System.Drawing.Printing.PrintDocument Implements IPrintable.GetPrintDocument
        ' Prints only the tab shown, titled with the view model text and the tab caption.
        Return SeldaRio.Forms.Printing.PrintHelper.PrintControl(Me.TabControlMain.SelectedTab, Me.ViewModel.ToString() & ": " & Me.TabControlMain.SelectedTab.Text)
    End Function

End Class
