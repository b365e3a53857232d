Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports SeldaRio.BatchXpert.Configuration

''' <summary>
''' A BatchXpert installation and project for the launcher, all in a temporary folder: the SQL Server stand-in on a
''' free loopback port; a project folder "Plant" with its three database files (made with the shipped scripts, then
''' detached), PROJECT_INFORMATION naming the plant, the visualisation project plant.gpp (with its folder) and the
''' project file; the installation folder with BatchXpert.config pointing at both. The SCADA runtime stand-in
''' (Gp8Komm.exe beside the tests) is the visualisation the launcher starts, on a free port (GALDATIA_PORT). The
''' installation's "Tools/Commandline Tools" is the folder of the tests, which holds BxUpdateReportTokens.exe.
''' "BatchXpert Management Console.exe" is a small shell script that notes its start.
''' </summary>
Public NotInheritable Class LauncherFixture
    Implements IDisposable

    ''' <summary>the folder of the tests, which holds the stand-ins and the launcher</summary>
    Public Shared ReadOnly TestFolder As String = Path.GetDirectoryName(GetType(LauncherFixture).Assembly.Location)

    Private ReadOnly _Root As String = Path.Combine(Path.GetTempPath(), "BatchXpertLauncherTests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly _Sql As Process

    Public ReadOnly Property Installation As String = Path.Combine(_Root, "Installation")
    Public ReadOnly Property ProjectFolder As String = Path.Combine(_Root, "Plant")
    Public ReadOnly Property ProjectFileName As String = Path.Combine(ProjectFolder, "Plant.bxproj")
    Public ReadOnly Property SqlPort As Integer = FreePort()
    Public ReadOnly Property RuntimePort As Integer = FreePort()

    Public Sub New()
        Directory.CreateDirectory(Installation)
        Directory.CreateDirectory(Path.Combine(ProjectFolder, "Data"))
        Directory.CreateDirectory(Path.Combine(ProjectFolder, "plant"))
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", Installation)
        Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(_Root, "Data"))
        Environment.SetEnvironmentVariable("BX_VELVIBEX_BIN_PATH", TestFolder)
        Environment.SetEnvironmentVariable("GALDATIA_PORT", RuntimePort.ToString())

        _Sql = Start("SqlServerStandIn.exe", SqlPort & " """ & Path.Combine(_Root, "sql") & """")
        Try
            _Sql.StandardOutput.ReadLine()
            Dim scripts As String = Path.Combine(RepositoryRoot(), "005_SeldaRioBatchXpert", "src", "DataBase", "Sql")
            For Each database In {"BatchConfig", "BDE", "Material"}
                Dim script As String = File.ReadAllText(Path.Combine(scripts, database & ".sql")).Replace(
                    "CREATE DATABASE [" & database & "]",
                    "CREATE DATABASE [" & database & "] ON (NAME = " & database & ", FILENAME = '" & Path.Combine(ProjectFolder, "Data", database & ".mdf") & "')")
                Using connection As New SqlConnection(ConnectionString("master"))
                    connection.Open()
                    For Each batch In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                        If batch.Trim().Length > 0 Then Call New SqlCommand(batch, connection).ExecuteNonQuery()
                    Next
                    If database = "BatchConfig" Then
                        Call New SqlCommand("INSERT INTO [BatchConfig].[dbo].[PROJECT_INFORMATION] ([KEY], [VALUE]) VALUES ('CLIENT_NAME', 'Test plant'), ('PROJECT_NAME', 'P-16')", connection).ExecuteNonQuery()
                    End If
                    Call New SqlCommand("USE master; EXEC sp_detach_db '" & database & "'", connection).ExecuteNonQuery()
                End Using
            Next

            File.WriteAllLines(Path.Combine(ProjectFolder, "plant.gpp"), {"SysIntern:Language int 0"})
            Dim project As New BatchXpertProjectFile
            project.ProjectPaths.VisuFile = "plant.gpp"
            project.Save(ProjectFileName)

            Dim settings As GeneralBatchXpertSettings = GeneralBatchXpertSettings.Instance
            settings.BatchConfigConnection = ConnectionString("BatchConfig")
            settings.BdeConnection = ConnectionString("BDE")
            settings.MaterialConnection = ConnectionString("Material")
            settings.ProjectFileName = ProjectFileName
            settings.Save()

            Directory.CreateDirectory(Path.Combine(Installation, "Tools"))
            Process.Start("ln", "-s """ & TestFolder & """ """ & Path.Combine(Installation, "Tools", "Commandline Tools") & """").WaitForExit(10000)
            Script("BatchXpert Management Console.exe")
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Function ConnectionString(catalog As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=sa;Pooling=false", SqlPort, catalog)
    End Function

    ''' <summary>the arguments of each start of the script program, one line a start</summary>
    Public Function Starts(program As String) As String()
        Dim record As String = Path.Combine(Installation, program & ".starts")
        Return If(File.Exists(record), File.ReadAllLines(record), {})
    End Function

    Public Function RuntimeAnswers() As Boolean
        Try
            Using client As New TcpClient()
                client.Connect(IPAddress.Loopback, RuntimePort)
            End Using
            Return True
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ''' <summary>ends the SCADA runtime stand-in the launcher started, the stand-in's own way (/AN)</summary>
    Public Sub EndRuntime()
        If RuntimeAnswers() Then Start("Gp8Komm.exe", "/AN /PORT=" & RuntimePort).WaitForExit(10000)
    End Sub

    Private Sub Script(program As String)
        Dim file As String = Path.Combine(Installation, program)
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "echo ""$@"" >> ""$0.starts""" & vbLf)
        Process.Start("chmod", "+x """ & file & """").WaitForExit(10000)
    End Sub

    Private Shared Function RepositoryRoot() As String
        Dim folder As String = TestFolder
        While Not File.Exists(Path.Combine(folder, "BatchXpert.sln"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return folder
    End Function

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Shared Function Start(program As String, arguments As String) As Process
        Dim exe As String = Path.Combine(TestFolder, program)
        Return Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        EndRuntime()
        If Not _Sql.HasExited Then _Sql.Kill()
        _Sql.WaitForExit(5000)
        Directory.Delete(_Root, True)
    End Sub
End Class
