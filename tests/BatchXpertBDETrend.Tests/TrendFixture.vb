Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port, creates BatchConfig and BDE with
''' the shipped scripts, configures area 1 "Brewhouse" with class 2 "Mash tun" (unit 3 of PLC 1), phase 1 "Heat" with
''' parameter 1 "Temperature" and recipe 7 "Lager" whose step 1 runs that phase, and records three batches of the
''' recipe (4711, 4712, 4713 on the last three days, temperature 64.5, 66 and 65.2) through BDE_RecordBatchEvent.
''' An installation folder of its own (BX_INSTALLATION_PATH) holds the BatchXpert.config that points the program at
''' it; BX_DATA_PATH (where the trend groups are kept) is a folder of its own too.
''' </summary>
Public Class TrendFixture
    Implements IDisposable

    Private ReadOnly _Server As Process
    Public ReadOnly Property Root As String
    Public ReadOnly Property Port As Integer
    Public ReadOnly Property Folder As String = Path.Combine(Path.GetTempPath(), "bx-trend-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Property Values As Double() = {64.5, 66.0, 65.2}

    Public Sub New()
        Root = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(Root, "BatchXpert.sln"))
            Root = Path.GetDirectoryName(Root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        For Each subFolder In {"sql", "install", "data"}
            Directory.CreateDirectory(Path.Combine(Folder, subFolder))
        Next
        _Server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", Path.Combine(Root, "bin", "SqlServerStandIn.exe"), Port, Path.Combine(Folder, "sql"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        _Server.BeginOutputReadLine()
        _Server.BeginErrorReadLine()
        Try
            WaitForServer()
            For Each catalog In {"BatchConfig", "BDE"}
                RunScript(Path.Combine(Root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", catalog & ".sql"))
            Next
            FillBatchConfig()
            For i = 0 To 2
                Execute("BDE", "EXEC BDE_RecordBatchEvent @PLCNo = 1, @TelegramNo = @tel, @TimeId = @t, @UnitNo = 3, @PrId = @prid, @Charge = @charge, @ProgNo = 7, " &
                    "@Step = 1, @Phase = 1, @EventID = 1, @Parameters = @values, @LangID = 0",
                    "@tel", 10 + i, "@t", Date.Now.Date.AddDays(i - 3).AddHours(9), "@prid", 101 + i, "@charge", 4711 + i,
                    "@values", "65;" & Values(i).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            File.WriteAllText(Path.Combine(Folder, "install", "BatchXpert.config"),
                "<?xml version=""1.0"" encoding=""utf-8""?><configuration><applicationSettings><BatchXpert>" &
                "<setting name=""BDEConnectionString""><value>" & ConnectionString("BDE") & "</value></setting>" &
                "<setting name=""BatchConfigConnectionString""><value>" & ConnectionString("BatchConfig") & "</value></setting>" &
                "</BatchXpert></applicationSettings></configuration>")
            System.Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", Path.Combine(Folder, "install"))
            System.Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(Folder, "data"))
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Function ConnectionString(catalog As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=StandIn1;Pooling=false", Port, catalog)
    End Function

    Public Sub Execute(catalog As String, sql As String, ParamArray parameters As Object())
        Using con As New SqlConnection(ConnectionString(catalog)), cmd As New SqlCommand(sql, con)
            For i = 0 To parameters.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(parameters(i)), parameters(i + 1))
            Next
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub FillBatchConfig()
        For Each statement In {
            "INSERT INTO BC_LIMITS (NO, DESCRIPTION, [LIMIT]) VALUES (1, 'AreaMax', 99), (2, 'KlassMax', 999), (3, 'UnitMax', 199), (4, 'StepMax', 149), " &
                "(5, 'PhaseNoMax', 255), (6, 'ParamProPhase', 16), (7, 'PropertyMax', 32), (8, 'ParamModuleMax', 40), (9, 'UnitCount', 4), (10, 'PlcCount', 4), (11, 'AreaCount', 4)",
            "INSERT INTO BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Brewhouse', 'Sudhaus', 'Brasserie')",
            "INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (2, 1, 'Mash tun', 'Maischbottich', 'Cuve')",
            "INSERT INTO BC_PLCS (NO, TEXT_0, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (1, 'PLC 1', '127.0.0.1', 'S7300', 'Interface=Eth;Rack=0;Slot=3')",
            "INSERT INTO BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TYPE, BC_CLASS_NO) VALUES (1, 3, 'MT1', 'Mash tun 1', 0, 2)",
            "INSERT INTO BC_ENUMS (NO, TEXT_0) VALUES (1, 'Speed')",
            "INSERT INTO BC_ENG_UNITS (TEXT_0) VALUES ('°C')",
            "INSERT INTO BC_PARAM_TYPES (NO, TEXT_0) VALUES (0, 'Setp/Val')",
            "INSERT INTO BC_PARAM_VISU (NO, TEXT_0) VALUES (0, 'Standard')",
            "INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (10, 1, 2, 'Heat', 'Heizen', 'Chauffer')",
            "INSERT INTO BC_PARAMS (ID, NO, BC_PHASE_ID, TEXT_0, TEXT_1, TEXT_2, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO, M_MATERIAL_BASIC, M_MATERIAL_TYPE) " &
                "VALUES (100, 1, 10, 'Temperature', 'Temperatur', 'Temperature', 50, 0, 100, '#.#', 0, 0, '°C', 1, 0, 0)",
            "INSERT INTO BC_RECIPE_TEXT (ID, NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2, VERSION, STATUS, TYPE, CREATOR, CREATED_DATE, CHANGED_BY, CHANGED_DATE) " &
                "VALUES (1, 7, 1, 'Lager', 'Lager', 'Lager', 'V1.0', 0, 0, 'brewer', '2026-01-05', 'brewer', '2026-01-05')",
            "INSERT INTO BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO, VERSION, CHANGED_BY) VALUES (1, 7, 2, 'V1.0', 'brewer')",
            "INSERT INTO BC_STEP_PHASES (ID, NO, BC_RECIPE_ID, BC_PHASE_ID) VALUES (1000, 1, 1, 10)",
            "INSERT INTO BC_STEP_SETPOINTS (ID, BC_STEP_PHASE_ID, BC_PARAM_ID, VAL) VALUES (1, 1000, 100, 65)"}
            Execute("BatchConfig", statement)
        Next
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
                Directory.Delete(Folder, True)
            Catch ex As IOException
            End Try
        End Try
    End Sub
End Class
