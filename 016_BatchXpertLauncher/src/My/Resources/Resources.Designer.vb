Namespace My.Resources

    ''' <summary>
    ''' The launcher's texts (Resources.resx): the names of the start-up and shutdown steps, shown as status text, and
    ''' the messages of the start-up.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("BatchXpert_Launcher.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LoadSettings() As String
            Get
                Return ResourceManager.GetString("LoadSettings")
            End Get
        End Property

        Friend ReadOnly Property CheckSettings() As String
            Get
                Return ResourceManager.GetString("CheckSettings")
            End Get
        End Property

        Friend ReadOnly Property DatabaseServerAvailability() As String
            Get
                Return ResourceManager.GetString("DatabaseServerAvailability")
            End Get
        End Property

        Friend ReadOnly Property StartingProject() As String
            Get
                Return ResourceManager.GetString("StartingProject")
            End Get
        End Property

        Friend ReadOnly Property CheckDatabaseIntegrity() As String
            Get
                Return ResourceManager.GetString("CheckDatabaseIntegrity")
            End Get
        End Property

        Friend ReadOnly Property StartingVisualization() As String
            Get
                Return ResourceManager.GetString("StartingVisualization")
            End Get
        End Property

        Friend ReadOnly Property ShuttingDownVisualiztion() As String
            Get
                Return ResourceManager.GetString("ShuttingDownVisualiztion")
            End Get
        End Property

        Friend ReadOnly Property ShuttingDownApplications() As String
            Get
                Return ResourceManager.GetString("ShuttingDownApplications")
            End Get
        End Property

        Friend ReadOnly Property ShuttingDownProject() As String
            Get
                Return ResourceManager.GetString("ShuttingDownProject")
            End Get
        End Property

        Friend ReadOnly Property SQLServerIsNotAvailable() As String
            Get
                Return ResourceManager.GetString("SQLServerIsNotAvailable")
            End Get
        End Property

        Friend ReadOnly Property VisualizationFileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("VisualizationFileDoesNotExist")
            End Get
        End Property

        Friend ReadOnly Property VelviBexInstallationMissing() As String
            Get
                Return ResourceManager.GetString("VelviBexInstallationMissing")
            End Get
        End Property

        Friend ReadOnly Property ErrorStartupVisualization() As String
            Get
                Return ResourceManager.GetString("ErrorStartupVisualization")
            End Get
        End Property

        Friend ReadOnly Property DatabasesFailedIntegrityChecks() As String
            Get
                Return ResourceManager.GetString("DatabasesFailedIntegrityChecks")
            End Get
        End Property

        Friend ReadOnly Property DatabaseRepairFailed() As String
            Get
                Return ResourceManager.GetString("DatabaseRepairFailed")
            End Get
        End Property

    End Module
End Namespace
