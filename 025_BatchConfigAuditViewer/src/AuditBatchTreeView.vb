Imports SeldaRio.BatchXpert.DataBase
Imports System.Windows.Forms
Imports WeldeNia
Imports SeldaRio.BatchXpert.Forms
Imports System.Text
Imports SeldaRio.Logging
Imports SeldaRio.BatchXpert.Utils

''' <summary>
''' Represents the Batch config in an TreeView
''' </summary>
''' <remarks>Implements its own "construction" procedure cause parent and child nodes are build of Parent Child references.</remarks>
Public Class AuditBatchTreeView
    Private Log As Logger = New Logger(Me.GetType.Name)
    Private _AuditViewModels As IEnumerable(Of AuditViewModelBase)
    Private _AuditTreeviewImageList As ImageList
    Private MarkOnAllLoaded As EventHandler

    Public Sub New()
        ' Dieser Aufruf ist durch den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Refresh the Treeview
    ''' </summary>
    ''' <remarks>Load data from data base and put them wehtr audits</remarks>
    Public Sub RefreshTreeViewWithoutAuditData()
        Audit.BatchConfig.Load()
        ' Bulk update and BeginUpdate keep the tree from redrawing while it is cleared and
        ' refilled.
        BatchConfigTreeView.BeginBulkDataUpdate()
        BatchConfigTreeView.BeginUpdate()
        ' Clearing removes any audit nodes too, so audits must be applied again after a refresh.
        BatchConfigTreeView.Nodes.Clear()
        BatchConfigTreeView.Data = Audit.BatchConfig.DataSet
        BatchConfigTreeView.FillTreeView()
        BatchConfigTreeView.EndBulkDataUpdate()
        BatchConfigTreeView.EndUpdate()
    End Sub

    ''' <summary>
    ''' Walk all nodes and modify the last change date
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MarkLastChangeDate()
        ' If the historic data is already loaded, branches are marked now. The handler below
        ' covers data that finishes loading later.
        If AuditViewModelBase.IsAllHistoricDataLoaded Then
            BatchConfigTreeView.BeginUpdate()
            For Each node As TreeNode In BatchConfigTreeView.Nodes
                MarkLastChange(node)
            Next
            BatchConfigTreeView.EndUpdate()
        End If
        ' The handler of an earlier apply is removed first, so each load marks the branches once;
        ' Dispose removes the last one.
        RemoveHandler AuditViewModelBase.AllTreeNodesLoaded, MarkOnAllLoaded
        MarkOnAllLoaded = Sub(a, b)
                              ' BeginInvoke runs the marking on the UI thread, since
                              ' the tree may only be changed there; it does not wait,
                              ' as the event is raised under the lock that the UI
                              ' thread takes in IsAllHistoricDataLoaded.
                              Me.BeginInvoke(Sub()
                                                 BatchConfigTreeView.BeginUpdate()
                                                 For Each node As TreeNode In BatchConfigTreeView.Nodes
                                                     MarkLastChange(node)
                                                 Next
                                                 BatchConfigTreeView.EndUpdate()
                                             End Sub)
                          End Sub
        AddHandler AuditViewModelBase.AllTreeNodesLoaded, MarkOnAllLoaded
    End Sub

    ''' <summary>
    ''' Walk all subnode and modify the node text
    ''' </summary>
    ''' <param name="node">Current node</param>
    ''' <remarks></remarks>
    Private Function MarkLastChange(ByVal node As TreeNode) As List(Of AuditViewModelBase)
        Dim auditNode As AuditTreeNode
        Dim Audits As New List(Of AuditViewModelBase)
        'Keep track of the audits
        If TypeOf node Is AuditTreeNode Then
            Dim audit As AuditViewModelBase
            auditNode = CType(node, AuditTreeNode)
            audit = auditNode.AuditVM
            Audits.Add(audit)
            Return Audits
        Else
            'walk down all subnodes and keep track of all audits
            For Each item As TreeNode In node.Nodes
                Dim audits_ As List(Of AuditViewModelBase)
                audits_ = MarkLastChange(item)
                Audits.AddRange(audits_)
            Next
            'If no audits found, we are finished
            If Audits.Count = 0 Then
                ' Branches without audits keep their text and color.
                Return Audits
            End If
            'If audits found then get the last audit date

            'Sort so the latest date are the first
            Audits.Sort(Function(a As AuditViewModelBase, b As AuditViewModelBase) b.AuditHeader.AuditDate.CompareTo(a.AuditHeader.AuditDate))


            'Change the node text
            node.Text = String.Format("{0} ({1} - {2} {3})", node.Text, Audits(0).AuditHeader.AuditDate.ToShortDateString(), Audits.Distinct.Count, ltAudits.ToString)
            node.ForeColor = Drawing.Color.Blue
            Return Audits
        End If
    End Function

    Private KeyBatchTreeNodeMap As New Dictionary(Of String, List(Of CustomTreeNode))
    Private ImagesAdded As Boolean = False

    ''' <summary>
    ''' Fill the Treeview with the Audit Data
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ApplayAuidtDataToTreeview()
        ' The map is rebuilt from the current nodes, since a refresh replaces every node.
        KeyBatchTreeNodeMap.Clear()
        BatchConfigTreeView.BeginUpdate()

        For Each node As Object In BatchConfigTreeView.Nodes
            WalkBatchTreeAndBuildDirctionary(node, KeyBatchTreeNodeMap, "")
        Next

        If AuditViewModels IsNot Nothing Then
            ' Added only once, because the ImageList of the tree keeps images across calls.
            ' AuditTreeviewImageList must be set before any non-Nothing AuditViewModels is
            ' applied.
            If ImagesAdded = False Then
                ImagesAdded = True
                For Each Key As String In AuditTreeviewImageList.Images.Keys
                    BatchConfigTreeView.ImageList.Images.Add(Key, AuditTreeviewImageList.Images((Key)))
                Next
            End If

            For Each AuditVM As AuditViewModelBase In AuditViewModels
                Dim keyname As String
                Dim newTreeNode As AuditTreeNode

                ' Delete audits attach to the table's parent node. All others attach to the node
                ' of the changed row.
                If AuditVM.AuditAction = AuditViewModelBase.AuditActions.Delete Then
                    keyname = GetKeyFromTableName(AuditVM.AuditHeader.TableName)
                Else
                    keyname = String.Format("{0}.{1}", AuditVM.AuditHeader.TableName, AuditVM.AuditHeader.PrimaryKey)
                    keyname = GetKeyFromAudit(AuditVM.AuditHeader)
                End If
                If KeyBatchTreeNodeMap.ContainsKey(keyname) Then
                    For Each batchnode As CustomTreeNode In KeyBatchTreeNodeMap(keyname)
                        ' A TreeNode can have only one parent, so GetTreeNode is called for each
                        ' matching branch.
                        newTreeNode = AuditVM.GetTreeNode
                        ' Inserted at index 0 so audit nodes come before the configuration
                        ' children.
                        batchnode.Nodes.Insert(0, newTreeNode)
                    Next
                Else
                    Debug.Print("Can not find Batch tree View for {0}", AuditVM.AuditHeader.TableName)
                    ' BC_PARAM_TYPES audits without a node are dropped without logging. CM unit
                    ' and step setpoint audits are routed to their own placement.
                    If AuditVM.AuditHeader.TableName = "[dbo].[BC_UNIT_CM]" Then
                        AddCMUnitAuditToBatchTreeView(AuditVM)
                    Else
                        If AuditVM.AuditHeader.TableName <> "[dbo].[BC_PARAM_TYPES]" Then
                            If AuditVM.AuditHeader.TableName = "[dbo].[BC_STEP_SETPOINTS]" Then
                                AddRecipeParameterAuditToBatchTreeView(AuditVM)
                            Else
                                Log.Debug("Can not find Batch tree View for {0}", AuditVM.AuditHeader.TableName)
                            End If
                        End If
                    End If
                End If
            Next

            MarkLastChangeDate()
        End If
        BatchConfigTreeView.EndUpdate()
    End Sub

    Private Sub AddCMUnitAuditToBatchTreeView(ByVal AuditVM As AuditViewModelBase)
        Dim keyname As String
        Dim newTreeNode As AuditTreeNode
        ' CM unit audits have no node of their own. They are hung under the BC_Units row whose two
        ' key parts are PrimaryKey and PrimaryKey2, for example "bc_units.3.12". The key values
        ' are not lowercased here.
        keyname = String.Format("{0}.{1}.{2}", GetKeyFromTableName("BC_Units"), AuditVM.AuditHeader.PrimaryKey, AuditVM.AuditHeader.PrimaryKey2)

        If KeyBatchTreeNodeMap.ContainsKey(keyname) Then
            For Each batchnode As CustomTreeNode In KeyBatchTreeNodeMap(keyname)
                newTreeNode = AuditVM.GetTreeNode
                batchnode.Nodes.Insert(0, newTreeNode)
            Next
        Else
            Log.Debug("Can not find Batch tree View for {0}", AuditVM.AuditHeader.TableName)
        End If
    End Sub

    Private Sub AddRecipeParameterAuditToBatchTreeView(ByVal AuditVM As AuditViewModelBase)
        ' The phase is only known from RecipeParameter, so the node is placed when the audit's
        ' historic data has loaded. BeginInvoke marshals the work onto the UI thread without
        ' blocking the raising thread.
        AddHandler AuditVM.HistoricDataLoaded, Sub(sender As Object, e As EventArgs)
                                                   Me.BeginInvoke(Sub()
                                                                      Dim auditVM_ As RecipeParameterAuditVM = CType(sender, RecipeParameterAuditVM)
                                                                      Dim keyname As String
                                                                      Dim newTreeNode As AuditTreeNode

                                                                      'This action adds a node to the treenode but look like, that will not cause a dispose event which will set the node.removed Flag
                                                                      'The reason for thsi is currently unknown.
                                                                      'When the reason is found, we can remove this comment.
                                                                      keyname = String.Format("BC_STEP_PHASES.{0}", auditVM_.RecipeParameter.Item("BC_STEP_PHASE_ID"))
                                                                      ' Lowercased because every dictionary key is built
                                                                      ' in lowercase.
                                                                      keyname = keyname.ToLower

                                                                      If KeyBatchTreeNodeMap.ContainsKey(keyname) Then
                                                                          For Each batchnode As CustomTreeNode In KeyBatchTreeNodeMap(keyname)
                                                                              newTreeNode = AuditVM.GetTreeNode
                                                                              batchnode.Nodes.Insert(0, newTreeNode)
                                                                          Next
                                                                      Else
                                                                          ' A missing phase node is logged only for inserts.
                                                                          ' Other actions are silently skipped.
                                                                          If auditVM_.AuditAction = AuditViewModelBase.AuditActions.Insert Then
                                                                              Log.Debug("Can not find Batch tree View for {0}", AuditVM.AuditHeader.TableName)
                                                                          End If
                                                                      End If
                                                                  End Sub)
                                               End Sub
    End Sub


    ''' <summary>
    ''' Walks thew whole batchconfig tree and collects all nodes. 
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="Dict"></param>
    ''' <param name="keyTrack">keyTrack is used to be optimize the Dictionary. 
    ''' Audit everything we found means we must create a key for each object and we must store this key.
    ''' but in the most cases the object has more than once audit entry
    ''' and this audit entries should be concentrated on one key within the dictionatry
    ''' </param>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Private Sub WalkBatchTreeAndBuildDirctionary(ByVal node As WeldeNia.CustomTreeNode, ByVal Dict As Dictionary(Of String, List(Of WeldeNia.CustomTreeNode)), ByVal keyTrack As String)
        Dim key As String

        If node.Row IsNot Nothing Then
            ' The key is the table name followed by each primary key value in the DataTable's
            ' key-column order, lowercased. Example: a BC_UNITS row with key 7 gives "bc_units.7".
            ' GetKeyFromAudit must build the same string, or the audit finds no node.
            key = GetKeyFromBatchConfig(CType(node.Row, DataRow))
            ' keyTrack is the key of the nearest keyed ancestor. A node repeating that key is not
            ' added again, so an audit is hung once per branch. The same row elsewhere in the tree
            ' still gets its own entry.
            If Not Dict.ContainsKey(key) Then
                Dict.Add(key, New List(Of WeldeNia.CustomTreeNode)({node}))
                keyTrack = key
            ElseIf key <> keyTrack Then
                Dict.Item(key).Add(node)
                keyTrack = key
            End If
            ' The table-name key points at the parent of the first node found for that table.
            ' Delete audits are looked up by this key, because a deleted row has no node of its
            ' own.
            key = GetKeyFromTableName(node.Row.Table.TableName)
            If Not Dict.ContainsKey(key) Then
                Dict.Add(key, New List(Of WeldeNia.CustomTreeNode)({CType(node.Parent, WeldeNia.CustomTreeNode)}))
            End If
        End If

        For Each item As Object In node.Nodes
            WalkBatchTreeAndBuildDirctionary(item, Dict, keyTrack)
        Next
    End Sub

    Private Sub WalkBatchTreeAndFindAudits(ByVal node As TreeNode, ByVal list As List(Of AuditViewModelBase))
        Dim auditNode As AuditTreeNode
        Dim audit As AuditViewModelBase

        'Keep track of the audits
        If TypeOf node Is AuditTreeNode Then
            auditNode = CType(node, AuditTreeNode)
            audit = auditNode.AuditVM
            If Not list.Contains(audit) Then
                list.Add(audit)
            End If
        End If

        For Each item As Object In node.Nodes
            WalkBatchTreeAndFindAudits(item, list)
        Next
    End Sub

    Private Function GetKeyFromBatchConfig(ByVal dataRow As DataRow) As String
        Dim k As New StringBuilder
        k.Append(dataRow.Table.TableName)
        For Each col As DataColumn In dataRow.Table.PrimaryKey
            k.Append(".")
            k.Append(dataRow.Item(col.ColumnName))
        Next
        Return k.ToString.ToLower
    End Function
    Private Function GetKeyFromAudit(ByVal Audit As AuditHeader) As String
        Dim k As New StringBuilder
        k.Append(Audit.TableName)
        If Not String.IsNullOrWhiteSpace(Audit.PrimaryKey) Then
            k.Append(".")
            k.Append(Audit.PrimaryKey)
        End If
        If Not String.IsNullOrWhiteSpace(Audit.PrimaryKey2) Then
            k.Append(".")
            k.Append(Audit.PrimaryKey2)
        End If
        If Not String.IsNullOrWhiteSpace(Audit.PrimaryKey3) Then
            k.Append(".")
            k.Append(Audit.PrimaryKey3)
        End If
        If Not String.IsNullOrWhiteSpace(Audit.PrimaryKey4) Then
            k.Append(".")
            k.Append(Audit.PrimaryKey4)
        End If
        If Not String.IsNullOrWhiteSpace(Audit.PrimaryKey5) Then
            k.Append(".")
            k.Append(Audit.PrimaryKey5)
        End If
        ' Strips "[dbo]." and the brackets and skips blank key parts. Example: "[dbo].[BC_UNITS]"
        ' with PrimaryKey "7" gives "bc_units.7", matching GetKeyFromBatchConfig.
        Return k.ToString.Replace("[dbo].", "").Replace("[", "").Replace("]", "").ToLower
    End Function
    Private Function GetKeyFromTableName(ByVal tablename As String) As String
        Return tablename.Replace("[dbo].", "").Replace("[", "").Replace("]", "").ToLower
    End Function

#Region "Properties"
    ''' <summary>
    ''' Gets or Sets the Audits to display in the TreeView
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>After update the treeview will be refreshed. When Audits is set to Nothing,
    ''' only the batch configuration will be displayed </remarks>
    Public Property AuditViewModels() As IEnumerable(Of AuditViewModelBase)
        Get
            Return _AuditViewModels
        End Get
        Set(ByVal value As IEnumerable(Of AuditViewModelBase))
            ' Setting the property applies the audits to the tree at once.
            _AuditViewModels = value
            ApplayAuidtDataToTreeview()
        End Set
    End Property

    ''' <summary>
    ''' Set gets the ImageLista to display alerts Danger alerts etc
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>ImageList.Keys must be: AlertCriticalEffectIcon, AlertCriticalIcon, AlertImportantIcon, AlertInformationIcon</remarks>
    Public Property AuditTreeviewImageList() As ImageList
        Get
            Return _AuditTreeviewImageList
        End Get
        Set(ByVal value As ImageList)
            _AuditTreeviewImageList = value
        End Set
    End Property

#End Region

#Region "Properties"

    ''' <summary>
    ''' Contains the current selected AuditViewModel 
    ''' </summary>
    ''' <remarks></remarks>
    Private _SelectedAuditViewModels As IEnumerable(Of AuditViewModelBase)

    ''' <summary>
    ''' Fired when the selected audits has been changed
    ''' </summary>
    ''' <remarks></remarks>
    Public Event SelectedAuditViewModelsChanged As EventHandler

    ''' <summary>
    ''' Contains all audits of the selected Batch configuration item (Example: Recipe)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedAuditViewModels() As IEnumerable(Of AuditViewModelBase)
        Get
            Return _SelectedAuditViewModels
        End Get
    End Property

    ''' <summary>
    ''' contains the Audit for the selected Batch configuration item (Example: Parameter Audit)
    ''' </summary>
    ''' <remarks></remarks>
    Private _SelectedAuditViewModel As AuditViewModelBase

    ''' <summary>
    ''' Fired if the selected audit has been changed
    ''' </summary>
    ''' <remarks></remarks>
    Public Event SelectedAuditViewModelChanged As EventHandler

    ''' <summary>
    ''' Gets the Audit to the selected Batch configuration item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedAuditViewModel() As AuditViewModelBase
        Get
            Return _SelectedAuditViewModel
        End Get
    End Property
#End Region

    Private Sub BatchConfigTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles BatchConfigTreeView.AfterSelect
        Dim n As TreeNode
        Dim list As List(Of AuditViewModelBase)

        'Note: Don't know why, but if we write it in the AfterSelect Event,
        '      we get an error: T1<T1.GetTreeNode>d__0`1...
        '       If we load it comming from the parent we dont get that error
        '       and we are fine with it too...
        If TypeOf e.Node Is AuditTreeNode Then
            n = e.Node
        ElseIf TypeOf e.Node.Parent Is AuditTreeNode Then
            n = e.Node.Parent
        Else
            n = e.Node
        End If

        list = New List(Of AuditViewModelBase)
        ' Walks the whole subtree of the selection, so a configuration item reports every audit
        ' beneath it. Each audit appears once.
        WalkBatchTreeAndFindAudits(n, list)
        _SelectedAuditViewModels = list
        RaiseEvent SelectedAuditViewModelsChanged(Me, EventArgs.Empty)

        ' Only an audit node sets SelectedAuditViewModel. Any other selection clears it, and both
        ' events fire on every selection.
        If TypeOf n Is AuditTreeNode Then
            Dim auditNode As AuditTreeNode = CType(n, AuditTreeNode)
            _SelectedAuditViewModel = auditNode.AuditVM
        Else
            _SelectedAuditViewModel = Nothing
        End If

        RaiseEvent SelectedAuditViewModelChanged(Me, EventArgs.Empty)
    End Sub

End Class
