' A list control shows a collection of ManagementSettingBase objects in a ListView, one row per
' setting with its name, current value and a state icon. Editing the public Settings collection
' drives the view: its CollectionChanged handler adds, removes or clears rows, and a dictionary
' from setting to row keeps them in step for lookups. Each row listens to its own setting's
' PropertyChanged and repaints itself, marshaling onto the ListView's thread when needed. Rows are
' grouped by either Group1 or Group2, and changing the grouping rebuilds every row.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel

Namespace Database
Public Class ManagementSettingsList
    Public Enum EnumGroupOrder
        None
        Group1
        Group2
    End Enum
    ''' <summary>
    ''' Row wrapper that subscribes to one setting's PropertyChanged. Detach must be called before
    ''' the row is dropped, so that the setting's event no longer references or updates it.
    ''' </summary>
    Private Class SettingListItem
        Inherits ListViewItem
        Private _Setting As ManagementSettingBase

        ''' <summary>
        ''' Returns False while the row is not yet in a ListView, as during construction, so
        ''' refreshes then run directly on the calling thread.
        ''' </summary>
        Private ReadOnly Property InvokeRequired As Boolean
            Get
                If (ListView Is Nothing) Then Return False
                Return ListView.InvokeRequired
            End Get
        End Property

        Public ReadOnly Property Setting As ManagementSettingBase
            Get
                Return _Setting
            End Get
        End Property

        Public Sub New(ByVal setting As ManagementSettingBase)
            _Setting = setting
            Me.Text = _Setting.Name
            ' The second column starts empty and RefreshAll fills its text. The tag keeps the
            ' value seen at construction.
            Me.SubItems.Add("").Tag = _Setting.SettingsValue
            MyBase.Tag = _Setting
            RefreshAll()

            ' The subscription is made after the initial refresh, so later value or state changes
            ' repaint the row through OnPropertyChanged.
            AddHandler _Setting.PropertyChanged, AddressOf OnPropertyChanged

        End Sub

        Public Sub Detach()
            RemoveHandler _Setting.PropertyChanged, AddressOf OnPropertyChanged
        End Sub

        Private Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
            ' Only these two property names are handled, and any other notification is ignored.
            Select Case e.PropertyName
                Case "SettingsValue"
                    RefreshSettingsValue()
                Case "State"
                    RefreshTaskState()
            End Select
        End Sub

        Private Sub RefreshSettingsValue()
            If (InvokeRequired) Then

                ' Re-enters this method on the ListView's UI thread, and Invoke blocks the caller
                ' until the repaint is done.
                ListView.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf RefreshSettingsValue))

            Else
                If (_Setting.SettingsValue Is Nothing) Then
                    Me.SubItems(1).Text = "Not Set"
                Else
                    Me.SubItems(1).Text = _Setting.SettingsValue.ToString
                End If
            End If
        End Sub

        Private Sub RefreshAll()
            Me.RefreshSettingsValue()
            Me.RefreshTaskImage()
        End Sub

        Private Sub RefreshTaskState()
            If (InvokeRequired) Then
                ListView.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf RefreshTaskState))
            Else
                RefreshTaskImage()
            End If
        End Sub

        Private Sub RefreshTaskImage()
            Select Case (_Setting.State)
                Case ManagementSettingBase.EnumTaskState.Failed
                    ' Image keys equal the enum member names and must exist in the ListView's
                    ' image list for an icon to appear.
                    Me.ImageKey = "Failed"
                Case ManagementSettingBase.EnumTaskState.Mismatch
                    Me.ImageKey = "Mismatch"
                Case ManagementSettingBase.EnumTaskState.Modified
                    Me.ImageKey = "Modified"
                Case ManagementSettingBase.EnumTaskState.OK
                    Me.ImageKey = "OK"
                Case ManagementSettingBase.EnumTaskState.Unknown
                    Me.ImageKey = "Unknown"
            End Select
        End Sub
    End Class

    Public Event SelectedItemChanged As EventHandler


    ''' <summary>
    ''' Changes reach the view only through _Settings_CollectionChanged, which keeps one row per
    ''' setting in _ItemToSettingRelation.
    ''' </summary>
    Private WithEvents _Settings As New ObservableCollection(Of ManagementSettingBase)
    ''' <summary>
    ''' A setting added twice makes the dictionary Add throw ArgumentException, so each setting may
    ''' appear only once.
    ''' </summary>
    Private _ItemToSettingRelation As New Dictionary(Of ManagementSettingBase, ListViewItem)

    ''' <summary>
    ''' Caches one ListViewGroup per group name, so rows sharing a name share a group.
    ''' </summary>
    Private _ApplicationGroups As New Dictionary(Of String, ListViewGroup)

    Private _GroupOrder As EnumGroupOrder = EnumGroupOrder.Group1

    Public Property GroupOrder As EnumGroupOrder
        Get
            Return _GroupOrder
        End Get
        Set(value As EnumGroupOrder)
            ' The list is rebuilt on every assignment, even when the value is unchanged.
            _GroupOrder = value
            ReBuildList()
        End Set
    End Property

    Public ReadOnly Property Settings As IList(Of ManagementSettingBase)
        Get
            Return _Settings
        End Get
    End Property

    Public ReadOnly Property CheckedItems As IEnumerable(Of ManagementSettingBase)
        Get
            ' Walks the collection in order and returns a new list, a snapshot that later checks
            ' do not alter.
            Dim checkedList As New List(Of ManagementSettingBase)
            For Each item As ManagementSettingBase In _Settings
                Dim listItem As ListViewItem = _ItemToSettingRelation(item)
                If (listItem.Checked) Then
                    checkedList.Add(item)
                End If
            Next
            Return checkedList
        End Get
    End Property

    Public ReadOnly Property SelectedItem As ManagementSettingBase
        Get
            ' Only the first selected row is reported, and Nothing is returned when no row is
            ' selected.
            If (Me.ListView.SelectedItems.Count = 0) Then Return Nothing
            Dim selected As SettingListItem = TryCast(Me.ListView.SelectedItems.Item(0), SettingListItem)
            If (selected IsNot Nothing) Then Return selected.Setting
            Return Nothing
        End Get
    End Property

    Private Sub _Settings_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _Settings.CollectionChanged
        Select Case (e.Action)
            Case NotifyCollectionChangedAction.Add
                For Each item In e.NewItems
                    AddItem(DirectCast(item, ManagementSettingBase))
                Next

            Case NotifyCollectionChangedAction.Remove
                For Each item In e.OldItems
                    RemoveItem(DirectCast(item, ManagementSettingBase))
                Next

            Case NotifyCollectionChangedAction.Replace
                ' A Replace is handled as removal followed by addition, so the replacement rows
                ' are appended at the end of the ListView.
                For Each item In e.OldItems
                    RemoveItem(DirectCast(item, ManagementSettingBase))
                Next
                For Each item In e.NewItems
                    AddItem(DirectCast(item, ManagementSettingBase))
                Next

            Case NotifyCollectionChangedAction.Reset
                ' Rows are detached before the dictionary is cleared, because DetachItems
                ' enumerates it. Groups are kept, so later adds reuse them.
                DetachItems()
                Me.ListView.Items.Clear()
                _ItemToSettingRelation.Clear()

            ' Moves leave the rows in place, so ListView order can differ from collection order
            ' afterwards.
            Case NotifyCollectionChangedAction.Move
                ' I think this is not needed
        End Select
    End Sub


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub ReBuildList()
        ' Groups and their cache are cleared with the rows, so a switch between Group1 and Group2
        ' starts with no groups.
        Me.ListView.Items.Clear()
        Me.ListView.Groups.Clear()
        ' Detaching happens while the dictionary still holds the rows, before it is cleared below.
        DetachItems()
        _ItemToSettingRelation.Clear()
        _ApplicationGroups.Clear()
        For Each item As ManagementSettingBase In Settings
            AddItem(item)
        Next
    End Sub

    Private Sub DetachItems()
        For Each listItem As ListViewItem In _ItemToSettingRelation.Values
            DirectCast(listItem, SettingListItem).Detach()
        Next
    End Sub

    Private Sub AddItem(ByVal setting As ManagementSettingBase)
        Dim item As New SettingListItem(setting)
        Me.ListView.Items.Add(item)
        ' With EnumGroupOrder.None neither branch runs and the row stays ungrouped. Example: under
        ' Group1 order, settings whose Group1 values are A, B, A create two groups, and A holds
        ' the first and third rows.
        Select Case (GroupOrder)
            Case EnumGroupOrder.Group1
                ' The group name is used as a dictionary key, so it must not be Nothing under this
                ' grouping.
                If Not (_ApplicationGroups.ContainsKey(setting.Group1)) Then
                    _ApplicationGroups.Add(setting.Group1, New ListViewGroup(setting.Group1))
                    ListView.Groups.Add(_ApplicationGroups(setting.Group1))
                End If
                item.Group = _ApplicationGroups(setting.Group1)

            Case EnumGroupOrder.Group2
                If Not (_ApplicationGroups.ContainsKey(setting.Group2)) Then
                    _ApplicationGroups.Add(setting.Group2, New ListViewGroup(setting.Group2))
                    ListView.Groups.Add(_ApplicationGroups(setting.Group2))
                End If
                item.Group = _ApplicationGroups(setting.Group2)
        End Select
        ' The mapping is recorded last, after the row is already in the ListView.
        _ItemToSettingRelation.Add(setting, item)
    End Sub

    Private Sub RemoveItem(ByVal setting As ManagementSettingBase)
        ' A setting that is not in the map throws KeyNotFoundException here. The row is detached
        ' before removal so the setting stops updating it.
        Dim item As ListViewItem = _ItemToSettingRelation(setting)
        DirectCast(item, SettingListItem).Detach()
        Me.ListView.Items.Remove(item)
        _ItemToSettingRelation.Remove(setting)
    End Sub

    Private Sub ListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView.SelectedIndexChanged
        ' Relays the ListView's selection change as this control's own event, and SelectedItem
        ' gives the newly selected setting.
        RaiseEvent SelectedItemChanged(Me, e)
    End Sub
End Class
End Namespace
