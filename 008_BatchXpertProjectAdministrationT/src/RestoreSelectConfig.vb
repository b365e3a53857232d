''' <summary>
''' Loads RestoreProject's backup elements into the view each time the page appears, and stores the
''' chosen ones back on RestoreProject before the base Next handling runs. The next page depends on
''' RestoreType: RestoreDestinationDirectory for ToDirectory, RestoreConfirmation for ToMachine, and
''' Nothing for any other value.
''' </summary>
Public Class RestoreSelectConfig

    Public Overrides ReadOnly Property NextPage() As WizzardPageBase
        Get
            Select Case RestoreType
                Case EnumRestoreType.ToDirectory
                    Return New RestoreDestinationDirectory
                Case EnumRestoreType.ToMachine
                    Return New RestoreConfirmation
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Friend Overrides Sub WizzardPageShown()
        MyBase.WizzardPageShown()

        RestoreConfigView.ProjectBackup = RestoreProject
    End Sub

    Protected Overrides Sub OnNextButtonClicked()

        RestoreProject.BackupElements = RestoreConfigView.GetSelectedBackupElements

        MyBase.OnNextButtonClicked()
    End Sub

End Class
