' Lists Windows management settings, shows a description of the selected one and saves the checked
' ones. Activation refreshes every setting and allows editing only in an elevated process. Errors
' from saving or from changing the selection are shown in an exception dialog instead of being
' rethrown.
Imports SeldaRio.BatchXpert.Utils
Imports SeldaRio.BatchXpert.Database.SQLite

Public Class WindowsSettingsApplet

    Public Sub New()
        InitializeComponent()
        'Add the settings in its controls.
        ManagementSettingsList.Settings.Add(New FirewallSettings)
        ManagementSettingsList.Settings.Add(New PowerSettings)
    End Sub

    Public Sub HandleError(ex As Exception)
        Dim dialog As SeldaRio.Forms.ExceptionDialog = New SeldaRio.Forms.ExceptionDialog(ex)
        dialog.ShowDialog()
    End Sub

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        ' Each setting reloads its state before the selected item is redrawn.
        For Each Setting As ManagementSettingBase In ManagementSettingsList.Settings
            Setting.Refresh()

        Next
        RefreshSelectedItem()

        ' Without elevation the list and save button are disabled, so nothing can be checked or
        ' saved.
        ButtonSave.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
        ManagementSettingsList.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
    End Sub

    Private Sub ApplyAllSelected()
        ' Checked items are saved, not the selected one; if a Save throws, the loop stops and
        ' later items stay unsaved.
        For Each Setting As ManagementSettingBase In ManagementSettingsList.CheckedItems
            Setting.Save()
        Next
    End Sub

    Private Sub RefreshSelectedItem()
        If ManagementSettingsList.SelectedItem IsNot Nothing Then
            GroupBoxSetting.Text = ManagementSettingsList.SelectedItem.Name
            ' The runtime type must match exactly, so a subclass falls to Case Else and gets an
            ' empty description.
            Select Case ManagementSettingsList.SelectedItem.GetType
                Case GetType(FirewallSettings)
                    LabelDescription.Text() = ltWindowsFirewall.ToString()
                Case GetType(PowerSettings)
                    LabelDescription.Text() = ltPowerSettings.ToString()
                Case GetType(NetworkShareSetting)
                    LabelDescription.Text() = ltShareSettings.ToString()
                Case Else
                    LabelDescription.Text = ""
            End Select
        Else
            GroupBoxSetting.Text = ""
            LabelDescription.Text = ""
        End If

    End Sub

    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        Try
            ApplyAllSelected()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub ManagementSettingsList_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManagementSettingsList.SelectedItemChanged
        Try
            RefreshSelectedItem()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


End Class
