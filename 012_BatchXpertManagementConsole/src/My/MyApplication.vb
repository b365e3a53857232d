Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BatchXpert_Management_Console.Main
        End Sub

    End Class

End Namespace
