Namespace My

    ''' <summary>
    ''' Starts the program with the main window, whose constructor first handles the command line.
    ''' </summary>
    Partial Friend Class MyApplication

        ''' <summary>
        ''' Windows authentication, several instances allowed, and the program ends when the main
        ''' form closes. SaveMySettingsOnExit = True is the flag that the Shutdown handler in
        ''' MySettings checks before it saves.
        ''' </summary>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ''' <summary>
        ''' Startup is raised before OnCreateMainForm, so the BatchXpert environment is initialised
        ''' before the Main form's constructor runs.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            SeldaRio.BatchXpert.Environment.BxApplicationBase.Init()
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BatchXpert_DB_Administration_Tool.Main
        End Sub
    End Class
End Namespace
