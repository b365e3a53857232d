' Tree node for a material list whose children depend on the MaterialGrouping setting. The
' constructor sets the icon and text, binds the children once, and then subscribes to settings
' changes. Each grouping case passes a table from the shared MaterialConfig data set to
' BindChildrenToDataView, along with a factory that wraps each entry in the matching view model. A
' later change of MaterialGrouping runs the same binding again with the new setting.
Imports SeldaRio.BatchXpert
Imports SeldaRio.Forms

Public Class MaterialListTreeNode
    Inherits TreeViewItemBase

    ''' <summary>
    ''' Casts the base ViewModel back to the MaterialListVM given to the constructor.
    ''' </summary>
    Private ReadOnly Property TypedViewModel() As MaterialListVM
        Get
            Return DirectCast(Me.ViewModel, MaterialListVM)
        End Get
    End Property

    Public Sub New(ByVal ViewModel As MaterialListVM)
        MyBase.New(ViewModel)
        Me.ImageKey = "Materials"
        Me.SelectedImageKey = Me.ImageKey
        Me.Text = ViewModel.ToString
        LoadChildren(TypedViewModel)
        ContextMenuStrip = New MaterialsTreeNodeContextMenu()
        AddHandler My.Settings.PropertyChanged, AddressOf Settings_PropertyChanged
    End Sub

    Private Sub LoadChildren(ByVal viewModel As Global.BatchXpert_Material_Management.MaterialListVM)
        ' Any setting value outside the four named options falls to Case Else. That case wraps
        ' each row of the view model's own DataView directly as a MaterialVM, so a filtered list
        ' stays filtered.
        Select Case My.Settings.MaterialGrouping
            Case MaterialGroupingOption.ByBaseMaterial
                BindChildrenToDataView(viewModel.MaterialConfig.DataSet.M_MATERIAL_BASIC, Function(x) New BaseMaterialVM(x, viewModel.MaterialConfig), "")
            Case MaterialGroupingOption.ByStatus
                BindChildrenToDataView(viewModel.MaterialConfig.DataSet.M_STATUS, Function(x) New MaterialStatusVM(x, viewModel.MaterialConfig), "")
            Case MaterialGroupingOption.ByMaterialType
                BindChildrenToDataView(viewModel.MaterialConfig.DataSet.M_MATERIAL_TYPE, Function(x) New MaterialTypeVM(x, viewModel.MaterialConfig), "")
            Case MaterialGroupingOption.BySupplier
                BindChildrenToDataView(viewModel.MaterialConfig.DataSet.M_SUPPLIER, Function(x) New SupplierMaterialVM(x, viewModel.MaterialConfig), "")
            Case Else
                BindChildrenToDataView(viewModel.Model, Function(x) New MaterialVM(x, viewModel.MaterialConfig), "")
        End Select
    End Sub

    Private Sub Settings_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' Other settings properties are ignored, so only a grouping change rebinds the children.
        If e.PropertyName = "MaterialGrouping" Then
            LoadChildren(TypedViewModel)
        End If
    End Sub

End Class
