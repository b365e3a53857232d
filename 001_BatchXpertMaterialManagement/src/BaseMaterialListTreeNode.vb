Imports SeldaRio.BatchXpert.MaterialDataSet

Public Class BaseMaterialListTreeNode
    Inherits TreeViewItemBase

    Private ReadOnly Property TypedViewModel As BaseMaterialListVM
        Get
            Return DirectCast(ViewModel, BaseMaterialListVM)
        End Get
    End Property

    Public Sub New(ViewModel As BaseMaterialListVM)
        MyBase.New(ViewModel)

        ImageKey = "BaseMaterials"
        SelectedImageKey = ImageKey

        Text = ViewModel.ToString

        LoadChildren(TypedViewModel)

        ContextMenuStrip = New MaterialsTreeNodeContextMenu

        ' The node reloads its children when the shared MaterialGrouping setting changes.
        AddHandler My.Settings.PropertyChanged, AddressOf Settings_PropertyChanged 'Notices if the materialgrouping option has changed and thus reloads the tree under this node as appropriate

    End Sub

    ''' <summary>
    ''' Loads all children depending on the set materialgrouping option
    ''' </summary>
    Private Sub LoadChildren(ByVal viewModel As BaseMaterialListVM)

        ' The grouping setting decides which table supplies the children and which view model
        ' wraps each row.
        Select Case CType(My.Settings.MaterialGrouping, MaterialGroupingOption)

            Case MaterialGroupingOption.ByBaseMaterial
                BindChildrenToDataView(viewModel.MaterialConfig.DataSet.M_MATERIAL_BASIC, Function(x As DataRow) New BaseMaterialVM(DirectCast(x, M_MATERIAL_BASICRow), viewModel.MaterialConfig), "")
            Case MaterialGroupingOption.ByStatus
                BindChildrenToDataView(viewModel.MaterialConfig.DataSet.M_STATUS, Function(x As DataRow) New MaterialStatusVM(DirectCast(x, M_STATUSRow), viewModel.MaterialConfig), "")
            Case MaterialGroupingOption.ByMaterialType
                BindChildrenToDataView(viewModel.MaterialConfig.DataSet.M_MATERIAL_TYPE, Function(x As DataRow) New MaterialTypeVM(DirectCast(x, M_MATERIAL_TYPERow), viewModel.MaterialConfig), "")
            Case MaterialGroupingOption.BySupplier
                BindChildrenToDataView(viewModel.MaterialConfig.DataSet.M_SUPPLIER, Function(x As DataRow) New SupplierMaterialVM(DirectCast(x, M_SUPPLIERRow), viewModel.MaterialConfig), "")
            Case Else
                ' An unrecognised grouping value falls back to base materials from this node's own
                ' model instead of the whole M_MATERIAL_BASIC table.
                BindChildrenToDataView(viewModel.Model, Function(x As DataRow) New BaseMaterialVM(DirectCast(x, M_MATERIAL_BASICRow), viewModel.MaterialConfig), "")

        End Select

    End Sub

    ''' <summary>
    ''' Checks if the materialgrouping option has been changed.
    ''' If so, reloads all items and their children (i.e. basematerials).
    ''' </summary>
    Private Sub Settings_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)

        ' A node that is no longer part of a tree stops listening to the shared settings.
        If TreeView Is Nothing Then
            RemoveHandler My.Settings.PropertyChanged, AddressOf Settings_PropertyChanged
            Return
        End If

        ' Changes to any other setting leave the children as they are.
        If e.PropertyName = "MaterialGrouping" Then
            LoadChildren(TypedViewModel)
        End If

    End Sub

End Class
