Imports SeldaRio.BatchXpert.Configuration

''' <summary>
''' The project the station runs: the project file named in the settings and its contents, read only.
''' </summary>
Public Class BxProjectApplet
    Inherits Core.ManagementAppletBase

    Private LabelProjectFile As New Label With {.Dock = DockStyle.Top, .Height = 40, .Padding = New Padding(4)}
    Private PropertyGridProject As New PropertyGrid With {.Dock = DockStyle.Fill, .ToolbarVisible = False}

    Public Sub New()
        Me.Size = New Size(467, 400)
        ' The grid is added before the label so it fills what the docked label leaves.
        Me.Controls.Add(PropertyGridProject)
        Me.Controls.Add(LabelProjectFile)
    End Sub

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        ' The settings are read again on each activation.
        Dim Settings = GeneralBatchXpertSettings.Instance
        If Settings.ProjectFileLoadingFailed Then
            ' On a load failure the error message follows the file name on a second line.
            LabelProjectFile.Text = Settings.ProjectFileName & vbCrLf & Settings.ProjectFileLoadError.Message
        Else
            LabelProjectFile.Text = Settings.ProjectFileName
        End If
        PropertyGridProject.SelectedObject = Settings.ProjectFile
        ' Disabled so the project's values are shown but cannot be edited here.
        PropertyGridProject.Enabled = False
    End Sub

End Class
