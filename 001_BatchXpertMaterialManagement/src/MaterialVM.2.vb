' View model for one M_MATERIAL row that gates editing and adding on the current user's rights. It
' supplies its tree node and detail view. It can also open a dialog for a new material with the
' same type and supplier.
Imports SeldaRio.BatchXpert
Imports SeldaRio.Forms

Public Class MaterialVM
    Inherits MaterialConfigViewModelBase(Of MaterialDataSet.M_MATERIALRow)
    Implements INewDialog

    Public Sub New(ByVal material As MaterialDataSet.M_MATERIALRow, ByVal MaterialConfig As SeldaRio.BatchXpert.DataBase.MaterialConfig)
        MyBase.New(material, MaterialConfig)
        ' Re-checked in OnUserChange, so Enabled follows whoever is logged in, not just the user
        ' at construction.
        Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL")
    End Sub

    Public Overrides Sub OnUserChange()
        MyBase.OnUserChange()
        Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL")
    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New MaterialTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New MaterialDetailView(Me)
    End Function

    ''' <summary>
    ''' Evaluated on every read, so a user change takes effect without rebuilding the view model.
    ''' </summary>
    Public Overrides ReadOnly Property AlowAddNew() As Boolean
        Get
            Return Globals.LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL")
        End Get
    End Property

    Public Sub NewDialog() Implements INewDialog.NewDialog
        ' The new row copies this material's type and supplier, and is added to the table only
        ' when the dialog returns OK.
        Dim nvw = TypedModel.Table.NewRow
        nvw("M_MATERIAL_TYPE_NO") = TypedModel.M_MATERIAL_TYPE_NO
        nvw("M_SUPPLIER_NO") = TypedModel.M_SUPPLIER_NO
        Using Dialog = New DetailViewDialog(New MaterialVM(nvw, MaterialConfig))
            If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TypedModel.Table.Rows.Add(nvw)
            End If
        End Using
    End Sub
End Class
