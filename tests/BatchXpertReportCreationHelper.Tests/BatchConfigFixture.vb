Imports TestSupport
Imports BatchXpert_Report_Creation_Helper
Imports SeldaRio.BatchXpert.DataBase

''' <summary>
''' Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port, creates BatchConfig with the
''' shipped script and configures area 1 "Brewhouse" with class 2 "Mash tun" (unit 3 "Mash tun 1" of PLC 1) and its
''' phases 1 "Heat" and 2 "Rest". The pickers of every editor read it: ReportSelectionData's BatchConfig is shared.
''' </summary>
Public Class BatchConfigFixture
    Inherits SqlStandIn

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath(), "bx-rch-" & Guid.NewGuid().ToString("N")))
        Try
            CreateDatabases("BatchConfig")
            For Each statement In {
                "INSERT INTO BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Brewhouse', 'Sudhaus', 'Brasserie')",
                "INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0) VALUES (2, 1, 'Mash tun')",
                "INSERT INTO BC_PLCS (NO, TEXT_0, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (1, 'PLC 1', '127.0.0.1', 'S7300', 'Interface=Eth;Rack=0;Slot=3')",
                "INSERT INTO BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TYPE, BC_CLASS_NO) VALUES (1, 3, 'MT1', 'Mash tun 1', 0, 2)",
                "INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0) VALUES (10, 1, 2, 'Heat'), (11, 2, 2, 'Rest')"}
                Execute("BatchConfig", statement)
            Next
            Dim selection As New ReportSelectionData
            selection.BatchConfig = New BatchConfig(ConnectionString("BatchConfig"))
        Catch
            Dispose()
            Throw
        End Try
    End Sub
End Class
