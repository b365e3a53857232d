Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            ' Starts the program with the default instance of the Main form.
            Me.MainForm = Global.BatchXpert_Material_Management.Main
        End Sub

    End Class

End Namespace
