Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The Startup event is handled before OnCreateMainForm runs, so the BatchXpert environment
        ''' is set up before the main form exists.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            SeldaRio.BatchXpert.Environment.BxApplicationBase.Init()
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BatchXpert_Management_Console.Main
        End Sub

    End Class

End Namespace
