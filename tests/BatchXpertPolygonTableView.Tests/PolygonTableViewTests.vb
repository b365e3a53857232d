Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting
Imports BatchXpert_Polygon_Table_View

''' <summary>
''' Main on PLC 1 of a BatchConfig database in the SQL Server stand-in (BatchXpert.config of a temporary installation
''' folder points at it), a PLC stand-in started here holding polygon tables 1 and 2 in DB25.
''' </summary>
Public Class PolygonTableViewTests
    Implements IClassFixture(Of SqlStandInFixture), IDisposable

    ''' <summary>
    ''' One PLC process for each test instance; Dispose kills it if it is still running.
    ''' </summary>
    Private ReadOnly _Plc As Process
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "BatchXpertPolygonTableView.Tests." & Guid.NewGuid().ToString("N"))

    Public Sub New(sql As SqlStandInFixture)
        Directory.CreateDirectory(_Folder)
        ' Binding to port 0 lets the system pick a free port; the listener is stopped so that the
        ' PLC process can take that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' Table 1 (from byte 100): (0,0), (10,20), (100,100), then zeros; table 2 (from byte 200): (5,1), (0,0), (50,2).
        File.WriteAllLines(Path.Combine(_Folder, "plc.seed"), {"CPU 0 2", "DB 25 1300",
            "DATA 25 104 00 00 00 00 00 00 00 00 41 20 00 00 41 A0 00 00 42 C8 00 00 42 C8 00 00",
            "DATA 25 204 40 A0 00 00 3F 80 00 00 00 00 00 00 00 00 00 00 42 48 00 00 40 00 00 00"})
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "S7Plc.exe")
        ' The arguments are the port, then the quoted seed file path.
        Dim arguments As String = port & " """ & Path.Combine(_Folder, "plc.seed") & """"
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        _Plc = Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the PLC process writes its first output line, so the window is not started
        ' before that process has written anything.
        _Plc.StandardOutput.ReadLine()

        ' The SQL fixture serves the whole class, while this constructor runs for each test, so
        ' the database and table are created only if missing and the rows are replaced.
        sql.Query("master", "IF DB_ID('BatchConfig') IS NULL CREATE DATABASE BatchConfig")
        sql.Query("BatchConfig", "IF OBJECT_ID('BC_PLCS') IS NULL CREATE TABLE [dbo].[BC_PLCS] ([NO] int NOT NULL PRIMARY KEY, [TEXT_0] nvarchar(255), [TEXT_1] nvarchar(255), [TEXT_2] nvarchar(255), [PLC_ADDRESS] nvarchar(255), [PLC_TYPE] nvarchar(255), [PLC_CONN_PARAMS] nvarchar(max))")
        sql.Query("BatchConfig", "DELETE FROM BC_PLCS")
        ' PLC 1 is addressed at loopback with the port chosen above.
        sql.Query("BatchConfig", "INSERT INTO BC_PLCS (NO, TEXT_0, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (1, 'PLC 1', '127.0.0.1:" & port & "', 'S7300', 'Interface=Eth;Rack=0;Slot=2')")
        File.WriteAllText(Path.Combine(_Folder, "BatchXpert.config"), "<configuration><applicationSettings><BatchXpert><setting name=""BatchConfigConnectionString""><value>" &
            System.Security.SecurityElement.Escape(sql.ConnectionString("BatchConfig")) & "</value></setting></BatchXpert></applicationSettings></configuration>")
        ' Process-wide, so the Main created on the UI thread reads this folder's config.
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Folder)
    End Sub

    ''' <summary>
    ''' Depth-first search that returns the first control of type T, or Nothing when there is none.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim inner As T = Find(Of T)(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>The charted points and the listed ones as "x;y", read on the window's thread.</summary>
    Private Shared Function Shown(view As Main) As String
        ' The controls belong to the UI thread, so they are read through Invoke; the result is the
        ' chart points, a bar, then the list rows, each as x;y.
        Return CStr(view.Invoke(Function()
                                    Dim chart As Chart = Find(Of Chart)(view)
                                    Dim list As ListView = Find(Of ListView)(view)
                                    Return String.Join(" ", chart.Series.Single().Points.Select(Function(p) p.XValue & ";" & p.YValues(0))) & " | " &
                                        String.Join(" ", list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & ";" & i.SubItems(1).Text))
                                End Function))
    End Function

    ''' <summary>
    ''' Polls every 100 ms and fails the test once 20 s have passed.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not condition()
            Assert.True(watch.Elapsed < TimeSpan.FromSeconds(20), "timed out")
            Thread.Sleep(100)
        End While
    End Sub

    <Fact>
    Public Sub ChartsTheTablesPointsWithoutTheZeroPoints()
        Dim view As Main = Nothing
        ' Application.Run blocks, so the window gets its own STA thread and message loop;
        ' IsBackground keeps a hung window from keeping the test process alive.
        Dim ui As New Thread(Sub()
                                 Dim form As New Main()
                                 ' view is set only once the form is shown, so WaitFor returns a
                                 ' window whose controls exist.
                                 AddHandler form.Shown, Sub() view = form
                                 Application.Run(form)
                             End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        WaitFor(Function() view IsNot Nothing)

        ' The list always shows 12 rows, including zero points, while the chart leaves the (0,0)
        ' points out: table 1 lists 0;0 10;20 100;100 plus nine 0;0 but charts only 10;20 and
        ' 100;100.
        Dim zeros As String = String.Concat(Enumerable.Repeat(" 0;0", 9))
        Assert.Equal("10;20 100;100 | 0;0 10;20 100;100" & zeros, Shown(view))

        ' Set on the UI thread; the assertion that follows expects chart and list to show table 2
        ' by the time Invoke returns.
        view.Invoke(Sub() Find(Of NumericUpDown)(view).Value = 2)
        Assert.Equal("5;1 50;2 | 5;1 0;0 50;2" & zeros, Shown(view))
        ' Closing the form ends Application.Run, so the thread must finish within 10 s.
        view.Invoke(Sub() view.Close())
        Assert.True(ui.Join(TimeSpan.FromSeconds(10)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' HasExited is checked first, so only a still-running PLC process is killed; WaitForExit
        ' then ensures it has gone before the folder holding its seed file is deleted.
        If Not _Plc.HasExited Then _Plc.Kill()
        _Plc.WaitForExit()
        Directory.Delete(_Folder, True)
    End Sub
End Class
