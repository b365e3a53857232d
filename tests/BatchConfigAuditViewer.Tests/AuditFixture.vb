Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port, creates BatchConfig with the
''' shipped script and fills it with a small configuration (area "Production", class "Tank", phase "Dosing" with
''' the parameter "Amount", a PLC with a unit); an installation folder of its own (BX_INSTALLATION_PATH) holds the
''' BatchXpert.config that points the program at it.
''' </summary>
Public Class AuditFixture
    Implements IDisposable

    Private ReadOnly _Server As Process
    Public ReadOnly Property Root As String
    Public ReadOnly Property Port As Integer
    Public ReadOnly Property Folder As String = Path.Combine(Path.GetTempPath(), "bx-audit-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Root = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(Root, "BatchXpert.sln"))
            Root = Path.GetDirectoryName(Root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        For Each subFolder In {"sql", "install"}
            Directory.CreateDirectory(Path.Combine(Folder, subFolder))
        Next
        _Server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", Path.Combine(Root, "bin", "SqlServerStandIn.exe"), Port, Path.Combine(Folder, "sql"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        _Server.BeginOutputReadLine()
        _Server.BeginErrorReadLine()
        Try
            WaitForServer()
            RunScript(Path.Combine(Root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "BatchConfig.sql"))
            Fill()
            File.WriteAllText(Path.Combine(Folder, "install", "BatchXpert.config"),
                "<?xml version=""1.0"" encoding=""utf-8""?><configuration><applicationSettings><BatchXpert>" &
                "<setting name=""BatchConfigConnectionString""><value>" & ConnectionString() & "</value></setting>" &
                "</BatchXpert></applicationSettings></configuration>")
            System.Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", Path.Combine(Folder, "install"))
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Function ConnectionString() As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog=BatchConfig;User ID=sa;Password=StandIn1;Pooling=false", Port)
    End Function

    ''' <summary>Runs SQL on BatchConfig, with the values as @p0, @p1, ...</summary>
    Public Function Execute(sql As String, ParamArray values As Object()) As Object
        Using con As New SqlConnection(ConnectionString()), cmd As New SqlCommand(sql, con)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Sub Insert(table As String, ParamArray values As Object())
        Execute("INSERT INTO " & table & " VALUES (" & String.Join(", ", values.Select(Function(v, i) "@p" & i)) & ")", values)
    End Sub

    Private Sub Fill()
        Insert("BC_ENUMS (NO, TEXT_0, TEXT_1, TEXT_2)", 1, "On/Off", "Ein/Aus", "On/Off")
        Insert("BC_ENG_UNITS (TEXT_0, TEXT_1, TEXT_2)", "kg", "kg", "kg")
        Insert("BC_PARAM_VISU (NO, TEXT_0, TEXT_1, TEXT_2)", 0, "Standard", "Standard", "Standard")
        Insert("BC_PARAM_TYPES (NO, TEXT_0, TEXT_1, TEXT_2)", 0, "Setpoint and value", "Sollwert und Wert", "Setpoint and value")
        Insert("BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2)", 1, "Production", "Produktion", "Production")
        Insert("BC_CLASSES (NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2)", 1, 1, "Tank", "Tank", "Tank")
        Insert("BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2, COMMENT)", 1, 1, 1, "Dosing", "Dosieren", "Dosing", "")
        Insert("BC_PARAMS (ID, NO, BC_PHASE_ID, TEXT_0, TEXT_1, TEXT_2, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO, M_MATERIAL_BASIC, M_MATERIAL_TYPE, COMMENT)",
               1, 1, 1, "Amount", "Menge", "Amount", 5.0, 0.0, 100.0, "0.0", 0, 0, "kg", 1, 0, 0, "")
        Insert("BC_PLCS (NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS)", 1, "PLC 1", "SPS 1", "PLC 1", "127.0.0.1", "S7", "")
        Insert("BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, TYPE, BC_CLASS_NO)", 1, 1, "T1", "Tank 1", "Tank 1", "Tank 1", "", 0, 1)
    End Sub

    Private Sub RunScript(scriptPath As String)
        Using con As New SqlConnection(ConnectionString().Replace("Initial Catalog=BatchConfig", "Initial Catalog=master"))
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
        If Not _Server.HasExited Then _Server.Kill()
        _Server.WaitForExit()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
