Imports System.Data.SqlClient
Imports TestSupport

''' <summary>
''' Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port, creates BDE and BatchConfig
''' with the shipped scripts and fills BDE with three batches of yesterday (units, events, parameters, manual
''' operations, a transfer). An installation folder of its own (BX_INSTALLATION_PATH) holds the BatchXpert.config
''' that points the program at it; BX_DATA_PATH is a folder of its own too.
''' </summary>
Public Class BdeFixture
    Inherits SqlStandIn

    ''' <summary>yesterday 00:00; the batches start at 08:00, 12:00 and 16:00 of it</summary>
    Public ReadOnly Property Day As Date = Date.Today.AddDays(-1)

    ''' <summary>
    ''' Each fixture gets its own temp folder, named with a GUID without dashes, so repeated or
    ''' parallel runs never reuse each other's databases or files; the base constructor receives
    ''' that folder and "sql".
    ''' </summary>
    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath(), "bx-protocol-" & Guid.NewGuid().ToString("N")), "sql")
        ' If a setup step throws, the object is never handed back to anyone who could dispose it,
        ' so Dispose runs here to release what the base already started, and the exception is then
        ' rethrown.
        Try
            ' The databases must exist before FillBde inserts rows and before the configuration
            ' that points at them is written.
            CreateDatabases("BatchConfig", "BDE")
            FillBde()
            WriteBatchXpertConfig(Path.Combine(Folder, "install"), "BDE", "BatchConfig")
            Directory.CreateDirectory(Path.Combine(Folder, "data"))
            ' This is set for the whole process, so every later step in the process that reads
            ' BX_DATA_PATH uses this fixture's data folder.
            System.Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(Folder, "data"))
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the highest ID in a table and is called right after an insert to get the new row's
    ''' identity; this holds only while nothing else inserts into that table at the same time.
    ''' </summary>
    Private Function LastId(table As String) As Integer
        Using con As New SqlConnection(ConnectionString("BDE")), cmd As New SqlCommand("SELECT MAX(ID) FROM " & table, con)
            con.Open()
            Return Convert.ToInt32(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Writes one batch row keyed by prid, one unit (number 3) and two phases of it: "Heat" 10
    ''' minutes after start, with a mash temperature of 64.5 against a setpoint of 65, and "Rest" at
    ''' 50 minutes. For example, prid 101 starting at 08:00 gets phases at 08:10 and 08:50.
    ''' </summary>
    Private Sub AddBatch(prid As Integer, charge As Integer, progNo As Integer, program As String, start As Date, unitName As String)
        Execute("BDE", "INSERT INTO BDE_CHARGE (PRID, CHARGE, AREA_NO, PROG_NO, PLC_NO, TIME_ID, AREA_TEXT_0, PROG_TEXT_0, BATCH_NAME, BATCH_TYPE) " &
            "VALUES (@p, @c, 1, @n, 1, @t, 'Brewhouse', @prog, @prog, 0)", "@p", prid, "@c", charge, "@n", progNo, "@t", start, "@prog", program)
        Execute("BDE", "INSERT INTO BDE_UNIT (BDE_CHARGE_PRID, UNIT_NO, PLC_NO, TIME_ID, INFO_ID, UNIT_TEXT_0, CLASS_NO, IS_RUNNING, TYPE) " &
            "VALUES (@p, 3, 1, @t, '1', @u, 2, 0, 0)", "@p", prid, "@t", start, "@u", unitName)
        ' The unit's ID is the foreign key of its phases, so it is read back before they are
        ' inserted.
        Dim unit = LastId("BDE_UNIT")
        Execute("BDE", "INSERT INTO BDE_VAL (BDE_UNIT_ID, TIME_ID, STEP_NO, PHASE_NO, INFO_ID, PHASE_TEXT_0, TELEGR_NO) VALUES (@u, @t, 1, 4, 1, 'Heat', '11')",
            "@u", unit, "@t", start.AddMinutes(10))
        ' Only the first phase gets a parameter, so each batch ends up with exactly one parameter
        ' row.
        Dim val = LastId("BDE_VAL")
        Execute("BDE", "INSERT INTO BDE_VAL_PARAM (PARAM_TYPE, PARAM_VAL, PARAM_SP, PARAM_TEXT_0, PARAM_UNIT_0, PARAM_NO, BDE_VAL_ID) VALUES (0, 64.5, 65, 'Mash temperature', '°C', 2, @v)", "@v", val)
        Execute("BDE", "INSERT INTO BDE_VAL (BDE_UNIT_ID, TIME_ID, STEP_NO, PHASE_NO, INFO_ID, PHASE_TEXT_0, TELEGR_NO) VALUES (@u, @t, 2, 5, 1, 'Rest', '12')",
            "@u", unit, "@t", start.AddMinutes(50))
    End Sub

    ''' <summary>
    ''' Every manual operation is on PLC 1, object 3, and changes a value from 0 to 1 at step 1,
    ''' phase 4, with the same user and station; only the telegram, time, batch, object code and
    ''' text differ.
    ''' </summary>
    Private Sub AddManualOperation(telegram As Integer, time As Date, prid As Integer, objCode As String, text As String)
        Execute("BDE", "INSERT INTO BDE_MANUAL_OP (TELEGR_NO, TIME_ID, PLC_NO, OBJ_NO, OBJ_CODE, OBJ_TYPE, PRID, CHARGE, STEP, PHASE_NO, VAL_OLD, VAL_NEW, EVENT_ID, OBJ_TEXT_0, USER_NAME, STATION_NAME) " &
            "VALUES (@tel, @t, 1, 3, @code, 'ACT', @p, 0, 1, 4, 0, 1, 1, @text, 'brewer', 'OS1')", "@tel", telegram, "@t", time, "@code", objCode, "@p", prid, "@text", text)
    End Sub

    ''' <summary>
    ''' Batches 101, 102 and 103 start at 08:00, 12:00 and 16:00. V101 and M202 belong to batch 101
    ''' and P303 to batch 102. One transfer of 1200 l goes from 101 into 103 at 09:00.
    ''' </summary>
    Private Sub FillBde()
        AddBatch(101, 4711, 7, "Lager", Day.AddHours(8), "Mash tun")
        AddBatch(102, 4712, 8, "Pils", Day.AddHours(12), "Mash tun")
        AddBatch(103, 4713, 9, "Fermentation", Day.AddHours(16), "Fermenter")
        AddManualOperation(901, Day.AddHours(8).AddMinutes(20), 101, "V101", "Inlet valve")
        AddManualOperation(902, Day.AddHours(8).AddMinutes(40), 101, "M202", "Agitator")
        AddManualOperation(903, Day.AddHours(12).AddMinutes(30), 102, "P303", "Wort pump")
        Execute("BDE", "INSERT INTO BDE_BATCH_TRANSFER (STATUS, SOURCE_PRID, DEST_PRID, SOURCE_START_ID, SOURCE_END_ID, DEST_START_ID, DEST_END_ID, " &
            "TRANSFER_TYPE, TIME_ID_START, TIME_ID_END, VAL, SHARE, ENG_UNIT, MATERIAL_TEXT_0, MATERIAL_TYPE_TEXT_0, MATERIAL_BASIC_TEXT_0) " &
            "VALUES (1, 101, 103, 1, 10, 1, 10, 1, @t, @t, 1200, 1, 'l', 'Lager wort', 'Wort', 'Wort')", "@t", Day.AddHours(9))
    End Sub
End Class

''' <summary>
''' Test classes marked Collection("Bde") share one BdeFixture, created once for all of them.
''' </summary>
<CollectionDefinition("Bde")>
Public Class BdeCollection
    Implements ICollectionFixture(Of BdeFixture)
End Class
