' Runs the shared BatchXpert initialization when the Visual Basic application framework raises
' Startup.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.BatchXpert.UI.Main

Namespace My

Partial Class MyApplication
	
    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup

        ' Startup fires before the startup form is created, so initialization completes first.
        BxApplicationBase.Init()

    End Sub

End Class

End Namespace
