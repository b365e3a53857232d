''' <summary>
''' Shows a supplier as a tree node with the Supplier image, selected or not, and binds child nodes
''' to supplier contact rows whose M_SUPPLIER_NO equals the supplier's NO.
''' </summary>
Public Class SupplierTreeNode
    Inherits TreeViewItemBase

    Public Sub New(ByVal ViewModel As SupplierVM)
        MyBase.New(ViewModel)
        Me.ImageKey = "Supplier"
        Me.SelectedImageKey = Me.ImageKey
        LoadChilds(ViewModel)
    End Sub

    Private Sub LoadChilds(ByVal ViewModel As SupplierVM)
        BindChildrenToDataView(ViewModel.MaterialConfig.DataSet.M_SUPPLIER_CONTACT, Function(x) New SupplierContactVM(x, ViewModel.MaterialConfig), "M_SUPPLIER_NO =" & ViewModel.TypedModel.NO)
    End Sub


End Class
