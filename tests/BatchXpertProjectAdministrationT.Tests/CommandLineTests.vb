Imports System.IO
Imports System.IO.Compression
Imports SeldaRio.SQL

''' <summary>Backup and restore from the tool's command line, as 021 and scheduled jobs call it.</summary>
<Collection("Project")>
Public Class CommandLineTests
    ''' <summary>
    ''' The Project collection shares this fixture between its classes and runs them one at a time,
    ''' so the project folder and its databases persist from one test to the next.
    ''' </summary>
    Private ReadOnly _Project As ProjectFixture

    Public Sub New(project As ProjectFixture)
        _Project = project
    End Sub

    <Fact>
    Public Sub FullBackupHoldsTheProjectFilesAndTheDatabaseRows()
        Dim backup As String = Path.Combine(_Project.Folder, "out", "Full.bxbak")
        ' The tool returns 0 on success; the quotes keep a destination path with spaces as one
        ' argument.
        Assert.Equal(0, _Project.RunTool("-backup", "-template=full", "-dest=""" & backup & """", "-silent"))

        Using archive As ZipArchive = ZipFile.OpenRead(backup)
            Dim names = archive.Entries.Select(Function(e) e.FullName).ToList()
            ' Entry names use forward slashes under numbered folders: 02 Project for the files, 01
            ' DB for one .bak per database.
            Assert.Contains("02 Project/Recipes/Mix.txt", names)
            Assert.Contains("01 DB/BatchConfig.bak", names)
            ' Material was never made, so the backup leaves it out.
            Assert.DoesNotContain("01 DB/Material.bak", names)
            ' BDE.bak is restored into a separate BdeCheck database, so the project's own BDE
            ' stays untouched while its rows are counted.
            Dim bak As String = Path.Combine(_Project.Folder, "BDE-check.bak")
            archive.GetEntry("01 DB/BDE.bak").ExtractToFile(bak, True)
            SQLTools.RestoreDatabaseFromFile(_Project.ConnectionString("BdeCheck"), bak)
        End Using
        Assert.Equal(3, CInt(_Project.Execute("BdeCheck", "SELECT COUNT(*) FROM Batches")))
    End Sub

    <Fact>
    Public Sub BackupWithAnUnknownTemplateLogsTheError()
        Dim backup As String = Path.Combine(_Project.Folder, "out", "Bogus.bxbak")
        ' An unknown template makes the tool return -1 and write the reason to its log in the data
        ' folder.
        Assert.Equal(-1, _Project.RunTool("-backup", "-template=bogus", "-dest=""" & backup & """", "-silent"))
        Dim log As String = Path.Combine(_Project.Folder, "data", "Log", "BatchXpert Project Administration Tool.log")
        Assert.Contains("Selected Template not found", File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub BackupAndRestoreTogetherAreRefused()
        Dim backup As String = Path.Combine(_Project.Folder, "out", "Both.bxbak")
        ' The two modes together return -1, and no archive is written.
        Assert.Equal(-1, _Project.RunTool("-backup", "-restore", "-template=db", "-dest=""" & backup & """", "-silent"))
        Assert.False(File.Exists(backup))
    End Sub

    <Fact>
    Public Sub RestoreBringsBackDeletedFilesAndRows()
        Dim backup As String = Path.Combine(_Project.Folder, "out", "Restore.bxbak")
        Assert.Equal(0, _Project.RunTool("-backup", "-template=full", "-dest=""" & backup & """", "-silent"))
        ' Three changes for the restore to undo: a deleted file, an overwritten file and deleted
        ' Batches rows (only ID 1 is kept).
        File.Delete(Path.Combine(_Project.Project, "Recipes", "Mix.txt"))
        File.WriteAllText(Path.Combine(_Project.Project, "Notes.txt"), "changed")
        _Project.Execute("BatchConfig", "DELETE FROM Batches WHERE ID > @id", "@id", 1)

        ' -org restores into the project's own place, and -items=all brings back both files and
        ' databases.
        Assert.Equal(0, _Project.RunTool("-restore", "-file=""" & backup & """", "-org", "-items=all", "-silent"))

        Assert.Equal("mix 10 min", File.ReadAllText(Path.Combine(_Project.Project, "Recipes", "Mix.txt")))
        Assert.Equal("line 1", File.ReadAllText(Path.Combine(_Project.Project, "Notes.txt")))
        Assert.Equal(3, CInt(_Project.Execute("BatchConfig", "SELECT COUNT(*) FROM Batches")))

        ' Into a folder, only the named elements.
        Dim folder As String = Path.Combine(_Project.Folder, "unpacked")
        ' -dir unpacks into the folder instead; with -items=project only the project files arrive,
        ' and the numbered prefixes are dropped, so 02 Project becomes Project and no DB folder is
        ' created.
        Assert.Equal(0, _Project.RunTool("-restore", "-file=""" & backup & """", "-dir", "-dest=""" & folder & """", "-items=project", "-silent"))
        Assert.True(File.Exists(Path.Combine(folder, "Project", "Recipes", "Mix.txt")))
        Assert.False(Directory.Exists(Path.Combine(folder, "DB")))
    End Sub
End Class
