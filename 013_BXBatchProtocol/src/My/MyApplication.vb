Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            ' Main here is the form's default instance from My.Forms, not a new form.
            Me.MainForm = Global.BXBatchProtocol.Main
        End Sub

    End Class

End Namespace
