' Presents the M_MATERIAL_TYPE table as a DataView-backed view model: unfiltered, limited to one
' basic material, or limited by a filter the caller supplies. It produces the tree and detail
' views, and NewDialog lets the user fill in a new material type row in a dialog before it is
' added. When a base material is set, rows from the dialog and rows added through the view both
' get that material's NO written to M_MATERIAL_BASIC_NO.
Imports System.ComponentModel
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.MaterialDataSet

Public Class MaterialTypeListVM
    Inherits MaterialConfigViewModelBase(Of DataView)
    Implements INewDialog

    ''' <summary>
    ''' Only the constructor that takes a basic row sets this; otherwise it stays Nothing and
    ''' TrySetBaseMaterial does nothing.
    ''' </summary>
    Private Property BaseMaterial As M_MATERIAL_BASICRow

    Public Sub New(MaterialConfig As SeldaRio.BatchXpert.DataBase.MaterialConfig)
        MyBase.New(MaterialConfig.DataSet.M_MATERIAL_TYPE.DefaultView, MaterialConfig)

        AddHandler TypedModel.ListChanged, AddressOf ListChanged
    End Sub

    Public Sub New(MaterialConfig As SeldaRio.BatchXpert.DataBase.MaterialConfig, BaseMaterial As M_MATERIAL_BASICRow)
        ' The filter compares M_MATERIAL_BASIC_NO with the basic row's NO, so NO 7 gives
        ' "M_MATERIAL_BASIC_NO=7", and only current rows are shown.
        MyBase.New(New DataView(MaterialConfig.DataSet.M_MATERIAL_TYPE, "M_MATERIAL_BASIC_NO=" & BaseMaterial.NO, "", DataViewRowState.CurrentRows), MaterialConfig)

        Me.BaseMaterial = BaseMaterial

        AddHandler TypedModel.ListChanged, AddressOf ListChanged
    End Sub
    Public Sub New(MaterialConfig As SeldaRio.BatchXpert.DataBase.MaterialConfig, Filter As String)
        MyBase.New(New DataView(MaterialConfig.DataSet.M_MATERIAL_TYPE, Filter, "", DataViewRowState.CurrentRows), MaterialConfig)

        AddHandler TypedModel.ListChanged, AddressOf ListChanged
    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New MaterialTypeListTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New MaterialTypeListView(Me)
    End Function

    Private Sub TrySetBaseMaterial(MaterialType As DataRow)
        If BaseMaterial IsNot Nothing Then MaterialType("M_MATERIAL_BASIC_NO") = BaseMaterial.NO
    End Sub

    Public Sub NewDialog() Implements INewDialog.NewDialog
        Dim DataTable = CType(TypedModel.Table, M_MATERIAL_TYPEDataTable)
        Dim DataRowNew = DataTable.NewM_MATERIAL_TYPERow()
        ' The new row is still detached, and the base material is stamped on it before the dialog
        ' so the detail view already shows the link.
        TrySetBaseMaterial(DataRowNew)


        Using DetailViewDialog As New DetailViewDialog(New MaterialTypeVM(DataRowNew, MaterialConfig))
            If DetailViewDialog.ShowDialog() = DialogResult.OK Then
                ' The row joins the table only on OK; on cancel the detached row is simply
                ' dropped.
                DataTable.AddM_MATERIAL_TYPERow(DetailViewDialog.ViewModel.Model)
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Rows added to the view through other paths also get the base material here.
    ''' </summary>
    Private Sub ListChanged(sender As Object, e As ListChangedEventArgs)
        If e.ListChangedType = ListChangedType.ItemAdded Then
            ' NewIndex is the position in the view, so the DataRowView at that position leads to
            ' the underlying DataRow.
            Dim DataRow = CType(TypedModel(e.NewIndex), DataRowView).Row
            TrySetBaseMaterial(DataRow)
        End If
    End Sub

End Class
