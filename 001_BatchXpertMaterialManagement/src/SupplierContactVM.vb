' Wraps one supplier contact row as a view model for the material configuration. It produces the
' contact's tree node and detail view, and its display text is the first name, a space, then the
' name. Editing is enabled only when the current user holds the contact-edit right, which is
' checked at construction and again on every user change.
Imports SeldaRio.BatchXpert

Public Class SupplierContactVM
    Inherits MaterialConfigViewModelBase(Of MaterialDataSet.M_SUPPLIER_CONTACTRow)
#Region "Constructors"

    Public Sub New(Supplier As MaterialDataSet.M_SUPPLIER_CONTACTRow, MaterialConfig As SeldaRio.BatchXpert.DataBase.MaterialConfig)
        MyBase.New(Supplier, MaterialConfig)
        Me.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_SUPPLIER_CONTACT")
    End Sub

#End Region

#Region "Overrides"

    Public Overrides Sub OnUserChange()
        MyBase.OnUserChange()
        Me.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_SUPPLIER_CONTACT")
    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New SupplierContactTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New SupplierContactDetailView(Me)
    End Function

    Public Overrides Function ToString() As String
        Return TypedModel.FIRSTNAME & " " & TypedModel.NAME
    End Function
#End Region

End Class
