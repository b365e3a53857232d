''' <summary>
''' Wraps one M_MATERIAL_TYPE row as a view model that can be edited only while the current user has
''' the MAT.EDIT_MATERIAL_TYPE right, which is checked again on construction and on each user
''' change. It supplies its own tree node and detail view, and allows adding only with the
''' MAT.ADD_MATERIAL right. NewDialog creates a detached M_MATERIAL row already linked to this
''' type's NO, edits it in a MaterialVM dialog, and adds it to the table only when the dialog
''' returns OK.
''' </summary>
Public Class MaterialTypeVM
    Inherits MaterialConfigViewModelBase(Of SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPERow)
    Implements INewDialog

    Public Sub New(material As SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPERow, MaterialConfig As SeldaRio.BatchXpert.DataBase.MaterialConfig)
        MyBase.New(material, MaterialConfig)
        Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL_TYPE")
    End Sub

    Public Overrides Sub OnUserChange()
        MyBase.OnUserChange()
        Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL_TYPE")
    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New MaterialTypeTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New MaterialTypeDetailView(Me)
    End Function

    Public Overrides ReadOnly Property AlowAddNew As Boolean
        Get
            Return Globals.LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL")
        End Get
    End Property

    Public Sub NewDialog() Implements INewDialog.NewDialog
        Dim Table As DataTable = MaterialConfig.DataSet.M_MATERIAL
        Dim Row = Table.NewRow()
        Row("M_MATERIAL_TYPE_NO") = TypedModel.NO

        Using DetailViewDialog As New DetailViewDialog(New MaterialVM(Row, MaterialConfig))
            If DetailViewDialog.ShowDialog() = DialogResult.OK Then
                Table.Rows.Add(Row)
            End If
        End Using
    End Sub
End Class
