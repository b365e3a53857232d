''' <summary>
''' Shows a list view of the runtime's alarm groups with their six status values and keeps it
''' current while open. Each row is a nested ListViewItem that subscribes to its group's
''' PropertyChanged and rewrites its own cells. Rows are detached before every clear, so no group
''' keeps calling into removed rows. The list is rebuilt on load, when Runtime is assigned, and when
''' the form becomes visible again with an empty list, as happens after closing has cleared it.
''' </summary>
Public Class AlarmGroupsRuntimeDialog

    ''' <summary>
    ''' Defaults to the shared runtime, which GlobalAppStatus creates on first access.
    ''' </summary>
    Private _Runtime As AlarmGroupRuntime = GlobalAppStatus.Runtime

    Public Property Runtime As AlarmGroupRuntime
        Get
            Return _Runtime
        End Get
        Set(value As AlarmGroupRuntime)
            _Runtime = value
            RefreshData()
        End Set
    End Property

    Private Class AlarmGroupStatusListViewItem
        Inherits ListViewItem
        Private AGStatus As AlarmGroupStatus

        Public Sub New(AG As AlarmGroupStatus)
            AGStatus = AG
            Me.Text = AG.ConigItem.TEXT_0
            Me.SubItems.Add(AG.Gal)
            Me.SubItems.Add(AG.Gals)
            Me.SubItems.Add(AG.Sim)
            Me.SubItems.Add(AG.Ign)
            Me.SubItems.Add(AG.OpMsg)
            Me.SubItems.Add(AG.Warning)

            AddHandler AG.PropertyChanged, AddressOf OnControlModule_PropertyChanged
        End Sub

        Public Sub Detach()
            RemoveHandler AGStatus.PropertyChanged, AddressOf OnControlModule_PropertyChanged
        End Sub

        ''' <summary>
        ''' Rewrites all six cells on any property change; index 0 is the item's own Text, so cells
        ''' 1 to 6 follow the order in which the constructor added them.
        ''' </summary>
        Private Sub Refresh()
            SubItems(1).Text = AGStatus.Gal
            SubItems(2).Text = AGStatus.Gals
            SubItems(3).Text = AGStatus.Sim
            SubItems(4).Text = AGStatus.Ign
            SubItems(5).Text = AGStatus.OpMsg
            SubItems(6).Text = AGStatus.Warning
        End Sub

        Private Sub OnControlModule_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
            ' Events may come from a non-UI thread; Invoke runs Refresh on the list's thread and
            ' waits for it to finish. An item not yet in a list is refreshed directly.
            If ListView IsNot Nothing AndAlso ListView.InvokeRequired Then
                ListView.Invoke(New MethodInvoker(AddressOf Me.Refresh))
            Else
                Refresh()
            End If
        End Sub

    End Class


    Private Sub RefreshData()
        DetachItems()
        ListView.Items.Clear()
        If Runtime IsNot Nothing Then
            For Each ag In Runtime.AlarmGroups
                ListView.Items.Add(New AlarmGroupStatusListViewItem(ag))
            Next
        End If
    End Sub

    Private Sub AlarmGroupsRuntimeDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshData()
    End Sub

    Private Sub DetachItems()
        For Each item As ListViewItem In ListView.Items
            Dim agItem = TryCast(item, AlarmGroupStatusListViewItem)
            If agItem IsNot Nothing Then agItem.Detach()
        Next
    End Sub

    Private Sub AlarmGroupsRuntimeDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        DetachItems()
        ListView.Items.Clear()
    End Sub

    Private Sub AlarmGroupsRuntimeDialog_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Visible AndAlso ListView.Items.Count = 0 Then
            RefreshData()
        End If
    End Sub
End Class
