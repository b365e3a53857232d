Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports BatchXpert_Report_Creation_Helper
Imports SeldaRio.BatchXpert.DataBase

''' <summary>
''' Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port, creates BatchConfig with the
''' shipped script and configures area 1 "Brewhouse" with class 2 "Mash tun" (unit 3 "Mash tun 1" of PLC 1) and its
''' phases 1 "Heat" and 2 "Rest". The pickers of every editor read it: ReportSelectionData's BatchConfig is shared.
''' </summary>
Public Class BatchConfigFixture
    Implements IDisposable

    Private ReadOnly _Server As Process
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "bx-rch-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Property Port As Integer

    Public Sub New()
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(root, "BatchXpert.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Directory.CreateDirectory(_Folder)
        _Server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", Path.Combine(root, "bin", "SqlServerStandIn.exe"), Port, _Folder)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        _Server.BeginOutputReadLine()
        _Server.BeginErrorReadLine()
        Try
            WaitForServer()
            RunScript(Path.Combine(root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "BatchConfig.sql"))
            For Each statement In {
                "INSERT INTO BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Brewhouse', 'Sudhaus', 'Brasserie')",
                "INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0) VALUES (2, 1, 'Mash tun')",
                "INSERT INTO BC_PLCS (NO, TEXT_0, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (1, 'PLC 1', '127.0.0.1', 'S7300', 'Interface=Eth;Rack=0;Slot=3')",
                "INSERT INTO BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TYPE, BC_CLASS_NO) VALUES (1, 3, 'MT1', 'Mash tun 1', 0, 2)",
                "INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0) VALUES (10, 1, 2, 'Heat'), (11, 2, 2, 'Rest')"}
                Execute(statement)
            Next
            Dim selection As New ReportSelectionData
            selection.BatchConfig = New BatchConfig(ConnectionString("BatchConfig"))
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Function ConnectionString(catalog As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=StandIn1;Pooling=false", Port, catalog)
    End Function

    Private Sub Execute(sql As String)
        Using con As New SqlConnection(ConnectionString("BatchConfig")), cmd As New SqlCommand(sql, con)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub RunScript(scriptPath As String)
        Using con As New SqlConnection(ConnectionString("master"))
            con.Open()
            For Each batch In Regex.Split(File.ReadAllText(scriptPath), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If batch.Trim().Length > 0 Then
                    Using cmd As New SqlCommand(batch, con)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            Next
        End Using
    End Sub

    Private Sub WaitForServer()
        For i = 1 To 100
            Try
                Using client As New TcpClient()
                    client.Connect(IPAddress.Loopback, Port)
                    Return
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException("the SQL Server stand-in did not start")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not _Server.HasExited Then _Server.Kill()
            _Server.WaitForExit(5000)
        Finally
            Try
                Directory.Delete(_Folder, True)
            Catch ex As IOException
            End Try
        End Try
    End Sub
End Class
