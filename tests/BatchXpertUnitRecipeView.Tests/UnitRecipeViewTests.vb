Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports BatchXpert_UnitRecipeView
Imports SeldaRio.PLC.S7

''' <summary>
''' UnitSequenceView on a BatchConfig database in the SQL Server stand-in (BatchXpert.config of a temporary installation
''' folder points at it) with unit 2 of class "Reactor" (recipe 5: Filling, Heating, Draining) in PLC 1, a PLC
''' stand-in started here whose unit 2 runs program 5 in step 1.
''' </summary>
Public Class UnitRecipeViewTests
    Implements IClassFixture(Of SqlStandInFixture), IDisposable

    Private ReadOnly _Plc As Process
    Private ReadOnly _PlcPort As Integer
    ''' <summary>
    ''' Per-instance folder, unique through a GUID, used as installation folder; it holds the seed
    ''' file and BatchXpert.config and is deleted with its contents in Dispose.
    ''' </summary>
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "BatchXpertUnitRecipeView.Tests." & Guid.NewGuid().ToString("N"))

    Public Sub New(sql As SqlStandInFixture)
        Directory.CreateDirectory(_Folder)
        ' Binding to port 0 makes the system pick a free loopback port. The listener is stopped at
        ' once so S7Plc.exe can bind that port itself.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        _PlcPort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' Unit 2 (DB26 from byte 32): Run, program 5, step 1.
        File.WriteAllLines(Path.Combine(_Folder, "plc.seed"), {"CPU 0 2", "DB 26 64", "DATA 26 32 00 00 00 00 01 00 00 05 00 01 00 01"})
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "S7Plc.exe")
        Dim arguments As String = _PlcPort & " """ & Path.Combine(_Folder, "plc.seed") & """"
        ' Mono.Runtime exists only under Mono. There the program is started through the mono host
        ' with its quoted path as first argument; elsewhere it is started directly.
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        _Plc = Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until S7Plc.exe writes its first output line, so nothing below connects to the
        ' PLC before that.
        _Plc.StandardOutput.ReadLine()

        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries to the folder holding BatchXpert.sln. Trimming the
        ' trailing separator first makes GetDirectoryName return the parent rather than the same
        ' folder.
        While Not File.Exists(Path.Combine(root, "BatchXpert.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        ' Dropping the database gives every test instance a freshly built schema holding only the
        ' rows inserted below.
        sql.Query("master", "IF DB_ID('BatchConfig') IS NOT NULL DROP DATABASE BatchConfig")
        ' GO is a batch separator of the SQL tools, not T-SQL, so the script is split at lines
        ' holding only GO. Multiline makes ^ and $ match at each line.
        For Each batch As String In Regex.Split(File.ReadAllText(Path.Combine(root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "BatchConfig.sql")), "^\s*GO\s*$", RegexOptions.Multiline)
            ' Blank pieces are skipped. The batch creating the database runs against master
            ' because BatchConfig does not exist yet; every other batch runs against BatchConfig.
            If batch.Trim().Length > 0 Then sql.Query(If(batch.Contains("CREATE DATABASE"), "master", "BatchConfig"), batch)
        Next
        ' The chain the view resolves: unit 2 on PLC 1 has class 1, recipe ID 1 ties recipe number
        ' 5 ("Standard batch") to class 1, and its step phases 1 to 3 point at Filling, Heating
        ' and Draining. PLC 1's address carries the port picked above.
        For Each statement As String In {
            "INSERT INTO BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Production', 'Produktion', 'Production')",
            "INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 1, 'Reactor', 'Reaktor', 'Reactor')",
            "INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 1, 1, 'Filling', 'Fuellen', 'Filling')",
            "INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (2, 2, 1, 'Heating', 'Heizen', 'Heating')",
            "INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (3, 3, 1, 'Draining', 'Entleeren', 'Draining')",
            "INSERT INTO BC_RECIPE_TEXT (ID, NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 5, 1, 'Standard batch', 'Standardcharge', 'Standard batch')",
            "INSERT INTO BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO) VALUES (1, 5, 1)",
            "INSERT INTO BC_STEP_PHASES (ID, NO, BC_RECIPE_ID, BC_PHASE_ID) VALUES (1, 1, 1, 1)",
            "INSERT INTO BC_STEP_PHASES (ID, NO, BC_RECIPE_ID, BC_PHASE_ID) VALUES (2, 2, 1, 2)",
            "INSERT INTO BC_STEP_PHASES (ID, NO, BC_RECIPE_ID, BC_PHASE_ID) VALUES (3, 3, 1, 3)",
            "INSERT INTO BC_PLCS (NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (1, 'PLC 1', 'SPS 1', 'PLC 1', '127.0.0.1:" & _PlcPort & "', 'S7300', 'Interface=Eth;Rack=0;Slot=2')",
            "INSERT INTO BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, TYPE, BC_CLASS_NO) VALUES (1, 2, 'R2', 'Reactor 2', 'Reaktor 2', 'Reactor 2', 0, 1)"}
            sql.Query("BatchConfig", statement)
        Next
        ' Escape turns characters of the connection string such as & or < into entities, so the
        ' XML stays well-formed.
        File.WriteAllText(Path.Combine(_Folder, "BatchXpert.config"), "<configuration><applicationSettings><BatchXpert><setting name=""BatchConfigConnectionString""><value>" &
            System.Security.SecurityElement.Escape(sql.ConnectionString("BatchConfig")) & "</value></setting></BatchXpert></applicationSettings></configuration>")
        ' This is a process-wide setting pointing the view at the temporary folder's
        ' BatchXpert.config. It is not reset in Dispose.
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Folder)
    End Sub

    ''' <summary>
    ''' Opens a fresh connection for each write and closes it again. The test expects the view's
    ''' highlighted row to follow the integer at DB26.Int40.
    ''' </summary>
    Private Sub SetStep(stepNo As Short)
        Dim connection As New S7Connection()
        connection.Settings.TCPSettings.Address = "127.0.0.1:" & _PlcPort
        connection.Connect()
        connection.WriteValue(New S7Value("StepNo", "DB26.Int40") With {.Value = stepNo})
        connection.Disconnect()
    End Sub

    ''' <summary>The rows of the phase list as "step name colour", read on the view's thread.</summary>
    Private Shared Function Rows(view As UnitSequenceView) As String()
        ' Controls belong to the UI thread, so the list is read through Invoke. Invoke returns
        ' Object, hence the cast back to String().
        Return CType(view.Invoke(Function()
                                     ' Single throws unless there is exactly one phases view
                                     ' holding exactly one ListView.
                                     Dim list As ListView = view.Controls.OfType(Of UnitRecipePhasesView)().Single().Controls.OfType(Of ListView)().Single()
                                     ' An item with text 1, first sub-item Filling and back colour
                                     ' LightGreen becomes "1 Filling LightGreen".
                                     Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text & " " & i.BackColor.Name).ToArray()
                                 End Function), String())
    End Function

    ''' <summary>
    ''' Polls every 100 ms and fails the test once 20 seconds have passed. A condition that is
    ''' already true returns at once.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not condition()
            Assert.True(watch.Elapsed < TimeSpan.FromSeconds(20), "timed out")
            Thread.Sleep(100)
        End While
    End Sub

    <Fact>
    Public Sub ShowsThePhasesAndFollowsTheStepUntilTheUnitIsIdle()
        Dim view As UnitSequenceView = Nothing
        ' Program 0: the view shows the program the unit runs.
        Dim ui As New Thread(Sub()
                                 Dim form As New UnitSequenceView()
                                 form.Show(1, 2, 0, 0)
                                 ' Set before Application.Run, when the handle may not exist yet.
                                 ' The WaitFor below therefore also checks IsHandleCreated before
                                 ' any Invoke.
                                 view = form
                                 ' Runs until the form closes, so the thread ends exactly when the
                                 ' view closes, which ui.Join checks below.
                                 Application.Run(form)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        WaitFor(Function() view IsNot Nothing AndAlso view.IsHandleCreated)

        ' The caption is unit 2's TEXT_0.
        Assert.Equal("Reactor 2", CStr(view.Invoke(Function() view.Text)))
        ' The first tool strip item shows the recipe text of number 5.
        Assert.Equal("Standard batch", CStr(view.Invoke(Function() view.Controls.OfType(Of ToolStrip)().Single().Items(0).Text)))
        ' Waited for because the rows fill only after the PLC has been read. Step 1 is LightGreen
        ' and the others White.
        WaitFor(Function() Rows(view).SequenceEqual({"1 Filling LightGreen", "2 Heating White", "3 Draining White"}))

        SetStep(2)
        WaitFor(Function() Rows(view).SequenceEqual({"1 Filling White", "2 Heating LightGreen", "3 Draining White"}))

        ' Step 0: the unit is idle, the view closes ten seconds later.
        SetStep(0)
        ' 25 seconds leave room for the ten-second delay plus the view's polling.
        Assert.True(ui.Join(TimeSpan.FromSeconds(25)), "the view did not close")

        ' The closed view's unit no longer reads the PLC: a step change reaches no disposed view, for three cycles.
        Dim log As New StringWriter()
        Dim listener As New TextWriterTraceListener(log)
        Trace.Listeners.Add(listener)
        SetStep(1)
        ' SpinUntil returns True if "Refreshing unit 2" appears within 3000 ms, which counts as
        ' failure. The captured log becomes the assertion's message.
        Dim failed As Boolean = SpinWait.SpinUntil(Function() log.ToString().Contains("Refreshing unit 2"), 3000)
        Trace.Listeners.Remove(listener)
        Assert.False(failed, log.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kills the PLC only if it is still running, and waits for it to end before the folder
        ' with its seed file is deleted.
        If Not _Plc.HasExited Then _Plc.Kill()
        _Plc.WaitForExit()
        Directory.Delete(_Folder, True)
    End Sub
End Class
