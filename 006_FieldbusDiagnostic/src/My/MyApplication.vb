Namespace My

    ' Starts the program with the field-bus diagnosis window (MainForm).
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            MainForm = Global.Fieldbus_Diagnostic.MainForm
        End Sub

    End Class

End Namespace
