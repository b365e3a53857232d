Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' Starts the PLC stand-in on a free loopback port with the diagnostic lists of two networks (PROFIBUS 1 with the
''' stations 3 and 5, station 5 in error unless told otherwise; PROFINET 100 with device 1) and the SQL Server
''' stand-in with a BatchConfig whose controllers 1 and 2 both point at that PLC, with control modules on the
''' stations 3 and 5 of controller 2; points the suite's settings at it; stops both after.
''' </summary>
Public NotInheritable Class StandInsFixture
    Implements IDisposable

    Private ReadOnly _Sql As Process
    Private ReadOnly _Plc As Process
    ''' <summary>
    ''' A new GUID-named folder for each fixture instance holds the seed, the SQL data folder and
    ''' the config file. This keeps them apart from other runs, and Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "FieldbusDiagnostic.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly _SeedFile As String = Path.Combine(_Folder, "S7Plc.seed")
    ''' <summary>
    ''' The port is chosen when the field is initialised, before the constructor body runs. Both the
    ''' SQL process's command line and ConnectionString use it.
    ''' </summary>
    Private ReadOnly _SqlPort As Integer = FreePort()

    ''' <summary>
    ''' The order matters. The seed must exist before the PLC process is given its path. Both
    ''' processes must print a first line before SQL is run against them. The config file and
    ''' BX_INSTALLATION_PATH are set last, once the database is filled.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_Folder)
        WriteSeed(station5Ok:=False)
        Dim plcPort As Integer = FreePort()
        _Plc = StartProgram("S7Plc.exe", plcPort & " """ & _SeedFile & """")
        _Sql = StartProgram("SqlServerStandIn.exe", _SqlPort & " """ & Path.Combine(_Folder, "sql") & """")
        Try
            ' ReadLine blocks until the process prints its first line, and a line without
            ' "listening" aborts. The SQL process's first line is read without being checked.
            If Not _Plc.StandardOutput.ReadLine().Contains("listening") Then Throw New InvalidOperationException("The PLC stand-in did not start")
            _Sql.StandardOutput.ReadLine()
            Dim script As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BatchConfig.sql"))
            ' The script is split on lines holding only GO, because GO is a batch separator and
            ' not SQL. A batch containing CREATE DATABASE runs against master, because BatchConfig
            ' does not exist yet.
            For Each batch As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline)
                If batch.Trim().Length > 0 Then Execute(If(batch.Contains("CREATE DATABASE"), "master", "BatchConfig"), batch)
            Next
            ' Both controllers get the same address, the loopback PLC port. @p1 is used in three
            ' columns, so one text fills all three.
            For Each plc In {New Object() {1, "Boiler house"}, New Object() {2, "Mixing plant"}}
                Execute("BatchConfig", "INSERT INTO BC_PLCS (NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (@p0, @p1, @p1, @p1, @p2, @p3, NULL)",
                        plc(0), plc(1), "127.0.0.1:" & plcPort, "S7")
            Next
            ' Creates one actuator, V5, on controller 2 and station 5, with I/O address 20.0 and
            ' FBA1 address 16.0. These two addresses are why it is listed under two modules.
            Execute("BatchConfig", "INSERT INTO BC_ACT (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, MAINT_SW, MAINT_RUNTIME, MAINT_SW_VAL, MAINT_RUNTIME_VAL, COMMENT, " &
                    "IO_ADRESS, STATION_ADRESS, STATION_NAME, FBA1_IO_ADRESS, FBA2_IO_ADRESS, IO_TYPE) VALUES (2, 1, @p0, @p1, @p1, @p1, 0, 0, 0, 0, '', @p2, @p3, '', @p4, '', 0)",
                    "V5", "Outlet valve", "20.0", "5", "16.0")
            ' Each array is passed as the ParamArray itself, so its five items bind to @p0 through
            ' @p4.
            For Each din In {New Object() {1, "LS5", "Level high", "16.2", "5"}, New Object() {2, "LS3", "Level low", "0.1", "3"}}
                Execute("BatchConfig", "INSERT INTO BC_DIN (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT) " &
                        "VALUES (2, @p0, @p1, @p2, @p2, @p2, '', @p3, @p4, '', '', '')", din)
            Next
        Catch
            ' If setup fails, this stops any processes already started and deletes the folder
            ' before rethrowing. No caller ever receives the instance to dispose it.
            Dispose()
            Throw
        End Try
        File.WriteAllText(Path.Combine(_Folder, "BatchXpert.config"),
            "<configuration><applicationSettings><BatchXpert><setting name=""BatchConfigConnectionString""><value>" & ConnectionString("BatchConfig") &
            "</value></setting></BatchXpert></applicationSettings></configuration>")
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Folder)
    End Sub

    ''' <summary>
    ''' (Re)writes the PLC's diagnostic lists: station 3 has an input module (slot 4, byte 0); station 5 an input
    ''' module (slot 4, byte 16) and an output module with an error (slot 5, byte 20); LEDs SF (fast), RUN and BF1
    ''' (slow) lit. Without station lists (0x0094) no network's stations can be read. The file is replaced in one
    ''' step, so the running stand-in never reads half of it.
    ''' </summary>
    Public Sub WriteSeed(station5Ok As Boolean, Optional stationLists As Boolean = True)
        ' The same tail is appended to every station-list line after its first data byte. Station
        ' 5's state is set only by the single byte chosen in the 0294 line.
        Dim bitmap As String = " 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00"
        Dim lines As String() = {
            "CPU 0 2",
            "SZL 0095 0000 01 00 02 01 03 FE 00 00 00 00 01 02 00 00 52 00 00 16 E3 60 00 00 00 00",
            "SZL 0095 0000 64 00 02 02 07 FE 00 00 00 00 00 00 00 00 52 00 00 00 00 00 00 00 00 00",
            "SZL 0094 0001 00 01 28" & bitmap,
            "SZL 0294 0001 00 01 " & If(station5Ok, "28", "08") & bitmap,
            "SZL 0694 0001 00 01 00" & bitmap,
            "SZL 0794 0001 00 01 00" & bitmap,
            "SZL 0094 0064 00 64 02" & bitmap,
            "SZL 0294 0064 00 64 02" & bitmap,
            "SZL 0694 0064 00 64 00" & bitmap,
            "SZL 0794 0064 00 64 00" & bitmap,
            "SZL 0D91 0103 00 01 04 00 00 00 C0 00 C0 00 00 00 B4 02 00 11",
            "SZL 0D91 0105 00 01 04 00 00 10 C0 00 C0 00 00 00 B4 02 00 11",
            "SZL 0D91 0105 00 01 05 00 00 14 C0 00 C0 00 00 00 B5 03 00 11",
            "SZL 0D91 8001 00 64 00 01 01 00 C0 00 C0 00 00 00 B4 02 00 12",
            "SZL 0074 0000 00 01 01 01",
            "SZL 0074 0000 00 04 01 00",
            "SZL 0074 0000 00 05 00 00",
            "SZL 0074 0000 00 0B 01 02",
            "SZL 0074 0000 00 0C 00 00"}
        Dim temp As String = _SeedFile & ".new"
        ' When stationLists is False, only the lines starting "SZL 0094" are dropped. The 0294,
        ' 0694 and 0794 lines stay.
        File.WriteAllLines(temp, lines.Where(Function(l) stationLists OrElse Not l.StartsWith("SZL 0094")))
        ' File.Replace needs an existing destination, so the first write moves the temporary file
        ' into place instead. Passing Nothing keeps no backup copy.
        If File.Exists(_SeedFile) Then File.Replace(temp, _SeedFile, Nothing) Else File.Move(temp, _SeedFile)
    End Sub

    Private Function ConnectionString(database As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=sa", _SqlPort, database)
    End Function

    Private Sub Execute(database As String, sql As String, ParamArray values As Object())
        Using connection As New SqlConnection(ConnectionString(database))
            connection.Open()
            Dim command As New SqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the system pick a free port. The listener is stopped before returning
    ''' so the started process can bind that port.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Under Mono, the .exe is passed as the first argument to the mono launcher. Otherwise it is
    ''' started directly. Output is redirected so the constructor can read the first line.
    ''' </summary>
    Private Shared Function StartProgram(exe As String, arguments As String) As Process
        Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe)
        Dim mono As Boolean = System.Type.GetType("Mono.Runtime") IsNot Nothing
        Return Process.Start(New ProcessStartInfo(If(mono, "mono", path), If(mono, """" & path & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    ''' <summary>
    ''' Only processes still running are killed, but the code waits for both to exit so they release
    ''' the folder before it is deleted. An IOException from the delete is ignored.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In {_Plc, _Sql}
            If p IsNot Nothing AndAlso Not p.HasExited Then p.Kill()
            If p IsNot Nothing Then p.WaitForExit()
        Next
        Try
            Directory.Delete(_Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
