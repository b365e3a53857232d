Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SQL Server stand-in with the shipped BatchConfig and Material schemas holding enumeration 5 "Colour"
''' (1 Red, 2 Green, 3 Blue), unit 2 of PLC 1 in class "Mixer" with recipes 7 "Bread" and 8 "Cake" (no created or
''' changed date) and the materials 1 "Flour A" and 2 "Flour B" of type 1, and the SCADA runtime stand-in with the
''' variables Plant:Colour (1), Plant:Material and Plant:Program (0), each on a free loopback port, and points the
''' library's connections and the module's interface (GALDATIA_PORT) at them; stops both after.
''' </summary>
Public NotInheritable Class StandInsFixture
    Implements IDisposable

    Private ReadOnly _Sql As New TestSupport.SqlStandIn()
    Private ReadOnly _Runtime As Process
    Private ReadOnly _DataFolder As String = Path.Combine(Path.GetTempPath(), "GPScriptExtensionTests." & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_DataFolder)
        _Sql.CreateDatabases("BatchConfig", "Material")
        _Sql.Execute("BatchConfig", "INSERT INTO BC_ENUMS (NO, TEXT_0) VALUES (5, 'Colour')")
        For Each value In {"1, 'Red'", "2, 'Green'", "3, 'Blue'"}
            _Sql.Execute("BatchConfig", "INSERT INTO BC_ENUM_VALS (BC_ENUM_NO, NO, TEXT_0) VALUES (5, " & value & ")")
        Next
        For Each statement In {"INSERT INTO BC_AREAS (NO, TEXT_0) VALUES (1, 'Bakery')", "INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0) VALUES (1, 1, 'Mixer')",
                         "INSERT INTO BC_UNITS (BC_PLC_NO, NO, TEXT_0, BC_CLASS_NO) VALUES (1, 2, 'Mixer 2', 1)",
                         "INSERT INTO BC_RECIPE_TEXT (ID, NO, BC_AREA_NO, TEXT_0, STATUS, TYPE) VALUES (1, 7, 1, 'Bread', 0, 0), (2, 8, 1, 'Cake', 0, 0)",
                         "INSERT INTO BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO) VALUES (1, 7, 1), (2, 8, 1)"}
            _Sql.Execute("BatchConfig", statement)
        Next
        For Each statement In {"INSERT INTO M_MATERIAL_BASIC (TEXT_0) VALUES ('Grain')", "INSERT INTO M_MATERIAL_TYPE (M_MATERIAL_BASIC_NO, TEXT_0) VALUES (1, 'Flour')",
                         "INSERT INTO M_MATERIAL (M_MATERIAL_TYPE_NO, TEXT_0) VALUES (1, 'Flour A'), (1, 'Flour B')"}
            _Sql.Execute("Material", statement)
        Next
        SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.BatchConfigConnection = _Sql.ConnectionString("BatchConfig")
        SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.MaterialConnection = _Sql.ConnectionString("Material")

        Dim runtimePort As Integer = FreePort()
        Dim project As String = Path.Combine(_DataFolder, "plant.gpp")
        File.WriteAllLines(project, {"$ScriptExtension:Execute string", "SysIntern:Language int 0", "Plant:Colour int 1", "Plant:Material int 0", "Plant:Program int 0"})
        Environment.SetEnvironmentVariable("GALDATIA_PORT", runtimePort.ToString())
        Environment.SetEnvironmentVariable("GALDATIA_MODULE", "ScriptExt")
        _Runtime = Start("Gp8Komm.exe", """" & project & """ /PORT=" & runtimePort)
        _Runtime.StandardOutput.ReadLine()
    End Sub

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Private Shared Function Start(program As String, arguments As String) As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program)
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Return Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Runtime.HasExited Then _Runtime.Kill()
        _Runtime.WaitForExit(5000)
        _Sql.Dispose()
        Directory.Delete(_DataFolder, True)
    End Sub
End Class
