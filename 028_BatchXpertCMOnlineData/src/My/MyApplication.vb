Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Runs once at startup and picks the application's main form.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BatchXpert_CM_Online_Data.Main
        End Sub

    End Class

End Namespace
