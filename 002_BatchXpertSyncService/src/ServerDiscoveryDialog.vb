Imports System.ServiceModel.Description
Imports SeldaRio.Forms

''' <summary>
''' Searches for sync servers when the dialog loads and on each button press. The search runs in a
''' background worker and lists the host and scheme of each found URI.
''' </summary>
Public Class ServerDiscoveryDialog


    Private Discovery As New SyncServerDiscoverer

    Private Sub BeginDiscovery()
        ' The button is disabled while a search runs, because calling RunWorkerAsync on a busy
        ' worker throws.
        ButtonSearch.Enabled = False
        ButtonSearch.Text = "Searching..."
        BackgroundWorkerSearch.RunWorkerAsync()
    End Sub

    Private Sub EndDiscovery()
        ' Re-invokes itself on the UI thread if called from another thread, since the button and
        ' list may only be touched there.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf EndDiscovery))
            Return
        End If

        ButtonSearch.Enabled = True
        ButtonSearch.Text = "Search"

        ' The list is rebuilt from scratch, so results from earlier searches do not linger.
        ListViewEndpoints.Items.Clear()
        For Each URI In Discovery.FoundURIs
            ListViewEndpoints.Items.Add(URI.Host).SubItems.Add(URI.Scheme)
        Next
    End Sub

    Private Sub ServerDiscoveryDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BeginDiscovery()
    End Sub

    Private Sub ButtonSearch_Click(sender As Object, e As EventArgs) Handles ButtonSearch.Click
        BeginDiscovery()
    End Sub

    Private Sub BackgroundWorkerSearch_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerSearch.DoWork
        Discovery.Find()
    End Sub

    Private Sub BackgroundWorkerSearch_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerSearch.RunWorkerCompleted
        ' Called before the error check, so the button is re-enabled and the list refreshed even
        ' when the search failed.
        EndDiscovery()
        If e.Error IsNot Nothing Then
            MessageBox.Show(Me, e.Error.Message, "Search", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
