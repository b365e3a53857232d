''' <summary>
''' Shows a basic material as a tree node whose children are the material types that belong to it,
''' and offers a dialog for adding a new type. BaseMaterialVM wraps one M_MATERIAL_BASIC row. Its
''' GetTreeNodeView builds a BaseMaterialTreeNode, which binds its children to the shared
''' M_MATERIAL_TYPE table, filtered by the row's NO, and wraps each matching row in a
''' MaterialTypeVM. The edit right is read from the login manager at construction and again on every
''' user change.
''' </summary>
Public Class BaseMaterialTreeNode
    Inherits TreeViewItemBase

    Private ReadOnly Property TypedViewModel As BaseMaterialVM
        Get
            Return CType(ViewModel, BaseMaterialVM)
        End Get
    End Property

    Sub New(ByVal ViewModel As BaseMaterialVM)
        MyBase.New(ViewModel)
        Me.ImageKey = "BaseMaterial"
        Me.SelectedImageKey = Me.ImageKey

        ' The filter keeps only this material's type rows; for NO 7 it reads
        ' "M_MATERIAL_BASIC_NO=7", so rows of other materials never become child nodes here.
        BindChildrenToDataView(ViewModel.MaterialConfig.DataSet.M_MATERIAL_TYPE, Function(x As DataRow) As ViewModelBase
                                                                                     Return New MaterialTypeVM(CType(x, Global.SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPERow), ViewModel.MaterialConfig)
                                                                                 End Function,
                               "M_MATERIAL_BASIC_NO=" & ViewModel.TypedModel.NO)
    End Sub

End Class


Public Class BaseMaterialVM
    Inherits MaterialConfigViewModelBase(Of Global.SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_BASICRow)
    Implements INewDialog


    Sub New(ByVal material As Global.SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_BASICRow, ByVal MaterialConfig As Global.SeldaRio.BatchXpert.DataBase.MaterialConfig)
        MyBase.New(material, MaterialConfig)
        Me.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL_BASIC")

    End Sub

    Public Overrides Sub OnUserChange()
        MyBase.OnUserChange()
        Me.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL_BASIC")
    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New BaseMaterialTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New BaseMaterialDetailView(Me)
    End Function


    Public Overrides ReadOnly Property AlowAddNew As Boolean
        Get
            ' Adding from this node creates a material type row, so the type-adding right is
            ' checked here rather than the basic-material edit right.
            Return Globals.LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL_TYPE")
        End Get
    End Property

    Public Sub NewDialog() Implements INewDialog.NewDialog
        Dim table As DataTable = Me.MaterialConfig.DataSet.M_MATERIAL_TYPE
        ' NewRow creates the row without attaching it. The foreign key is preset so the dialog
        ' edits a row that already points at this material.
        Dim row As DataRow = table.NewRow
        row.Item("M_MATERIAL_BASIC_NO") = Me.TypedModel.NO


        Using DialogView As New DetailViewDialog(New MaterialTypeVM(CType(row, Global.SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPERow), Me.MaterialConfig))
            If DialogView.ShowDialog() = DialogResult.OK Then
                ' The row joins the table, and so appears under the bound node, only on OK; a
                ' cancelled dialog leaves the table untouched.
                table.Rows.Add(row)
            End If
        End Using

    End Sub
End Class
