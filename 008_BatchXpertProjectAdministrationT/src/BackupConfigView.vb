' Edits which backup elements a project backup file contains. A list shows the active elements, a
' property grid shows the settings of the selected element, and a drop-down offers the element
' types that can still be added. Assigning ProjectBackup, adding an element and removing one all
' end in RefreshView. RefreshView rebuilds the list and the drop-down from the current element
' collection rather than patching them item by item. The types that can be added are found by
' reflection over the assembly that declares BackupBase.
Imports System.Reflection
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.Backup.Core

Public Class BackupConfigView

#Region "Properties"
    Private _ProjectBackup As ProjectBackupFile

    ''' <summary>
    ''' Assigning a new backup first clears the list and grid for the old one, then refreshes the
    ''' view; with Nothing the toolbar is disabled.
    ''' </summary>
    Public Property ProjectBackup As ProjectBackupFile
        Set(value As ProjectBackupFile)
            ' Detach runs before the field is overwritten because it checks the old value; it
            ' clears only when an old backup existed.
            DetatchProjectBackup(_ProjectBackup)
            _ProjectBackup = value
            AttachProjectBackup(_ProjectBackup)
        End Set
        Get
            Return _ProjectBackup
        End Get
    End Property
#End Region

#Region "Methods"
    Private Sub DetatchProjectBackup(ProjectBackup As ProjectBackupFile)
        If ProjectBackup IsNot Nothing Then
            ListViewBackupElements.Items.Clear()
            PropertyGridSettings.SelectedObject = Nothing
        End If
    End Sub

    Private Sub AttachProjectBackup(ProjectBackup As ProjectBackupFile)
        RefreshView()
    End Sub

    Private Sub ErrorHandling(ex As Exception)
        MsgBox(ex.ToString)
    End Sub

    Private Sub RefreshView()
        RefreshActiveBackupElementsView()
        RefreshAvailableBackupElementView()

        ' The Add and Remove handlers use ProjectBackup without a null check, so the toolbar is
        ' disabled whenever no backup is assigned.
        ToolStripConfig.Enabled = ProjectBackup IsNot Nothing
    End Sub

    Private Sub RefreshActiveBackupElementsView()
        ListViewBackupElements.Items.Clear()
        If ProjectBackup IsNot Nothing Then
            For Each element In ProjectBackup.BackupElements
                ' Tag holds the element object itself, so selecting or removing an item works on
                ' that instance rather than on its display name.
                ListViewBackupElements.Items.Add(element.Metadata.Name).Tag = element
            Next
        End If
    End Sub

    Private Sub RefreshAvailableBackupElementView()
        ToolStripSplitButtonAdd.DropDownItems.Clear()
        ' Every BackupBase subclass in that assembly is a candidate except ZipArchiveBackup and
        ' ProjectBackupFile. A type already present is also left out, so most types can be added
        ' only once.
        For Each item In ([Assembly].GetAssembly(GetType(BackupBase)).GetTypes)
            If item.IsSubclassOf(GetType(BackupBase)) AndAlso item.Name <> GetType(ZipArchiveBackup).Name AndAlso item.Name <> GetType(ProjectBackupFile).Name AndAlso Not BackupTypeIsAlreadySelected(item) Then ToolStripSplitButtonAdd.DropDownItems.Add(item.Name).Tag = item
        Next
    End Sub

    Private Function BackupTypeIsAlreadySelected(type As Type) As Boolean
        If ProjectBackup Is Nothing Then Return False
        For Each element In ProjectBackup.BackupElements
            ' Custom directory and custom SQL backups never count as already selected, so any
            ' number of them can be added. Other types match by simple type name, not by full
            ' name.
            If Not TypeOf element Is BackupElements.CustomDirectoryBackup AndAlso Not TypeOf element Is BackupElements.CustomSqlBackup AndAlso element.GetType.Name = type.Name Then Return True
        Next
        Return False
    End Function
#End Region

#Region "Startup"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RefreshView()
    End Sub
#End Region

    Private Sub ListViewBackupElements_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewBackupElements.SelectedIndexChanged
        Try
            If ListViewBackupElements.SelectedItems.Count <= 0 Then
                PropertyGridSettings.SelectedObject = Nothing
                Return
            End If
            ' The grid edits the element object directly, so changes apply to the backup's element
            ' without any copy step.
            PropertyGridSettings.SelectedObject = ListViewBackupElements.SelectedItems(0).Tag
        Catch ex As Exception
            PropertyGridSettings.SelectedObject = Nothing
        End Try
    End Sub

    Private Sub ToolStripSplitButtonAdd_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStripSplitButtonAdd.DropDownItemClicked
        Try
            ' Tag is the Type stored when the drop-down was built. CreateInstance needs a
            ' parameterless constructor; if it throws, the error is shown and the view is still
            ' refreshed.
            Dim newBackupElement As BackupBase = CType(Activator.CreateInstance(CType(e.ClickedItem.Tag, Type)), BackupBase)
            ProjectBackup.BackupElements.Add(newBackupElement)
            RefreshView()
        Catch ex As Exception
            ErrorHandling(ex)
        Finally
            RefreshView()
        End Try
    End Sub

    Private Sub ToolStripButtonRemove_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRemove.Click
        Try
            If ListViewBackupElements.SelectedItems.Count <= 0 Then Return
            ' Only the first selected item is removed, even when several are selected.
            Dim backupElement As BackupBase = ListViewBackupElements.SelectedItems(0).Tag
            ProjectBackup.BackupElements.Remove(backupElement)
        Catch ex As Exception
            ErrorHandling(ex)
        Finally
            RefreshView()
        End Try
    End Sub

    Private Sub ToolStripSplitButtonAdd_ButtonClick(sender As Object, e As EventArgs) Handles ToolStripSplitButtonAdd.ButtonClick
        ' Clicking the button part only opens the list, so a type is always picked from the
        ' drop-down.
        ToolStripSplitButtonAdd.ShowDropDown()
    End Sub
End Class
