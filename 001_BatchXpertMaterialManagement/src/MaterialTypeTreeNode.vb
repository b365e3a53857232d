''' <summary>
''' Tree node for one material type that shows the "MaterialType" icon and lists, as MaterialVM
''' children, only the M_MATERIAL rows whose M_MATERIAL_TYPE_NO equals this type's NO.
''' </summary>
Public Class MaterialTypeTreeNode
    Inherits TreeViewItemBase
    Private ReadOnly Property TypedViewModel() As MaterialTypeVM
        Get
            Return ViewModel
        End Get
    End Property

    Public Sub New(ByVal ViewModel As MaterialTypeVM)
        MyBase.New(ViewModel)

        ImageKey = "MaterialType"
        ' Using the same key keeps the icon unchanged when the node is selected.
        SelectedImageKey = ImageKey

        ' Children are limited to this type's materials, e.g. NO 7 gives
        ' "M_MATERIAL_TYPE_NO=7".
        BindChildrenToDataView(ViewModel.MaterialConfig.DataSet.M_MATERIAL, Function(x) New MaterialVM(x, ViewModel.MaterialConfig), "M_MATERIAL_TYPE_NO=" & TypedViewModel.TypedModel.NO)
    End Sub
End Class
