''' <summary>
''' Warns that the SQL Server is newer than the one the project's database files were last started on: attaching them upgrades the files for good. OK goes on, Cancel stops the start-up.
''' </summary>
Public Class ProjectSQLUpgradeWarning
    Inherits QuestionDialog

    Public Sub New(ByVal serverVersion As Version, ByVal fileVersion As Version)
        MyBase.New("SQL Server upgrade", String.Format("The SQL Server (version {0}) is newer than the server the database files of the project were last started on (version {1}). Starting the project upgrades the files, which cannot be undone. Go on?", serverVersion, fileVersion))
    End Sub

End Class
