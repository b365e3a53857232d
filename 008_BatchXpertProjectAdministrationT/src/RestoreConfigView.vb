' Shows the backup elements of a ProjectBackupFile as a checked list, with the selected element's
' settings in a property grid. Assigning ProjectBackup clears the list and grid for the previous
' project, then refills the list from the new one. GetSelectedBackupElements returns the elements
' behind the checked rows.
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.Backup.Core


Public Class RestoreConfigView

#Region "Properties"

    Private _ProjectBackup As ProjectBackupFile
    Public Property ProjectBackup As ProjectBackupFile
        Get
            Return _ProjectBackup
        End Get
        Set(value As ProjectBackupFile)
            ' Setting Nothing after a project clears the list and grid and leaves them empty,
            ' because AttachProjectBackup does nothing for Nothing.
            DetatchProjectBackup(_ProjectBackup)
            _ProjectBackup = value
            AttachProjectBackup(_ProjectBackup)
        End Set
    End Property

#End Region

#Region "Globals"

    Private Sub DetatchProjectBackup(ProjectBackup As ProjectBackupFile)
        If ProjectBackup IsNot Nothing Then
            Me.ListViewBackupElements.Items.Clear()
            Me.PropertyGridSettings.SelectedObject = Nothing
        End If
    End Sub

    Private Sub AttachProjectBackup(ProjectBackup As ProjectBackupFile)
        If ProjectBackup IsNot Nothing Then
            RefreshView()
        End If
    End Sub

    Private Sub ErrorHandling(ex As Exception)
        MsgBox(ex.ToString)
    End Sub

#End Region

#Region "UI"

    ''' <summary>
    ''' Returns rows that are checked and tagged with a BackupBase, in list order; rows with no tag
    ''' or another tag type are skipped.
    ''' </summary>
    Public Function GetSelectedBackupElements() As List(Of BackupBase)
        Dim results As New List(Of BackupBase)
        For Each i As ListViewItem In Me.ListViewBackupElements.Items
            If i.Tag IsNot Nothing Then
                Dim b = TryCast(i.Tag, BackupBase)
                If b IsNot Nothing Then
                    If i.Checked Then
                        results.Add(b)
                    End If
                End If
            End If
        Next
        Return results
    End Function

    Private Sub RefreshActiveBackupElementsView()
        Me.ListViewBackupElements.Items.Clear()
        For Each e In ProjectBackup.BackupElements
            Dim item = Me.ListViewBackupElements.Items.Add(e.Metadata.Name)
            item.Tag = e
            ' Elements that cannot be restored start unchecked, so GetSelectedBackupElements
            ' leaves them out unless their row becomes checked.
            item.Checked = e.CanRestore
        Next
    End Sub

    Private Sub RefreshView()
        RefreshActiveBackupElementsView()
    End Sub


    Private Sub ListViewBackupElements_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewBackupElements.SelectedIndexChanged
        If Me.ListViewBackupElements.SelectedItems.Count > 0 Then
            ' Only the first selected row is shown, and the grid edits the BackupBase object held
            ' in its Tag.
            Me.PropertyGridSettings.SelectedObject = Me.ListViewBackupElements.SelectedItems(0).Tag
        Else
            Me.PropertyGridSettings.SelectedObject = Nothing
        End If
    End Sub
#End Region
    
End Class
