' View model over a DataView of M_MATERIAL rows, optionally narrowed to one material type, one
' supplier or a custom row filter. Every constructor funnels into the DataView overload, which
' clears type and supplier and subscribes to ListChanged. The type and supplier constructors then
' store their row. That stored row drives defaults: GetNewMaterialRow and the ItemAdded handler
' fill M_MATERIAL_TYPE_NO and M_SUPPLIER_NO so new materials fall inside the filter. NewDialog
' edits a new row in a dialog and adds it only on OK.
Imports SeldaRio.BatchXpert
Imports SeldaRio.Forms
Public Class MaterialListVM
    Inherits MaterialConfigViewModelBase(Of DataView)
    Implements INewDialog

    ''' <summary>
    ''' Set only by the type constructor; Nothing means the list is not restricted to a type.
    ''' </summary>
    Private Property MaterialType As Global.SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPERow

    Private Property Supplier As SeldaRio.BatchXpert.MaterialDataSet.M_SUPPLIERRow

    Public Sub New(ByVal materialconfig As DataBase.MaterialConfig)
        ' Goes through the DataTable overload, so the list uses the table's DefaultView instead of
        ' a new DataView.
        MyClass.New(materialconfig.DataSet.M_MATERIAL, materialconfig)
    End Sub

    Public Sub New(ByVal materialconfig As SeldaRio.BatchXpert.DataBase.MaterialConfig, ByVal Filter As String)
        ' Filter is a DataView row filter expression; CurrentRows hides deleted rows and original
        ' versions.
        Me.New(New DataView(materialconfig.DataSet.M_MATERIAL, Filter, "", DataViewRowState.CurrentRows), materialconfig)
    End Sub

    Public Sub New(ByVal materialconfig As SeldaRio.BatchXpert.DataBase.MaterialConfig, ByVal MaterialType As MaterialDataSet.M_MATERIAL_TYPERow)
        ' For a type row whose NO is 3, the filter becomes M_MATERIAL_TYPE_NO=3.
        MyClass.New(New DataView(materialconfig.DataSet.M_MATERIAL, "M_MATERIAL_TYPE_NO=" & MaterialType.NO, "", DataViewRowState.CurrentRows), materialconfig)
        ' Must follow the chained call, because the DataView constructor resets MaterialType to
        ' Nothing.
        _MaterialType = MaterialType
    End Sub

    Public Sub New(ByVal materialconfig As SeldaRio.BatchXpert.DataBase.MaterialConfig, ByVal Supplier As MaterialDataSet.M_SUPPLIERRow)
        MyClass.New(New DataView(materialconfig.DataSet.M_MATERIAL, "M_SUPPLIER_NO=" & Supplier.NO, "", DataViewRowState.CurrentRows), materialconfig)
        _Supplier = Supplier
    End Sub

    Public Sub New(ByVal materials As System.Data.DataTable, ByVal materialconfig As DataBase.MaterialConfig)
        MyClass.New(materials.DefaultView, materialconfig)
    End Sub

    Public Sub New(ByVal materials As DataView, materialconfig As DataBase.MaterialConfig)
        MyBase.New(materials, materialconfig)
        ' Lists built without a type or supplier start with no defaults; the specific constructors
        ' overwrite these afterwards.
        MaterialType = Nothing
        Supplier = Nothing
        ' Subscribes so that rows appearing in this view receive type and supplier defaults.
        AddHandler materials.ListChanged, AddressOf ListChanged
    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New MaterialListTreeNode(Me)
    End Function

    Public Overrides Function GetDetailView() As DetailViewBase
        Return New MaterialListView(Me)
    End Function

    Public Function GetNewMaterialRow() As SeldaRio.BatchXpert.MaterialDataSet.M_MATERIALRow
        ' NewRow creates a detached row that is not in the table until Rows.Add.
        Dim newrow = TypedModel.Table.NewRow
        TrySetMaterialType(newrow)
        TrySetSupplier(newrow)
        Return newrow
    End Function

    Private Sub TrySetMaterialType(ByVal Material As System.Data.DataRow)
        ' A fixed type wins. Otherwise, in a supplier list, the type of that supplier's first
        ' material is copied. With no such material, the column is left untouched.
        If MaterialType IsNot Nothing Then
            Material("M_MATERIAL_TYPE_NO") = MaterialType.NO
        ElseIf Supplier IsNot Nothing AndAlso Supplier.GetM_MATERIALRows.Length > 0 Then
            Material("M_MATERIAL_TYPE_NO") = Supplier.GetM_MATERIALRows(0).M_MATERIAL_TYPE_NO
        End If
    End Sub

    Private Sub TrySetSupplier(ByVal Material As System.Data.DataRow)
        ' Mirror of TrySetMaterialType: a fixed supplier wins, else a type list copies the
        ' supplier of that type's first material.
        If Supplier IsNot Nothing Then
            Material("M_SUPPLIER_NO") = Supplier.NO
        ElseIf MaterialType IsNot Nothing AndAlso MaterialType.GetM_MATERIALRows.Length > 0 Then
            Material("M_SUPPLIER_NO") = MaterialType.GetM_MATERIALRows(0).M_SUPPLIER_NO
        End If
    End Sub

    Public Sub NewDialog() Implements INewDialog.NewDialog
        NewDialog(MaterialType, Supplier)
    End Sub

    ''' <summary>
    ''' Explicit arguments override the defaults GetNewMaterialRow applied, so a caller can preset a
    ''' type or supplier on any list.
    ''' </summary>
    Public Sub NewDialog(ByVal MaterialType As Global.SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPERow, ByVal Supplier As SeldaRio.BatchXpert.MaterialDataSet.M_SUPPLIERRow)

        Dim newrow = GetNewMaterialRow()
        If MaterialType IsNot Nothing Then newrow("M_MATERIAL_TYPE_NO") = MaterialType.NO
        If Supplier IsNot Nothing Then newrow("M_SUPPLIER_NO") = Supplier.NO
        Using Dialog = New DetailViewDialog(New MaterialVM(newrow, MaterialConfig))
            If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Only an OK result adds the dialog's model row; any other result leaves the table
                ' unchanged.
                TypedModel.Table.Rows.Add(DirectCast(Dialog.ViewModel.Model, DataRow))
            End If
        End Using

    End Sub

    Private Sub ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        ' NewIndex is the position within this DataView, so TypedModel(e.NewIndex) gives the added
        ' row. A fixed type or supplier overwrites whatever value the row already had, keeping it
        ' inside the filter.
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded Then
            Dim row = TypedModel(e.NewIndex).Row
            TrySetMaterialType(row)
            TrySetSupplier(row)
        End If
    End Sub

End Class
