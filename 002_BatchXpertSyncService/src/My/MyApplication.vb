Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Runs once before the main form is created, so the logging listeners and error dialogs
        ''' are set up before that form's code can log or fail.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            SeldaRio.Logging.LogManager.SetUpDefaultListeners()
            SeldaRio.Logging.LoggingForms.SetUpDefaultErrorDialogs(False)
        End Sub

        Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            ' This handler runs in the already running instance when the app is started again, and
            ' e.CommandLine holds the arguments of that new launch.
            For Each Arg As String In e.CommandLine
                ' A second launch with an argument containing "shutdown", in any case, exits this
                ' single running instance.
                If Arg.ToLower().Contains("shutdown") Then
                    ' Application.Exit closes this instance's forms, but the loop keeps going, so
                    ' each further matching argument calls it again.
                    System.Windows.Forms.Application.Exit()
                End If
            Next
        End Sub

    End Class

End Namespace
