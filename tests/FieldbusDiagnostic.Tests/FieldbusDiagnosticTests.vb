Imports System.Reflection
Imports System.Threading
Imports Fieldbus_Diagnostic

''' <summary>
''' Every test writes the seed, opens MainForm with its own command line and reads the form's
''' private controls through reflection. The one class fixture keeps the PLC and SQL Server
''' processes running for all tests. xUnit builds a new instance of this class for each test and
''' disposes it after that test.
''' </summary>
Public Class FieldbusDiagnosticTests
    Implements IClassFixture(Of StandInsFixture)
    Implements IDisposable

    Private ReadOnly _StandIns As StandInsFixture

    Public Sub New(standIns As StandInsFixture)
        _StandIns = standIns
        ' The refresh worker reports back through the window's message loop, as in the program.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    ''' <summary>Gives the program the command line args (CmdLineArgs reads it once).</summary>
    Private Shared Sub SetCommandLine(ParamArray args As String())
        ' CmdLineArgs has exactly one non-public instance constructor that takes the arguments.
        ' The test builds an instance with it and stores it in the static _Instance field. This
        ' replaces whatever instance an earlier test left, so each Open sees only its own
        ' arguments.
        Dim ctor As ConstructorInfo = GetType(CmdLineArgs).GetConstructors(BindingFlags.Instance Or BindingFlags.NonPublic).Single()
        GetType(CmdLineArgs).GetField("_Instance", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, ctor.Invoke({CType(args, IEnumerable(Of String))}))
    End Sub

    ''' <summary>
    ''' Reads a private instance field whose name is the given name with an underscore in front, so
    ''' "cbPlc" reads _cbPlc. An unknown name makes GetField return Nothing, and the test then fails
    ''' at this lookup.
    ''' </summary>
    Private Shared Function Field(Of T)(o As Object, name As String) As T
        Return CType(o.GetType().GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o), T)
    End Function

    ''' <summary>
    ''' Calls Control's protected On&lt;event&gt; method, so "Click" calls OnClick and the control's
    ''' handlers run as they would for a user action. DoEvents then lets posted messages run before
    ''' the caller looks for their effects, such as a window the handler opened.
    ''' </summary>
    Private Shared Sub Raise(control As Control, eventName As String)
        GetType(Control).GetMethod("On" & eventName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Single throws when no form, or more than one form, of the type is open. This is why Dispose
    ''' closes every form between tests.
    ''' </summary>
    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>
    ''' Joins each row's subitem texts with "|". For example, station 5 with an empty second column
    ''' and "Not reachable" in the third reads "5||Not reachable".
    ''' </summary>
    Private Shared Function Rows(list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>
    ''' The arguments are stored before MainForm is built, so anything the form reads from
    ''' CmdLineArgs sees them. The DoEvents after Show lets posted startup work run before the test
    ''' reads the lists.
    ''' </summary>
    Private Shared Function Open(ParamArray args As String()) As MainForm
        SetCommandLine(args)
        Dim form As New MainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' The command line preselects controller 2 and the PROFINET network. The test then switches to
    ''' PROFIBUS, where the seed leaves station 5 in error.
    ''' </summary>
    <Fact>
    Public Sub ShowsTheNetworksStationsModulesControlModulesAndLedsOfThePlcTheCommandLineNames()
        _StandIns.WriteSeed(station5Ok:=False)
        Dim form As MainForm = Open("/PlcNo=2", "/Profinet=1")
        Dim plcs As ToolStripComboBox = Field(Of ToolStripComboBox)(form, "cbPlc")
        Dim networks As ToolStripComboBox = Field(Of ToolStripComboBox)(form, "cbInterface")
        Assert.Equal(2, plcs.Items.Count)
        Assert.Equal("2: Mixing plant", plcs.SelectedItem.ToString())
        Assert.Equal({"Profibus on X2 (1)", "ProfiNet on X1 (100)"}, networks.Items.Cast(Of Object)().Select(Function(n) n.ToString()).ToArray())
        Assert.Equal("ProfiNet on X1 (100)", networks.SelectedItem.ToString())

        ' Selecting index 0, the PROFIBUS network, reloads the stations. The test expects them
        ' after a single DoEvents.
        networks.SelectedIndex = 0
        Application.DoEvents()
        Dim stations As ListView = Field(Of ListView)(Field(Of FieldBusStationsListView)(form, "FiledBusStationsListView1"), "ListViewStations")
        Assert.Equal({"3||", "5||Not reachable"}, Rows(stations))
        ' The tiles are read in flow order: the CPU tile first, then one tile per station. Index 2
        ' is therefore the second station, 5.
        Dim tiles As Control() = Field(Of FlowLayoutPanel)(Field(Of FieldbusStationsView)(form, "FieldbusStationGraphView1"), "FlowPanel").Controls.Cast(Of Control)().ToArray()
        Dim cpu As CpuView = DirectCast(tiles(0), CpuView)
        Dim station5 As FieldBusStationView = DirectCast(tiles(2), FieldBusStationView)
        Assert.Equal(Drawing.Color.Red, Field(Of Panel)(station5, "PaFildbusDrop").BackColor)
        Assert.True(Field(Of PictureBox)(station5, "pbOnError").Visible)

        ' SF blinks fast, RUN is lit, BF1 blinks slowly, STOP and BF2 are dark.
        Dim sf As CpuLed = Field(Of CpuLed)(cpu, "ledSF")
        Dim bf1 As CpuLed = Field(Of CpuLed)(cpu, "ledBF1")
        Assert.Equal({True, True, False, True, False}, {sf, Field(Of CpuLed)(cpu, "ledRun"), Field(Of CpuLed)(cpu, "ledStop"), bf1, Field(Of CpuLed)(cpu, "ledBusF2")}.Select(Function(l) l.Visible).ToArray())
        Assert.Equal(CPULedStatus.BlinkingEnum.Fast, sf.LedStatus.Blinking)
        Assert.Equal(CPULedStatus.BlinkingEnum.Slow, bf1.LedStatus.Blinking)

        ' Clicking a station tile opens its module dialog. Each module row shows its slot, kind
        ' and start byte, for example station 5's slot 4 starting at byte 16.
        Raise(station5, "Click")
        Dim dialog As ModulesViewDialog = OpenForm(Of ModulesViewDialog)()
        Assert.Equal({"4|Input|16", "5|Output|20|Module error"}, Rows(Field(Of ListView)(Field(Of DPModulesListView)(dialog, "DpModulesListView1"), "ListViewStations")))
        Dim controlModules As ListView = Field(Of ListView)(dialog, "ListViewCM")
        ' Control modules are placed by byte address. V5 is listed twice: 20.0 falls in the output
        ' module of slot 5 and 16.0 in the input module of slot 4. LS5 at 16.2 also falls in slot
        ' 4. LS3 sits on station 3, so it is absent.
        Assert.Equal({"20.0|Actuator|V5|Outlet valve", "16.0|Actuator|V5|Outlet valve", "16.2|DigitalInput|LS5|Level high"}, Rows(controlModules))
        Assert.Equal({"Slot 5", "Slot 4", "Slot 4"}, controlModules.Items.Cast(Of ListViewItem)().Select(Function(i) i.Group.Header).ToArray())
    End Sub

    <Fact>
    Public Sub AutoRefreshShowsAChangeOfTheStationStateWithinOneRefresh()
        _StandIns.WriteSeed(station5Ok:=False)
        ' /AutoRefresh must start the refresh timer as soon as the form opens.
        Dim form As MainForm = Open("/PlcNo=2", "/Profibus=1", "/AutoRefresh")
        Dim stations As ListView = Field(Of ListView)(Field(Of FieldBusStationsListView)(form, "FiledBusStationsListView1"), "ListViewStations")
        Assert.True(Field(Of Windows.Forms.Timer)(form, "TimerRefresh").Enabled)
        Assert.Equal("5||Not reachable", Rows(stations)(1))

        ' Rewriting the seed changes what the PLC process answers on its next read. The loop pumps
        ' messages for up to 8 s so the timer tick, and the worker's reply posted through the
        ' synchronization context, can run.
        _StandIns.WriteSeed(station5Ok:=True)
        Dim until As Date = Date.Now.AddSeconds(8)
        While Rows(stations)(1) = "5||Not reachable" AndAlso Date.Now < until
            Thread.Sleep(50)
            Application.DoEvents()
        End While
        ' Reachable again; its module error now shows as the station's maintenance state.
        Assert.Equal("5||Maintenance required", Rows(stations)(1))
    End Sub

    <Fact>
    Public Sub OpensThePropertyWindowsOfNetworkStationAndPlcAndTheAboutDialog()
        _StandIns.WriteSeed(station5Ok:=False)
        Dim form As MainForm = Open("/PlcNo=2", "/Profibus=1")
        ' The compared windows appear in opening order. The properties button opens the network's
        ' grid, the double-click opens station 5's grid, and the CPU click opens the PLC's grid.
        Field(Of ToolStripButton)(form, "ToolStripButtonProperties").PerformClick()
        Dim stations As ListView = Field(Of ListView)(Field(Of FieldBusStationsListView)(form, "FiledBusStationsListView1"), "ListViewStations")
        stations.Items(1).Selected = True
        Raise(stations, "DoubleClick")
        Dim cpu As CpuView = Field(Of FlowLayoutPanel)(Field(Of FieldbusStationsView)(form, "FieldbusStationGraphView1"), "FlowPanel").Controls.OfType(Of CpuView)().Single()
        Raise(cpu, "Click")
        Dim shown As Object() = Application.OpenForms.OfType(Of SeldaRio.Forms.ReadOnlyPropertyGridDialog)().
            Select(Function(d) Field(Of PropertyGrid)(d, "PropertyGrid").SelectedObject).ToArray()
        Assert.Equal({"Profibus on X2 (1)", "Station 5", "2: Mixing plant"}, shown.Select(Function(o) o.ToString()).ToArray())

        ' The about dialog is modal: a timer closes it once it is open.
        Dim about As Form = Nothing
        ' The modal dialog's own message loop keeps dispatching this timer's ticks, so the handler
        ' can find the dialog and close it. PerformClick returns only after the dialog closes, and
        ' by then about has been set.
        Dim closer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    about = Application.OpenForms.OfType(Of SeldaRio.Forms.AboutDialog)().FirstOrDefault()
                                    If about IsNot Nothing Then closer.Stop() : about.Close()
                                End Sub
        closer.Start()
        Field(Of ToolStripButton)(form, "btnInterfaceInfo").PerformClick()
        Assert.NotNull(about)
    End Sub

    <Fact>
    Public Sub ARefreshAfterTheNetworksFailedToLoadShowsTheCpu()
        ' The station lists can't be read: loading the networks fails (its error dialog is closed), none is selected.
        _StandIns.WriteSeed(station5Ok:=False, stationLists:=False)
        ' The same timer approach closes the error dialog raised while the form loads. It keeps
        ' ticking until such a dialog appears.
        Dim closer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    Dim shown As Form = Application.OpenForms.OfType(Of SeldaRio.Forms.ExceptionDialog)().FirstOrDefault()
                                    If shown IsNot Nothing Then closer.Stop() : shown.Close()
                                End Sub
        closer.Start()
        Dim form As MainForm = Open("/PlcNo=2")
        Assert.Null(Field(Of ToolStripComboBox)(form, "cbInterface").SelectedItem)

        ' With no network selected, one refresh must still draw the CPU tile. The loop waits up to
        ' 8 s for the worker's result, and Single checks that the CPU tile is the only tile.
        Field(Of ToolStripMenuItem)(form, "OnceToolStripMenuItem").PerformClick()
        Dim tiles As Control.ControlCollection = Field(Of FlowLayoutPanel)(Field(Of FieldbusStationsView)(form, "FieldbusStationGraphView1"), "FlowPanel").Controls
        Dim until As Date = Date.Now.AddSeconds(8)
        While tiles.Count = 0 AndAlso Date.Now < until
            Thread.Sleep(50)
            Application.DoEvents()
        End While
        Assert.IsType(Of CpuView)(tiles.Cast(Of Control)().Single())
    End Sub

    ''' <summary>
    ''' Runs after every test. ToArray copies OpenForms first, because closing a form removes it
    ''' from that collection while the loop is still going.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Close()
            f.Dispose()
        Next
    End Sub
End Class
