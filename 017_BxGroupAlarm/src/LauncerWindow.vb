' Runs the whole program from the constructor of a launcher window that is never shown. The
' command line picks either the configuration dialog or the runtime, each shown modally, and once
' they return the Load handler closes the window.
Imports SeldaRio.Logging

Public Class LauncerWindow
    Dim Log As New Logger(Me.GetType.Name)

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Try
            Log.Info("Commandline was: " & Environment.CommandLine)
            Me.Hide()
            HandleCommandline()

            InitializeComponent()

        Catch ex As Exception
            Log.Error(ex)
        End Try

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub HandleCommandline()
        ' Matched case-insensitively and only with a trailing space; any other command line,
        ' including an empty one, opens the configuration dialog.
        If Environment.CommandLine.ToLower.Contains("/e ") Then
            StartupConfig()
        ElseIf Environment.CommandLine.ToLower.Contains("/a ") Then
            StartupRuntime()
        Else
            StartupConfig()
        End If
        ' Returns at once if the runtime is not running.
        GlobalAppStatus.Runtime.StopRuntime()
    End Sub

    Sub StartupConfig()
        Dim Config As New AlarmGroupsConfigurationDialog
        Config.ShowDialog()
    End Sub

    Sub StartupRuntime()
        ' Boolean.Parse accepts only True or False, in any letter case; any other value throws,
        ' and the constructor's handler logs the exception.
        Dim oShowUI As Boolean = Boolean.Parse(GlobalAppStatus.Settings.SettingItems.Select("Key='ShowRuntimeUI'").First.Item("Value"))
        GlobalAppStatus.Runtime.StartRuntime()
        If oShowUI Then
            Dim RuntimeUI As New AlarmGroupsRuntimeDialog
            RuntimeUI.ShowDialog()
        End If
        GlobalAppStatus.Runtime.StopRuntime()
    End Sub

    Private Sub LauncerWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Close()
    End Sub
End Class
