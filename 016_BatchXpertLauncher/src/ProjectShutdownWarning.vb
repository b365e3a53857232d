''' <summary>
''' Asks before the project is shut down from the tray menu: OK shuts it down, Cancel leaves it running.
''' </summary>
Public Class ProjectShutdownWarning
    Inherits QuestionDialog

    Public Sub New()
        MyBase.New("Shut down project", "The project will be shut down: the visualisation and the programs of the suite are closed and the databases of the project are detached. Shut down now?")
    End Sub

End Class
