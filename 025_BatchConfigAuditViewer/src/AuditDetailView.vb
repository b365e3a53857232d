' Shows one audit entry: header fields go in text boxes, and each changed column becomes a list
' row with its new and old value. Setting AuditVM drops the old event handler, fills the header
' and the list, and subscribes to the new view model. The item box is filled again when the
' matching historic-data event arrives, which may come from another thread.
Imports SeldaRio.BatchXpert.Forms.AuditForm

Public Class AuditDetailView

#Region "VAR"
    Private _AuditVM As AuditViewModelBase
    ''' <summary>
    ''' Node awaited for the historic name; set back to Nothing after the first matching event, so
    ''' later events change nothing.
    ''' </summary>
    Private _TN As AuditTreeNode
#End Region

#Region "Prop"

    Public Property AuditVM As AuditViewModelBase
        Get
            Return _AuditVM
        End Get
        Set(value As AuditViewModelBase)
            ' Setting the same instance again is skipped, so no second handler is added to it.
            If _AuditVM IsNot value Then
                If _AuditVM IsNot Nothing Then RemoveHandler _AuditVM.HistoricDataLoaded, AddressOf HistoricDataLoaded
                _AuditVM = value
                RefreshHeaderDetails()
                RefreshDetails()
            End If
        End Set
    End Property

#End Region

#Region "Sub & Func"

    ''' <summary>
    ''' With a view model set, the item box first shows its current Name, which HistoricDataLoaded
    ''' may replace later; with none, every box is emptied.
    ''' </summary>
    Private Sub RefreshHeaderDetails()
        If _AuditVM IsNot Nothing Then
            Me.TextBoxDate.Text = _AuditVM.AuditHeader.AuditDate.ToString
            Me.TextBoxOperation.Text = _AuditVM.GetFriendlyOperationName()
            Me.TextBoxCategory.Text = _AuditVM.GetFriedndlyTableName()
            Me.TextBoxItem.Text = _AuditVM.Name
            Me.TextBoxUser.Text = String.Format("{0}: {1}", _AuditVM.AuditHeader.HostName, _AuditVM.AuditHeader.SysUser)
            Me.TextBoxApplication.Text = _AuditVM.AuditHeader.Application

            'In case of historic data we have to wait for the data to be loaded
            Me._TN = _AuditVM.GetTreeNode()
            ' This handler is added each time a view model is set. It is removed when the
            ' matching tree node reports that loading has finished, or when another view model is set.
            AddHandler _AuditVM.HistoricDataLoaded, AddressOf HistoricDataLoaded

        Else
            Me.TextBoxDate.Text = ""
            Me.TextBoxOperation.Text = ""
            Me.TextBoxCategory.Text = ""
            Me.TextBoxItem.Text = ""
            Me.TextBoxUser.Text = ""
            Me.TextBoxApplication.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the sender is the awaited node, under a lock on that node. It writes Name,
    ''' unsubscribes and clears _TN, so one view model updates the box once.
    ''' </summary>
    Private Sub HistoricDataLoaded(sender As Object, e As EventArgs)
        If _TN IsNot Nothing Then
            SyncLock _TN
                ' _TN is checked again inside the lock because another thread may have cleared it
                ' while this one waited.
                If _TN Is sender Then
                    If _TN IsNot Nothing Then
                        'This is the correct item to consider
                        SetItemText(_AuditVM.Name)
                        RemoveHandler _AuditVM.HistoricDataLoaded, AddressOf HistoricDataLoaded
                        _TN = Nothing
                    End If
                End If
            End SyncLock
        End If
    End Sub

    Private Delegate Sub SingleString(ByVal text As String)
    ''' <summary>
    ''' Controls may only be changed on the thread that created them, so calls from other threads
    ''' are passed to that thread through Invoke.
    ''' </summary>
    Private Sub SetItemText(ByVal text As String)
        If Me.InvokeRequired Then
            Me.Invoke(New SingleString(AddressOf SetItemText), text)
        Else
            Me.TextBoxItem.Text = text
        End If
    End Sub

    Private Sub RefreshDetails()
        'Refesh all details...
        ListView.Items.Clear()
        If _AuditVM IsNot Nothing Then
            For Each ad As AuditDetail In _AuditVM.AuditHeader.AuditDetails
                ' The first column is the friendly field name, looked up from the header's table
                ' and the detail's column; the sub-items follow the column order new, then old.
                Dim lvi As ListViewItem = ListView.Items.Add(_AuditVM.GetFriedndlyFieldName(_AuditVM.AuditHeader.TableName, ad.ColumnName))
                lvi.SubItems.Add(ad.NewValue)
                lvi.SubItems.Add(ad.OldValue)
            Next
        End If
    End Sub

    Private Sub ButtonDetail_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDetail.Click
        If _AuditVM IsNot Nothing Then
            Using rogp As New SeldaRio.Forms.ReadOnlyPropertyGridDialog(_AuditVM.AuditHeader)
                rogp.ShowDialog()
            End Using
        End If
    End Sub

#End Region

End Class
