Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports TestSupport
Imports SeldaRio.BatchXpert.Configuration

''' <summary>
''' An installation (BX_INSTALLATION_PATH, also set for this process) whose BatchXpert.config points the suite's
''' connections at the SQL Server stand-in (SqlServerStandIn.exe, started on a free loopback port) and names a
''' project folder with a few files. The databases BDE and BatchConfig hold a table Batches with three rows;
''' Material is not made.
''' </summary>
Public Class ProjectFixture
    Inherits SqlStandIn

    ''' <summary>
    ''' Both paths sit under the base class's Folder. In VB, property initializers run right after
    ''' the MyBase.New call, so Folder is already set when these paths are computed.
    ''' </summary>
    Public ReadOnly Property Installation As String = Path.Combine(Folder, "install")
    Public ReadOnly Property Project As String = Path.Combine(Folder, "project")

    Public Sub New()
        ' The GUID in "N" format, 32 hex digits with no hyphens, gives each fixture its own
        ' temporary folder, so repeated or parallel runs never share files.
        MyBase.New(Path.Combine(Path.GetTempPath(), "ProjectAdministrationTool.Tests." & Guid.NewGuid().ToString("N")), "sql")
        Directory.CreateDirectory(Installation)

        ' Creating Recipes also creates Project itself. Notes.txt is an ordinary file at the top
        ' level, which WindowTests uses as a parent that no backup folder can be created under.
        Directory.CreateDirectory(Path.Combine(Project, "Recipes"))
        File.WriteAllText(Path.Combine(Project, "Recipes", "Mix.txt"), "mix 10 min")
        File.WriteAllText(Path.Combine(Project, "Notes.txt"), "line 1")
        Dim projectFile As String = Path.Combine(Project, "Project.bxproj")
        Dim projectSettings As New BatchXpertProjectFile()
        ' A default BatchXpertProjectFile is saved, and its path becomes the BatchXpertProjectFile
        ' setting written below.
        projectSettings.Save(projectFile)
        ' Material gets a connection string here, but the loop below creates only BDE and
        ' BatchConfig, so that database does not exist on the server.
        File.WriteAllText(Path.Combine(Installation, "BatchXpert.config"), "<configuration><applicationSettings><BatchXpert>" &
            "<setting name=""BDEConnectionString""><value>" & ConnectionString("BDE") & "</value></setting>" &
            "<setting name=""BatchConfigConnectionString""><value>" & ConnectionString("BatchConfig") & "</value></setting>" &
            "<setting name=""MaterialConnectionString""><value>" & ConnectionString("Material") & "</value></setting>" &
            "<setting name=""BatchXpertProjectFile""><value>" & projectFile & "</value></setting>" &
            "</BatchXpert></applicationSettings></configuration>")
        ' Both variables are set on this process. Tool code loaded into the tests reads them, and
        ' RunTool's child inherits them because UseShellExecute is False. The data folder is not
        ' created here.
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", Installation)
        Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(Folder, "data"))

        For Each database In {"BDE", "BatchConfig"}
            Execute("master", "CREATE DATABASE " & database)
            Execute(database, "CREATE TABLE Batches (ID int, Name nvarchar(50))")
            For id = 1 To 3
                ' Parameters go in as name/value pairs. For id = 2 this inserts (2, "Batch 2").
                Execute(database, "INSERT INTO Batches (ID, Name) VALUES (@id, @name)", "@id", id, "@name", "Batch " & id)
            Next
        Next
    End Sub

    Public Overrides Function ConnectionString(database As String) As String
        ' Pooling=false makes each Close end the server session instead of returning it to a pool.
        Return String.Format("Server=127.0.0.1,{0};Database={1};UID=sa;PWD=sa;Pooling=false", Port, database)
    End Function

    ''' <summary>
    ''' Shadows hides the base Execute only for calls typed as ProjectFixture. Pairs are read two at
    ''' a time, so an odd count fails with IndexOutOfRangeException on the missing value. The result
    ''' is ExecuteScalar's first column of the first row, or Nothing for statements without rows.
    ''' </summary>
    Public Shadows Function Execute(database As String, sql As String, ParamArray parameters As Object()) As Object
        Using connection As New SqlConnection(ConnectionString(database))
            connection.Open()
            Dim command As New SqlCommand(sql, connection)
            For i = 0 To parameters.Length - 1 Step 2
                command.Parameters.AddWithValue(CStr(parameters(i)), parameters(i + 1))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Runs the tool's command line in this installation; its exit code (-1 reads 255 under Mono).</summary>
    Public Function RunTool(ParamArray arguments As String()) As Integer
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BatchXpert Project Administration Tool.exe")
        ' Arguments are joined with spaces and not quoted, so an argument that contains a space
        ' reaches the tool as two.
        Dim line As String = String.Join(" ", arguments)
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        ' Under Mono the executable is started through the mono host. Its path is quoted because
        ' the file name contains spaces.
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & line, line)) With {.UseShellExecute = False}
        Using tool As Process = Process.Start(info)
            tool.WaitForExit()
            ' A process exit code of -1 is seen as 255 on Mono, so 255 is mapped back to -1. This
            ' also means a genuine 255 is reported as -1.
            Return If(tool.ExitCode = 255, -1, tool.ExitCode)
        End Using
    End Function
End Class

''' <summary>
''' xUnit creates one ProjectFixture for all classes marked Collection("Project") and disposes it
''' after their last test. Tests in that collection do not run in parallel.
''' </summary>
<CollectionDefinition("Project")>
Public Class ProjectCollection
    Implements ICollectionFixture(Of ProjectFixture)
End Class
