' Builds the view models that link tables of the material data set to tree nodes and detail views.
' Each view model wraps a typed row or table plus the shared MaterialConfig, and creates its tree
' node and detail view when asked. Status and supplier view models list their materials by
' filtering M_MATERIAL on their own NO. The base material list adds new rows through a modal
' dialog.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.MaterialDataSet

Public Class BaseMaterialListVM
    Inherits MaterialConfigViewModelBase(Of M_MATERIAL_BASICDataTable)
    Implements INewDialog
    Sub New(MaterialConfig As MaterialConfig)
        MyBase.New(MaterialConfig.DataSet.M_MATERIAL_BASIC, MaterialConfig)
    End Sub

    Public Overrides Function GetTreeNodeView() As TreeNode
        Return New BaseMaterialListTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New BaseMaterialListView(Me)
    End Function

    ''' <summary>
    ''' The new row is created detached and handed to a dialog view model, and it joins the table
    ''' only when the user confirms with OK, so cancelling leaves M_MATERIAL_BASIC unchanged.
    ''' </summary>
    Public Sub NewDialog() Implements INewDialog.NewDialog
        Using Dialog As New DetailViewDialog(New BaseMaterialVM(TypedModel.NewM_MATERIAL_BASICRow, MaterialConfig))
            If Dialog.ShowDialog = DialogResult.OK Then
                TypedModel.AddM_MATERIAL_BASICRow(Dialog.ViewModel.Model)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Deletion from this list is never offered, whatever the user's rights.
    ''' </summary>
    Public Overrides ReadOnly Property AlowDelete As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Adding depends on the current user's right, checked each time the property is read.
    ''' </summary>
    Public Overrides ReadOnly Property AlowAddNew As Boolean
        Get
            Return LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL_BASIC")
        End Get
    End Property
End Class

#Region "MaterialStatus"
Public Class MaterialStatusVM
    Inherits MaterialConfigViewModelBase(Of M_STATUSRow)

    Sub New(Status As M_STATUSRow, materialconfig As MaterialConfig)
        MyBase.New(Status, materialconfig)
    End Sub

    Public Overrides Sub OnUserChange()
        ' ReadOnly is recalculated from the current user's right whenever the user changes.
        [ReadOnly] = Not LoginManager.CurrentUserHasRight("MAT.EDIT_SUPPLIER")
    End Sub
    ''' <summary>
    ''' Returns the node for this Viewmodel
    ''' </summary>
    ''' <returns>The Treenode</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New MaterialStatusTreeNode(Me)
    End Function

    ''' <summary>
    ''' Returns the Detailed view of this viewmodel
    ''' </summary>
    ''' <returns>The detailed view</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDetailView() As DetailViewBase
        ' The row filter joins the status number to the column name, so status NO 3 gives
        ' "M_STATUS_NO=3", and CurrentRows leaves deleted rows out of the list.
        Dim ViewModel As New MaterialListVM(New DataView(MaterialConfig.DataSet.M_MATERIAL, "M_STATUS_NO=" & TypedModel.NO, "", DataViewRowState.CurrentRows), MaterialConfig)
        Return New MaterialListView(ViewModel)
    End Function
End Class

Public Class MaterialStatusTreeNode
    Inherits TreeViewItemBase

    Public Sub New(ViewModel As MaterialStatusVM)
        MyBase.New(ViewModel)
        ImageKey = "Material"
        SelectedImageKey = ImageKey
        ' Children use the same filter as the detail view, so the tree and the list show the same
        ' materials for this status.
        BindChildrenToDataView(ViewModel.MaterialConfig.DataSet.M_MATERIAL, Function(x) New MaterialVM(x, ViewModel.MaterialConfig), "M_STATUS_NO=" & ViewModel.TypedModel.NO)
    End Sub
End Class
#End Region

Public Class SupplierMaterialVM
    Inherits SupplierVM

    Sub New(Supplier As M_SUPPLIERRow, MaterialConfig As MaterialConfig)
        MyBase.New(Supplier, MaterialConfig)
    End Sub

    Public Overrides Function GetDetailView() As DetailViewBase
        ' Uses the same pattern as the status view, filtering materials by M_SUPPLIER_NO instead.
        Return New MaterialListView(New MaterialListVM(New DataView(MaterialConfig.DataSet.M_MATERIAL, "M_SUPPLIER_NO=" & TypedModel.NO, "", DataViewRowState.CurrentRows), MaterialConfig))
    End Function

    Public Overrides Function GetTreeNodeView() As TreeNode
        Return New SupplierMaterialTreeNode(Me)
    End Function
End Class
