Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports BatchXpert_DB_Administration_Tool
Imports SeldaRio.BatchXpert.Filesystem.BxSQLUpdate

''' <summary>The update processor on packages written here, against a server without the suite's databases.</summary>
Public Class SQLUpdateProcessorTests
    Implements IClassFixture(Of SqlStandInFixture)

    Private ReadOnly _Sql As SqlStandInFixture

    Public Sub New(sql As SqlStandInFixture)
        _Sql = sql
    End Sub

    <Fact>
    Public Sub FailedUpdateKeepsTheExcludedScriptAndDropsTheDatabaseItCreated()
        ' Store is created beforehand so the processor's connection has a catalog to open.
        _Sql.Scalar("master", "CREATE DATABASE Store")
        Dim processor As New SQLUpdateProcessor(New SqlConnection(_Sql.ConnectionString("Store")))
        Dim ended As UploaderEndedEventArgs = Nothing
        AddHandler processor.ProcessingEnded, Sub(sender, e) ended = e
        ' Only Kept.sql is excluded from the transaction. Depot.sql creates a database, and
        ' Fails.sql queries a table that does not exist, which makes the update fail.
        processor.ProcessUpdateFile(Package("Store", "Kept.sql", True, "CREATE TABLE Kept (A int)",
                                            "Depot.sql", False, "CREATE DATABASE [Depot] COLLATE Latin1_General_CI_AS",
                                            "Fails.sql", False, "SELECT * FROM Missing"))
        Assert.False(ended.Successfull)
        ' The COUNT runs without error only if the table Kept exists, so it shows that the
        ' excluded script's work outlived the failure.
        Assert.Equal(0, CInt(_Sql.Scalar("Store", "SELECT COUNT(*) FROM Kept")))
        Assert.Equal(0, CInt(_Sql.Scalar("master", "SELECT COUNT(*) FROM sys.databases WHERE name = 'Depot'")))
    End Sub

    ''' <summary>Writes an update package of the scripts given as name, excluded from the transaction, text; loads it.</summary>
    Private Function Package(name As String, ParamArray scripts As Object()) As SQLUpdateFile
        Dim file As String = Path.Combine(_Sql.Folder, name & ".bxsql")
        Dim manifest As String = "<SQLUpdate Version=""1.0.0.0"">"
        Using archive As New ZipArchive(System.IO.File.Create(file), ZipArchiveMode.Create)
            ' Scripts come in triples of name, exclusion flag and text, so their count must be a
            ' multiple of three, or scripts(i + 1) is out of range.
            For i As Integer = 0 To scripts.Length - 1 Step 3
                ' The Boolean flag is formatted into the attribute as "True" or "False".
                manifest &= String.Format("<ScriptFile Name=""{0}"" ExcludeFromTransaction=""{1}"" />", scripts(i), scripts(i + 1))
                Using writer As New StreamWriter(archive.CreateEntry(CStr(scripts(i))).Open())
                    writer.Write(scripts(i + 2))
                End Using
            Next
            Using writer As New StreamWriter(archive.CreateEntry(SQLUpdateFile.ManifestName).Open())
                writer.Write(manifest & "</SQLUpdate>")
            End Using
        End Using
        ' The archive is complete only once its Using block has disposed it, so the load comes
        ' after that block.
        Return SQLUpdateFile.LoadNew(file)
    End Function
End Class
