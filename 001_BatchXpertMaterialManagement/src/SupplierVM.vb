' Supplier view model that supplies the supplier's tree node and detail view and adds new contacts
' through a modal dialog. The edit right is checked at construction and on every user change,
' while the right to add contacts is checked each time AlowAddNew is read.
Imports SeldaRio.BatchXpert

Public Class SupplierVM
    Inherits MaterialConfigViewModelBase(Of MaterialDataSet.M_SUPPLIERRow)
    Implements INewDialog
#Region "Constructors"

    Public Sub New(Supplier As MaterialDataSet.M_SUPPLIERRow, MaterialConfig As SeldaRio.BatchXpert.DataBase.MaterialConfig)
        MyBase.New(Supplier, MaterialConfig)
        Me.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_SUPPLIER")
    End Sub

#End Region

#Region "Overrides"

    Public Overrides Sub OnUserChange()
        MyBase.OnUserChange()
        Me.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_SUPPLIER")

    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New SupplierTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New SupplierDetailView(Me)
    End Function

    Public Overrides ReadOnly Property AlowAddNew As Boolean
        Get
            Return Globals.LoginManager.CurrentUserHasRight("MAT.ADD_SUPPLIER_CONTACT")
        End Get
    End Property

    ''' <summary>
    ''' Creates a contact row from the contact table without adding it, sets its supplier number to
    ''' this supplier's NO, and edits it in a dialog. The row is added to M_SUPPLIER_CONTACT only
    ''' when the dialog returns OK, so cancelling leaves the table unchanged.
    ''' </summary>
    Public Sub NewDialog() Implements INewDialog.NewDialog
        Dim SupplierContactRow As MaterialDataSet.M_SUPPLIER_CONTACTRow = Me.MaterialConfig.DataSet.M_SUPPLIER_CONTACT.NewM_SUPPLIER_CONTACTRow()
        SupplierContactRow.M_SUPPLIER_NO = TypedModel.NO
        Using SupplierContactDV As New DetailViewDialog(New SupplierContactVM(SupplierContactRow, Me.MaterialConfig))
            If SupplierContactDV.ShowDialog() = DialogResult.OK Then
                Me.MaterialConfig.DataSet.M_SUPPLIER_CONTACT.AddM_SUPPLIER_CONTACTRow(DirectCast(SupplierContactDV.ViewModel.Model, MaterialDataSet.M_SUPPLIER_CONTACTRow))
            End If
        End Using
    End Sub

    Public Overrides Function ToString() As String
        Return TypedModel.NAME
    End Function
#End Region

End Class
