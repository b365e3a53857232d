' Tree node for a material type list, using the "MaterialTypes" image in both states.
Imports SeldaRio.BatchXpert.DataBase

Public Class MaterialTypeListTreeNode
    Inherits TreeViewItemBase

    Public Sub New(ByVal ViewModel As MaterialTypeListVM)
        MyBase.New(ViewModel)

        ImageKey = "MaterialTypes"
        SelectedImageKey = ImageKey

        ' Each row of the DataView becomes a child node, built from a MaterialTypeVM that shares
        ' this list's MaterialConfig.
        BindChildrenToDataView(ViewModel.Model, Function(x) New MaterialTypeVM(x, ViewModel.MaterialConfig), "")
    End Sub
End Class
