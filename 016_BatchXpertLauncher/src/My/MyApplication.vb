Namespace My

    ''' <summary>
    ''' The launcher's start: the splash form Main runs the start-up (or the shutdown) and then stays as the tray icon.
    ''' </summary>
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            SeldaRio.BatchXpert.Environment.BxApplicationBase.Init()
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.BatchXpert_Launcher.Main
        End Sub

    End Class

End Namespace
