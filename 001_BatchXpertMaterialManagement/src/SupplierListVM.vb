' View model over either all M_SUPPLIER rows, through the table's DefaultView, or the
' M_SUPPLIER_CONTACT rows of one supplier. Adding requires the MAT.ADD_SUPPLIER right. NewDialog
' creates a detached row in whichever table the view wraps, edits it through a SupplierVM dialog,
' and adds it only on OK.
Imports SeldaRio.BatchXpert
Imports SeldaRio.Forms
Public Class SupplierListVM
    Inherits MaterialConfigViewModelBase(Of DataView)
    Implements INewDialog

    Private _Supplier As MaterialDataSet.M_SUPPLIERRow

    Public Sub New(ByVal MaterialConfig As DataBase.MaterialConfig)
        MyBase.New(MaterialConfig.DataSet.M_SUPPLIER.DefaultView, MaterialConfig)
    End Sub

    Public Sub New(ByVal MaterialConfig As DataBase.MaterialConfig, ByVal Supplier As MaterialDataSet.M_SUPPLIERRow)
        ' For a supplier whose NO is 7, the filter is M_SUPPLIER_NO=7, limited to current rows.
        MyBase.New(New DataView(MaterialConfig.DataSet.M_SUPPLIER_CONTACT, "M_SUPPLIER_NO=" & Supplier.NO, "", DataViewRowState.CurrentRows), MaterialConfig)
        _Supplier = Supplier
    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New SupplierListTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New SupplierListView(Me)
    End Function

    Public Overrides ReadOnly Property AlowAddNew() As Boolean
        Get
            Return Globals.LoginManager.CurrentUserHasRight("MAT.ADD_SUPPLIER")
        End Get
    End Property

    Public Sub NewDialog() Implements INewDialog.NewDialog
        ' The row stays detached during editing, so cancelling the dialog leaves the table
        ' unchanged.
        Dim nvw = TypedModel.Table.NewRow
        Using Dialog = New DetailViewDialog(New SupplierVM(nvw, MaterialConfig))
            If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TypedModel.Table.Rows.Add(nvw)
            End If
        End Using
    End Sub

End Class
