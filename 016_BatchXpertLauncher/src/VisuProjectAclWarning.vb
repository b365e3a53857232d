''' <summary>
''' Asks whether the access rights of the project folder shall be repaired, which needs administrator rights: OK repairs them, Cancel starts without.
''' </summary>
Public Class VisuProjectAclWarning
    Inherits QuestionDialog

    Public Sub New()
        MyBase.New("Access rights of the project", "The access rights of the project folder do not let the visualisation and the SQL Server use its files. Repair them now? This needs administrator rights.")
    End Sub

End Class
