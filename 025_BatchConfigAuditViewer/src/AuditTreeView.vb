''' <summary>
''' Shows a collection of audit view models in a WinForms tree and reports which one the user has
''' picked. Assigning AuditViewModels or SortOrder rebuilds the tree through RefreshData, which
''' clears it and hands off to one of three fill routines: a flat list, a year/month/day hierarchy,
''' or groups by table. Setting SelectedAuditViewModel searches the tree by audit header ID and
''' selects the matching node. The AfterSelect handler then maps the selected node back to a view
''' model, stores it in _SelectedAuditViewModel and raises SelectedAuditViewModelChanged. Changes
''' made to the collection in place are not shown until RefreshData runs again.
''' </summary>
Public Class AuditTreeView

#Region "Simple Properties"
    ''' <summary>
    ''' Event triggerd when the node selection has changed
    ''' </summary>
    ''' <remarks></remarks>
    Public Event SelectedAuditViewModelChanged As EventHandler

    ''' <summary>
    ''' Gets or sets the AuditViewModel collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AuditViewModels As IEnumerable(Of AuditViewModelBase)
        Get
            Return _AuditViewModels
        End Get
        Set(value As IEnumerable(Of AuditViewModelBase))
            ' Every assignment rebuilds the tree, even when the same collection is assigned again;
            ' Nothing leaves the tree empty.
            _AuditViewModels = value
            RefreshData()
        End Set
    End Property

    Private _AuditViewModels As IEnumerable(Of AuditViewModelBase)

    ''' <summary>
    ''' Gets or sets the sorting order used to present the data
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SortOrder As SortOrderEnum
        Get
            Return _SortOrder
        End Get
        Set(value As SortOrderEnum)
            _SortOrder = value
            RefreshData()
        End Set
    End Property

    ''' <summary>
    ''' Category is the default, so a new view groups by table until SortOrder is changed.
    ''' </summary>
    Private _SortOrder As SortOrderEnum = SortOrderEnum.Category

    ''' <summary>
    ''' Enumerates the posible sort orders
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SortOrderEnum
        None
        Time
        Category
    End Enum

#End Region

#Region "LoadData and related methods"

    Public Sub RefreshData()
        Try
            'Initialize Tree
            TreeView.Nodes.Clear()
            ' The cached selection is dropped along with the old nodes, so it cannot refer to a
            ' node that no longer exists.
            _SelectedAuditViewModel = Nothing
            If AuditViewModels Is Nothing Then Exit Sub

            'Fill Tree with data
            Select Case SortOrder
                Case SortOrderEnum.None
                    RefreshData_None()
                Case SortOrderEnum.Time
                    RefreshData_Time()
                Case SortOrderEnum.Category
                    RefreshData_Category()
                ' Any value outside the enum, such as an integer 5 cast to SortOrderEnum, falls
                ' back to the flat layout.
                Case Else
                    RefreshData_None()
            End Select
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub RefreshData_None()
        Using avwer = AuditViewModels.GetEnumerator
            While avwer.MoveNext
                TreeView.Nodes.Add(avwer.Current.GetTreeNode)
            End While
        End Using
    End Sub

    Private Sub RefreshData_Time()

        ' Maps a day, with its time part dropped, to its day node. Later audits from the same day
        ' then skip the year/month/day lookup.
        Dim DateDictionary As New Dictionary(Of DateTime, TreeNode)

        Using avwer = AuditViewModels.GetEnumerator
            While avwer.MoveNext
                ' Truncates the timestamp to midnight, so audits at 08:15 and 17:40 on the same
                ' day produce equal keys and share one day node.
                Dim dateDim As New Date(avwer.Current.AuditHeader.AuditDate.Year, avwer.Current.AuditHeader.AuditDate.Month, avwer.Current.AuditHeader.AuditDate.Day)

                If DateDictionary.ContainsKey(dateDim) Then
                    DateDictionary.Item(dateDim).Nodes.Add(avwer.Current.GetTreeNode)
                Else
                    'Add Year Node
                    If Not TreeView.Nodes.ContainsKey(dateDim.Year) Then
                        TreeView.Nodes.Add(dateDim.Year, dateDim.Year)
                    End If
                    Dim YearNode = TreeView.Nodes.Find(dateDim.Year, False)(0)
                    YearNode.ImageKey = "Year"
                    YearNode.SelectedImageKey = YearNode.ImageKey

                    'Add Month Node
                    If Not YearNode.Nodes.ContainsKey(dateDim.Month) Then
                        ' The month number stays the key, so lookups do not depend on the culture;
                        ' only the displayed month name is localised.
                        YearNode.Nodes.Add(dateDim.Month, Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetMonthName(dateDim.Month))
                    End If
                    Dim MonthNode = YearNode.Nodes.Find(dateDim.Month, False)(0)
                    MonthNode.ImageKey = "Month"
                    MonthNode.SelectedImageKey = MonthNode.ImageKey

                    'Add Day Node
                    If Not MonthNode.Nodes.ContainsKey(dateDim.Day) Then
                        MonthNode.Nodes.Add(dateDim.Day, dateDim.Day)
                    End If
                    Dim DayNode = MonthNode.Nodes.Find(dateDim.Day, False)(0)
                    DayNode.Nodes.Add(avwer.Current.GetTreeNode)
                    DayNode.ImageKey = "Day"
                    DayNode.SelectedImageKey = DayNode.ImageKey
                    ' Only day nodes are cached here; year and month nodes are found again by key
                    ' because several days share them. Groups appear in the order they first occur
                    ' in the collection, not in date order.
                    DateDictionary.Add(dateDim, DayNode)
                End If
            End While
        End Using
    End Sub

    Private Sub RefreshData_Category()

        ' Groups by the raw AuditHeader.TableName. The group's text comes from
        ' GetFriedndlyTableName of the first audit seen for that table.
        Dim CatDictionary As New Dictionary(Of String, TreeNode)

        Using avwer = AuditViewModels.GetEnumerator
            While avwer.MoveNext
                Dim TableName As String = avwer.Current.AuditHeader.TableName
                If CatDictionary.ContainsKey(TableName) Then
                    CatDictionary.Item(TableName).Nodes.Add(avwer.Current.GetTreeNode)
                Else
                    If Not TreeView.Nodes.ContainsKey(TableName) Then
                        TreeView.Nodes.Add(TableName, avwer.Current.GetFriedndlyTableName)
                    End If
                    Dim TableNode = TreeView.Nodes.Find(TableName, False)(0)
                    TableNode.ImageKey = "Category"
                    TableNode.SelectedImageKey = TableNode.ImageKey

                    TableNode.Nodes.Add(avwer.Current.GetTreeNode)

                    CatDictionary.Add(TableName, TableNode)
                End If
            End While
        End Using
    End Sub

    ''' <summary>
    ''' Gets or sets the seleccted AuditViewModel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedAuditViewModel As AuditViewModelBase
        Get
            Return _SelectedAuditViewModel
        End Get
        Set(value As AuditViewModelBase)
            If value Is Nothing Then
                TreeView.SelectedNode = Nothing
                _SelectedAuditViewModel = Nothing
                Exit Property
            End If
            ' SelectTreeNode's result is discarded, so every root is searched. The stored value
            ' changes only through AfterSelect when TreeView.SelectedNode changes, and stays as it
            ' was if no node matches.
            For Each Node As Object In TreeView.Nodes
                SelectTreeNode(value, Node)
            Next
        End Set
    End Property

    Private _SelectedAuditViewModel As AuditViewModelBase

    ''' <summary>
    ''' Depth-first search: checks the node itself, then recurses into its children, and returns
    ''' True at the first AuditTreeNode whose header ID equals the target's. Group nodes are not
    ''' AuditTreeNode, so the search passes through them.
    ''' </summary>
    Private Function SelectTreeNode(AuditVM As AuditViewModelBase, Node As TreeNode) As Boolean
        If TypeOf Node Is AuditTreeNode Then
            Dim AuditNode = DirectCast(Node, AuditTreeNode)
            If AuditNode.AuditVM.AuditHeader.AuditHeaderID = AuditVM.AuditHeader.AuditHeaderID Then
                TreeView.SelectedNode = AuditNode
                Return True
            End If
        End If

        For Each ChildNode As TreeNode In Node.Nodes
            If SelectTreeNode(AuditVM, ChildNode) Then Return True
        Next

        Return False
    End Function

#End Region

#Region "Node Selection"

    ''' <summary>
    ''' Group nodes from the fill routines carry no Tag, so selecting a year, month, day or table
    ''' clears the selection. A node tagged with anything else resolves to the nearest ancestor
    ''' tagged with a view model. The event is raised on every selection.
    ''' </summary>
    Private Sub TreeView_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        If e.Node Is Nothing Then
            _SelectedAuditViewModel = Nothing
        ElseIf e.Node.Tag Is Nothing Then
            _SelectedAuditViewModel = Nothing
        ElseIf TypeOf e.Node.Tag Is AuditViewModelBase Then
            _SelectedAuditViewModel = DirectCast(e.Node.Tag, AuditViewModelBase)
        Else

            'Find Parent Node with AuditViewModel and select the node
            Dim Parent = e.Node.Parent
            While Not Parent Is Nothing
                If TypeOf (Parent.Tag) Is AuditViewModelBase Then
                    _SelectedAuditViewModel = DirectCast(Parent.Tag, AuditViewModelBase)
                    Exit While
                End If
                Parent = Parent.Parent
            End While
        End If

        RaiseEvent SelectedAuditViewModelChanged(Me, EventArgs.Empty)
    End Sub

#End Region

End Class
