' Starts the program with the BDE_Trend_View form as its main window.
Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BatchXpert_BDE_Trend.BDE_Trend_View
        End Sub

    End Class

End Namespace
