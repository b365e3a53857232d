Namespace My

    ''' <summary>
    ''' Starts the program with AppStartupHandler, which handles the command line and opens the wizard or
    ''' the advanced view; the program runs until the last open window closes.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
        End Sub

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            SeldaRio.BatchXpert.Environment.BxApplicationBase.Init()
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BatchXpert_Project_Administration_Tool.AppStartupHandler
        End Sub
    End Class
End Namespace
