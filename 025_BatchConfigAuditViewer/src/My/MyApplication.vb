Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Runs once at startup and chooses the application's main form.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BatchConfig_AuditViewer.Main
        End Sub

    End Class

End Namespace
