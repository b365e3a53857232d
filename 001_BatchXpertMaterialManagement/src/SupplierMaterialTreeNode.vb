' A tree node that shows one supplier's materials as its children.
Imports SeldaRio.BatchXpert

Public Class SupplierMaterialTreeNode
    Inherits TreeViewItemBase

#Region "Constructors"

    Public Sub New(ViewModel As SupplierMaterialVM)
        MyBase.New(ViewModel)
        Me.ImageKey = "Supplier"
        Me.SelectedImageKey = Me.ImageKey
        ' The children are M_MATERIAL rows filtered by this supplier's number, so NO 7 gives
        ' "M_SUPPLIER_NO=7".
        BindChildrenToDataView(ViewModel.MaterialConfig.DataSet.M_MATERIAL, Function(x) New MaterialVM(DirectCast(x, MaterialDataSet.M_MATERIALRow), ViewModel.MaterialConfig), "M_SUPPLIER_NO=" & ViewModel.TypedModel.NO)
    End Sub

#End Region

End Class
