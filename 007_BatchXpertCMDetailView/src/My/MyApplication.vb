Namespace My

    ' Starts the program with the control-module dialog (DataBaseDetailViewDialog).
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            MainForm = New DataBaseDetailViewDialog()
        End Sub

    End Class

End Namespace
