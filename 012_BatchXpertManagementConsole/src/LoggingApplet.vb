' Lets the user pick the logging level in the shared general settings object and shows the log
' directory. The combo box is filled with every LoggingLevel value and bound to the settings
' singleton's LogLevel, so a selection changes only the in-memory settings until Save persists
' them. The level and Save controls are enabled only in an elevated process. Failures are shown in
' a message box.
Imports SeldaRio.Logging
Imports SeldaRio.BatchXpert


Public Class LoggingApplet
    Inherits BatchXpert_Management_Console.Core.ManagementAppletBase

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        GroupBoxLogging.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
        ButtonSave.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
    End Sub

    Private Sub HandleError(ByVal ex As Exception)
        MsgBox(ex.Message)
    End Sub

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        For Each level In [Enum].GetValues(GetType(LogManager.LoggingLevel))
            ComboBoxLogLevel.Items.Add(level)
        Next


        ' The items must be added before the binding, or the bound SelectedItem would have no
        ' matching entry to select.
        ComboBoxLogLevel.DataBindings.Add(New Binding("SelectedItem", SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance, "LogLevel"))
        TextBoxLogDirectory.Text = SeldaRio.BatchXpert.Environment.BxInstallation.GetLogfilePath
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        Try
            SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.Save()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub ButtonViewLogFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonViewLogFiles.Click
        Try
            Process.Start(SeldaRio.BatchXpert.Environment.BxApplications.LogFileViewer.ExeFilename)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
End Class
