Imports TestSupport

''' <summary>
''' Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port, creates BatchConfig with the
''' shipped script and fills it with a small configuration (area "Production", class "Tank", phase "Dosing" with
''' the parameter "Amount", a PLC with a unit); an installation folder of its own (BX_INSTALLATION_PATH) holds the
''' BatchXpert.config that points the program at it.
''' </summary>
Public Class AuditFixture
    Implements IDisposable

    Private ReadOnly _Server As New SqlStandIn(Path.Combine(Path.GetTempPath(), "bx-audit-" & Guid.NewGuid().ToString("N")), "sql")

    Public ReadOnly Property Folder As String
        Get
            Return _Server.Folder
        End Get
    End Property

    Public Sub New()
        Try
            _Server.CreateDatabases("BatchConfig")
            Fill()
            _Server.WriteBatchXpertConfig(Path.Combine(Folder, "install"), "BatchConfig")
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>Runs SQL on BatchConfig, with the values as @p0, @p1, ...</summary>
    Public Function Execute(sql As String, ParamArray values As Object()) As Object
        Return _Server.Scalar("BatchConfig", sql, values)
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

    Public Sub Dispose() Implements IDisposable.Dispose
        _Server.Dispose()
    End Sub
End Class
