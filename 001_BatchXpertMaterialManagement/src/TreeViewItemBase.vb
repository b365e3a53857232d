Option Explicit On
Option Infer Off
Option Strict On

Imports SeldaRio.Forms
Imports SeldaRio.Localization
''' <summary>
''' TreeViewItemBase
''' </summary>
Public Class TreeViewItemBase
    Inherits AdvancedTreeNode

    Public ReadOnly Property ViewModel As ViewModelBase

    ''' <summary>
    ''' The view model is also stored in Tag. The node text is rerun from ToString whenever the
    ''' model data or the UI language changes.
    ''' </summary>
    Public Sub New(ViewModel As ViewModelBase)
        _ViewModel = ViewModel
        Tag = ViewModel
        AddHandler ViewModel.ModelDataChanged, AddressOf ViewModel_ModelDataChanged

        'Handle UI CultureChanges/ Update ToString Methods
        AddHandler UICultureChanger.UICultureChanged, AddressOf CultureChanger_CurrentCultureChanged

        RefreshView()
    End Sub
    Private Sub RefreshView()
        Me.Text = ViewModel.ToString
    End Sub

    Private Sub ViewModel_ModelDataChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        RefreshView()
    End Sub
    Private Sub CultureChanger_CurrentCultureChanged(sender As Object, e As UICultureChangedEventArgs)
        RefreshView()
    End Sub

    Private Sub ReleaseChildren()
        For Each node As Object In Nodes
            ReleaseNode(node)
        Next
    End Sub
    Private Shared Sub ReleaseNode(node As Object)
        Dim item As TreeViewItemBase = TryCast(node, TreeViewItemBase)
        If item Is Nothing Then Return
        RemoveHandler item.ViewModel.ModelDataChanged, AddressOf item.ViewModel_ModelDataChanged
        RemoveHandler UICultureChanger.UICultureChanged, AddressOf item.CultureChanger_CurrentCultureChanged
        item.UnBindChildren()
    End Sub

#Region "Bind Child Elements"

    'Bind Child Elements ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    ''' <summary>
    ''' Bind ChildrenNodes to a Dataview
    ''' </summary>
    ''' <param name="dt">DataTable for DataView</param>
    ''' <param name="VMCreate">Function to create Childrens Viewmodel</param>
    ''' <param name="Filter">ChildrenFilter for DataView</param>
    Protected Sub BindChildrenToDataView(ByVal dt As DataTable, ByVal VMCreate As Func(Of System.Data.DataRow, ViewModelBase), Filter As String)
        ' Filter uses DataView RowFilter syntax. Only current rows become nodes, and no sort is
        ' applied.
        BindChildrenToDataView(New DataView(dt, Filter, "", DataViewRowState.CurrentRows), VMCreate)
    End Sub
    ''' <summary>
    ''' Bind all ChildrenNodes to a Dataview
    ''' </summary>
    ''' <param name="dt">DataTable for DataView</param>
    ''' <param name="VMCreate">Function to create Childrens Viewmodel</param>
    Protected Sub BindChildrenToDataView(ByVal dt As DataTable, ByVal VMCreate As Func(Of System.Data.DataRow, ViewModelBase))
        ' DefaultView belongs to the table, so any filter or sort set on it elsewhere also shapes
        ' these nodes.
        BindChildrenToDataView(dt.DefaultView, VMCreate)
    End Sub
    ''' <summary>
    ''' Bind ChildrenNodes to a Dataview
    ''' </summary>
    ''' <param name="dv">Dataview to bind.</param>
    ''' <param name="VMCreate">Function to create Childrens Viewmodel</param>
    Protected Sub BindChildrenToDataView(ByVal dv As DataView, ByVal VMCreate As Func(Of System.Data.DataRow, ViewModelBase))
        ' The old view's handler is removed and the nodes cleared before the new view is stored.
        ' Events from a previous view then no longer touch these nodes.
        Try
            'Clean previous Bindings
            UnBindChildren()

            Me._VMCreate = VMCreate
            Me._dv = dv

            'Clear Nodes Befor Bind Data
            Nodes.Clear()

            'Add Nodes by Filter
            For ii As Integer = 0 To dv.Count - 1
                Dim drv As DataRowView = dv.Item(ii)
                Dim vm As ViewModelBase = VMCreate.Invoke(drv.Row)
                Nodes.Add(vm.TreeNodeView)
            Next

            'Bind Data changes
            AddHandler dv.ListChanged, AddressOf OnDataView_ListChanged
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clear DataView Bindings and all ChildrenNodes
    ''' </summary>
    Public Sub UnBindChildren()
        'Unbind data changes
        If dv IsNot Nothing Then RemoveHandler dv.ListChanged, AddressOf OnDataView_ListChanged

        'Clear nodes to prevent rebinding
        ReleaseChildren()
        Nodes.Clear()

        _VMCreate = Nothing
        _dv = Nothing
    End Sub

    Private Sub OnDataView_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs)
        Select Case e.ListChangedType
            Case System.ComponentModel.ListChangedType.ItemAdded
                ' A new row gets a view model from the same factory and is inserted at its
                ' position in the view.
                Dim vm As ViewModelBase = VMCreate.Invoke(DV.Item(e.NewIndex).Row)
                Me.Nodes.Insert(e.NewIndex, vm.TreeNodeView)

            Case System.ComponentModel.ListChangedType.ItemDeleted
                ' For a deleted item, NewIndex is the index the row had in the view, so the node
                ' at that index is removed.
                ReleaseNode(Me.Nodes(e.NewIndex))
                Me.Nodes.RemoveAt(e.NewIndex)

            Case System.ComponentModel.ListChangedType.ItemMoved
                'Nothing done here but you can handle accordingly if you need

            Case System.ComponentModel.ListChangedType.ItemChanged
                'Nothing done here but you can handle accordingly if you need

            Case System.ComponentModel.ListChangedType.Reset
                ' A reset only clears the nodes. They are not rebuilt until BindChildrenToDataView
                ' runs again.
                ReleaseChildren()
                Me.Nodes.Clear()
        End Select
    End Sub

    Private Property VMCreate As Func(Of System.Data.DataRow, ViewModelBase)
    Private Property dv As DataView

#End Region

End Class
