Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Linq
Imports SeldaRio.BatchXpert.Configuration
Imports BatchXpert_SyncService

''' <summary>
''' Sync nodes on this machine, all in a temporary folder, each with its own SQL Server stand-in (BatchConfig and
''' Material made with the shipped scripts), installation folder (BatchXpert.config), data folder and project (a
''' project file, its visualisation file and a Reports folder): node A runs in this process, node B (same project)
''' and node C (another project) run as "BatchXpert SyncService.exe". Every node lists all three in BC_STATIONS as
''' "127.0.0.1:port". B's databases are made after A's and B has one row more, so B holds the newest BatchConfig;
''' B's Reports folder holds a report. A asks its peers every 10 s for their database dates (instead of every minute).
''' </summary>
Public NotInheritable Class SyncFixture
    Implements IDisposable

    Public Shared ReadOnly TestFolder As String = Path.GetDirectoryName(GetType(SyncFixture).Assembly.Location)

    Public Class Node
        Public Folder, Name, Project As String
        Public SqlPort, SyncPort, FileTransferPort As Integer
        Public Sql, Process As Process
        ''' <summary>what its SQL Server stand-in (then the node program) printed</summary>
        Public Output As String = ""
        Public ReadOnly Property Reports As String
            Get
                Return Path.Combine(Folder, "Plant", "Reports")
            End Get
        End Property
        Public ReadOnly Property Uri As String
            Get
                Return "net.tcp://127.0.0.1:" & SyncPort & "/BatchXpert/SyncService"
            End Get
        End Property
        Public Function ConnectionString(catalog As String) As String
            Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=sa;Pooling=false;Enlist=false", SqlPort, catalog)
        End Function
    End Class

    Private ReadOnly _Root As String = Path.Combine(Path.GetTempPath(), "BatchXpertSyncServiceTests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly _Started As New List(Of Process)
    Public ReadOnly A As Node = NewNode("A", "P-1")
    Public ReadOnly B As Node = NewNode("B", "P-1")
    Public ReadOnly C As Node = NewNode("C", "P-2")
    Public ReadOnly Property Service As SyncService
    ''' <summary>what the nodes' loggers wrote in this process</summary>
    Public ReadOnly Messages As New ConcurrentQueue(Of String)

    Public Sub New()
        Try
            For Each n In {A, B, C}
                n.Sql = Start("mono", """" & Path.Combine(TestFolder, "SqlServerStandIn.exe") & """ " & n.SqlPort & " """ & Path.Combine(n.Folder, "sql") & """ """ &
                              Path.Combine(RepositoryRoot(), "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "BatchConfig.sql") & """ """ &
                              Path.Combine(RepositoryRoot(), "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "Material.sql") & """", Nothing, Sub(line) n.Output &= line & vbLf)
            Next
            For Each n In {A, B, C}
                If Not WaitFor(Function() n.Output.Contains("created database Material"), 30) Then Throw New InvalidOperationException("the SQL Server stand-in of node " & n.Name & " did not start")
                Execute(n, "INSERT INTO [PROJECT_INFORMATION] ([KEY], [VALUE]) VALUES ('PROJECT_NAME', @Project)", "@Project", n.Project)
                For Each station In {A, B, C}
                    Execute(n, "INSERT INTO [BC_STATIONS] ([ID], [STATION_MASTER_NO], [STATION_NAME], [STATION_ADRESS]) VALUES (@Id, @Id, @Name, @Name)",
                            "@Id", Array.IndexOf({A, B, C}, station) + 1, "@Name", "127.0.0.1:" & station.SyncPort)
                Next
                Thread.Sleep(1000)
            Next
            Execute(B, "INSERT INTO [BC_ENG_UNITS] ([TEXT_0], [TEXT_1]) VALUES (@Unit, @Text)", "@Unit", "hl", "@Text", "Hectolitre")
            File.WriteAllText(Path.Combine(B.Reports, "Batch 4711.txt"), "Batch 4711 report")

            ' B and C first, so that A finds them at its first look (else at the next, 20 s later), one after the other. A node
            ' that ends at its start (seen when Mono could not open the X display) is started again.
            For Each n In {B, C}
                For attempt = 1 To 3
                    n.Process = StartNode(n)
                    WaitFor(Function() n.Output.Contains("Sync Service Started") OrElse n.Process.HasExited, 30)
                    If Not n.Process.HasExited Then Exit For
                Next
            Next

            ' Node A: this process, set up like a program start of its own.
            Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", Path.Combine(A.Folder, "Installation"))
            Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(A.Folder, "Data"))
            Environment.SetEnvironmentVariable("BX_SYNC_HOST", "127.0.0.1")
            Environment.SetEnvironmentVariable("BX_SYNC_PORT", A.SyncPort.ToString())
            Environment.SetEnvironmentVariable("BX_FILETRANSFER_PORT", A.FileTransferPort.ToString())
            Trace.Listeners.Add(New QueueListener(Messages))
            _Service = New SyncService
            For Each manager In {"BatchConfigSync", "MatConfigSync"}
                CType(GetType(SyncService).GetField(manager, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(_Service), DatabaseSyncManager).ActualizationIntervall = TimeSpan.FromSeconds(10)
            Next
            _Service.Start()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>a node's folders, project and BatchXpert.config (with the SQL Server stand-in on sqlPort, else a new port)</summary>
    Public Function NewNode(name As String, project As String, Optional sqlPort As Integer = 0) As Node
        Dim n As New Node With {.Name = name, .Project = project, .Folder = Path.Combine(_Root, name), .SqlPort = If(sqlPort = 0, FreePort(), sqlPort), .SyncPort = FreePort(), .FileTransferPort = FreePort()}
        For Each folder In {"Installation", "Data", "Tmp", Path.Combine("Plant", "plant"), Path.Combine("Plant", "Reports")}
            Directory.CreateDirectory(Path.Combine(n.Folder, folder))
        Next
        File.WriteAllLines(Path.Combine(n.Folder, "Plant", "plant.gpp"), {"SysIntern:Language int 0"})
        Dim projectFile As New BatchXpertProjectFile
        projectFile.ProjectPaths.VisuFile = "plant.gpp"
        projectFile.Save(Path.Combine(n.Folder, "Plant", "Plant.bxproj"))
        Dim settings As New XElement("BatchXpert",
            Setting("BatchConfigConnectionString", n.ConnectionString("BatchConfig")),
            Setting("MaterialConnectionString", n.ConnectionString("Material")),
            Setting("BatchXpertProjectFile", Path.Combine(n.Folder, "Plant", "Plant.bxproj")))
        Call New XElement("configuration", New XElement("applicationSettings", settings)).Save(Path.Combine(n.Folder, "Installation", "BatchXpert.config"))
        Return n
    End Function

    Private Shared Function Setting(name As String, value As String) As XElement
        Return New XElement("setting", New XAttribute("name", name), New XElement("value", value))
    End Function

    ''' <summary>starts "BatchXpert SyncService.exe" as the node (each node with its own temporary folder, which keeps
    ''' its single-instance pipe apart from the others')</summary>
    Public Function StartNode(n As Node, ParamArray arguments As String()) As Process
        Return Start("mono", """" & Path.Combine(TestFolder, "BatchXpert SyncService.exe") & """ " & String.Join(" ", arguments), New Dictionary(Of String, String) From {
            {"BX_INSTALLATION_PATH", Path.Combine(n.Folder, "Installation")}, {"BX_DATA_PATH", Path.Combine(n.Folder, "Data")},
            {"BX_SYNC_HOST", "127.0.0.1"}, {"BX_SYNC_PORT", n.SyncPort.ToString()}, {"BX_FILETRANSFER_PORT", n.FileTransferPort.ToString()},
            {"TMPDIR", Path.Combine(n.Folder, "Tmp")}}, Sub(line) n.Output &= line & vbLf)
    End Function

    Private Function Start(program As String, arguments As String, environment As Dictionary(Of String, String), Optional output As Action(Of String) = Nothing) As Process
        Dim info As New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = TestFolder}
        If environment IsNot Nothing Then
            For Each pair In environment
                info.EnvironmentVariables(pair.Key) = pair.Value
            Next
        End If
        Dim p As Process = Process.Start(info)
        AddHandler p.OutputDataReceived, Sub(s, e)
                                             If e.Data IsNot Nothing AndAlso output IsNot Nothing Then output(e.Data)
                                         End Sub
        AddHandler p.ErrorDataReceived, Sub(s, e)
                                        End Sub
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        SyncLock _Started
            _Started.Add(p)
        End SyncLock
        Return p
    End Function

    Public Shared Sub Execute(n As Node, sql As String, ParamArray parameters As Object())
        Using connection As New SqlConnection(n.ConnectionString("BatchConfig")), command As New SqlCommand(sql, connection)
            For i = 0 To parameters.Length - 1 Step 2
                command.Parameters.AddWithValue(CStr(parameters(i)), parameters(i + 1))
            Next
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Scalar(n As Node, sql As String) As Object
        Using connection As New SqlConnection(n.ConnectionString("BatchConfig")), command As New SqlCommand(sql, connection)
            connection.Open()
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>polls condition every half second until it holds or the time is up</summary>
    Public Shared Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do
            Try
                If condition() Then Return True
            Catch ex As Exception
            End Try
            Thread.Sleep(500)
        Loop While Date.Now < until
        Return False
    End Function

    Private Shared ReadOnly _Ports As New HashSet(Of Integer)
    Private Shared ReadOnly _Random As New Random(Guid.NewGuid().GetHashCode())

    ''' <summary>a free port, never the same twice, below Linux's ephemeral range (32768 and up): a node binds its ports seconds
    ''' after they are chosen, and a port of that range can meanwhile become the local port of an outgoing connection</summary>
    Public Shared Function FreePort() As Integer
        Do
            Dim port As Integer = _Random.Next(20000, 32000)
            If Not _Ports.Add(port) Then Continue Do
            Try
                Dim probe As New TcpListener(IPAddress.Loopback, port)
                probe.Start()
                probe.Stop()
                Return port
            Catch ex As SocketException
            End Try
        Loop
    End Function

    Private Shared Function RepositoryRoot() As String
        Dim folder As String = TestFolder
        While Not File.Exists(Path.Combine(folder, "BatchXpert.sln"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return folder
    End Function

    Private NotInheritable Class QueueListener
        Inherits TraceListener
        Private ReadOnly _Queue As ConcurrentQueue(Of String)
        Public Sub New(queue As ConcurrentQueue(Of String))
            _Queue = queue
        End Sub
        Public Overrides Sub Write(message As String)
            _Queue.Enqueue(message)
        End Sub
        Public Overrides Sub WriteLine(message As String)
            _Queue.Enqueue(message)
        End Sub
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If _Service IsNot Nothing Then _Service.Close()
        Finally
            SyncLock _Started
                For Each p In _Started
                    Try
                        If Not p.HasExited Then p.Kill()
                        p.WaitForExit(5000)
                    Catch ex As InvalidOperationException
                    End Try
                Next
            End SyncLock
            Try
                Directory.Delete(_Root, True)
            Catch ex As IOException
            End Try
        End Try
    End Sub
End Class
