' A tree node for the supplier list that binds its children to the M_SUPPLIER table with an empty
' filter string and wraps each row in a SupplierVM.
Imports SeldaRio.BatchXpert

Public Class SupplierListTreeNode
    Inherits TreeViewItemBase

#Region "Constructors"

    Public Sub New(ViewModel As SupplierListVM)
        MyBase.New(ViewModel)
        Me.ImageKey = "Suppliers"
        Me.SelectedImageKey = Me.ImageKey
        BindChildrenToDataView(ViewModel.MaterialConfig.DataSet.M_SUPPLIER, Function(x) New SupplierVM(DirectCast(x, MaterialDataSet.M_SUPPLIERRow), ViewModel.MaterialConfig), "")
    End Sub

#End Region

End Class
