' Reads one polygon table of twelve X/Y real pairs from a PLC data block over an S7 connection and
' shows it as a chart line and a two-column list. CreateDataPoints builds the address lists in the
' shared _PointsX and _PointsY fields. LoadPoints fills them from the PLC and then calls
' ShowValues. Both the form's load and a change of table number run CreateDataPoints followed by
' LoadPoints. A timer started at load closes the form on its first tick.
Imports SeldaRio
Public Class Main

    ''' <summary>
    ''' Index i in _PointsX pairs with index i in _PointsY, and ShowValues expects exactly twelve
    ''' entries in each.
    ''' </summary>
    Private _PointsX As New List(Of PLC.S7.S7Value)
    Private _PointsY As New List(Of PLC.S7.S7Value)

    ''' <summary>
    ''' Chooses which PLC configuration LoadPoints reads from; it defaults to 1 and can be
    ''' overridden by the PLC command-line argument.
    ''' </summary>
    Private PlcNo As Integer = 1

    ''' <summary>
    ''' Each table takes a 100-byte slice of DB25, with X and Y reals interleaved 4 bytes apart. For
    ''' table 2 the base is 200, so X1 is DB25.Real204, Y1 is Real208, and X12/Y12 are
    ''' Real292/Real296.
    ''' </summary>
    Public Sub CreateDataPoints(PolygonTableNo As Integer)


        ' Clearing first keeps the lists at twelve entries when the table number changes.
        _PointsX.Clear()
        _PointsY.Clear()


        Dim block As Integer = 100
        Dim offset As Integer = 0

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X1", "DB25.Real" & ((block * PolygonTableNo) + offset + 4)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y1", "DB25.Real" & ((block * PolygonTableNo) + offset + 8)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X2", "DB25.Real" & ((block * PolygonTableNo) + offset + 12)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y2", "DB25.Real" & ((block * PolygonTableNo) + offset + 16)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X3", "DB25.Real" & ((block * PolygonTableNo) + offset + 20)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y3", "DB25.Real" & ((block * PolygonTableNo) + offset + 24)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X4", "DB25.Real" & ((block * PolygonTableNo) + offset + 28)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y4", "DB25.Real" & ((block * PolygonTableNo) + offset + 32)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X5", "DB25.Real" & ((block * PolygonTableNo) + offset + 36)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y5", "DB25.Real" & ((block * PolygonTableNo) + offset + 40)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X6", "DB25.Real" & ((block * PolygonTableNo) + offset + 44)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y6", "DB25.Real" & ((block * PolygonTableNo) + offset + 48)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X7", "DB25.Real" & ((block * PolygonTableNo) + offset + 52)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y7", "DB25.Real" & ((block * PolygonTableNo) + offset + 56)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X8", "DB25.Real" & ((block * PolygonTableNo) + offset + 60)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y8", "DB25.Real" & ((block * PolygonTableNo) + offset + 64)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X9", "DB25.Real" & ((block * PolygonTableNo) + offset + 68)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y9", "DB25.Real" & ((block * PolygonTableNo) + offset + 72)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X10", "DB25.Real" & ((block * PolygonTableNo) + offset + 76)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y10", "DB25.Real" & ((block * PolygonTableNo) + offset + 80)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X11", "DB25.Real" & ((block * PolygonTableNo) + offset + 84)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y11", "DB25.Real" & ((block * PolygonTableNo) + offset + 88)))

        _PointsX.Add(New SeldaRio.PLC.S7.S7Value("X12", "DB25.Real" & ((block * PolygonTableNo) + offset + 92)))
        _PointsY.Add(New SeldaRio.PLC.S7.S7Value("Y12", "DB25.Real" & ((block * PolygonTableNo) + offset + 96)))


    End Sub
    ''' <summary>
    ''' X values are queued before Y values in a single list, so one LoadValueList call fills both
    ''' field lists in place.
    ''' </summary>
    Private Sub LoadPoints()
        Try

            Dim valueList As New PLC.S7.S7ValueList

            For Each v As PLC.S7.S7Value In _PointsX
                valueList.Add(v)
            Next

            For Each v As PLC.S7.S7Value In _PointsY
                valueList.Add(v)
            Next

            Dim plc = BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(New BatchXpert.DataBase.BatchConfig, PlcNo)
            Dim s7conParameters = TryCast(plc.ConectionParameters, BatchXpert.DataBase.BatchConfiguration.S7PlcConnectionParameters)
            ' With non-S7 connection parameters it returns without a message and ShowValues is
            ' skipped, so the chart and list keep the previous table.
            If s7conParameters Is Nothing Then
                Exit Sub
            End If

            Dim conn As New SeldaRio.PLC.S7.S7Connection
            With conn
                .Settings.ConnectionType = SeldaRio.PLC.S7.Settings.S7ConnectionSettings.EnumConnectionType.FB
                .Settings.TCPSettings.Address = plc.Adress
                .Settings.CpuRack = s7conParameters.Rack
                .Settings.CpuSlot = s7conParameters.Slot
            End With
            conn.Connect()
            ' Disconnect sits in Finally so the connection is closed even when the read throws.
            ' The exception then reaches the outer Catch and is shown.
            Try
                conn.LoadValueList(valueList)
            Finally
                conn.Disconnect()
            End Try

            ShowValues()

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the chart and list from scratch on every load, so repeated calls do not stack
    ''' series or rows.
    ''' </summary>
    Private Sub ShowValues()

        Chart1.Series.Clear()
        ListView1.Items.Clear()
        Chart1.Legends.Clear()

        Dim s1 As System.Windows.Forms.DataVisualization.Charting.Series = Chart1.Series.Add("PolygonTable")
        s1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        s1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        s1.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double

        s1.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        s1.MarkerSize = 10

        Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "0.##"

        For i As Integer = 0 To 11
            Dim x, y As Single
            Dim dp As System.Windows.Forms.DataVisualization.Charting.DataPoint
            x = CSng(_PointsX(i).Value)
            y = CSng(_PointsY(i).Value)
            ' A pair where both values are zero is left off the chart but still listed. For
            ' example, (0, 5) is plotted, while (0, 0) appears only as a list row.
            If x = 0 And y = 0 Then

            Else
                dp = New System.Windows.Forms.DataVisualization.Charting.DataPoint(x, New Double() {y})
                dp.ToolTip = dp.Label
                s1.Points.Add(dp)
            End If
            ListView1.Items.Add(CStr(x)).SubItems.Add(CStr(y))

        Next

    End Sub

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The timer starts before anything else, so the form closes on its first tick even if
            ' loading fails.
            Timer.Start()

            Dim PolygonTableNo As Integer = 1

            Dim cmd As New SeldaRio.Settings.CommandLineParser(Environment.CommandLine)
            If cmd.Items.ContainsKey("PLC") Then
                ' CInt throws on a non-numeric argument; the Catch below reports it and keeps the
                ' defaults.
                PlcNo = CInt(cmd.Items("PLC"))
            End If
            If cmd.Items.ContainsKey("TableNo") Then
                PolygonTableNo = CInt(cmd.Items("TableNo"))
            End If

            ' Assigning a value outside the control's Minimum/Maximum throws. A value different
            ' from the current one also raises ValueChanged, which loads the table once before the
            ' explicit calls below load it again.
            NumericUpDownTableNo.Value = PolygonTableNo

            CreateDataPoints(Convert.ToInt32(NumericUpDownTableNo.Value))
            LoadPoints()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each change of the table number re-derives the addresses and reads them from the PLC again.
    ''' </summary>
    Private Sub NumericUpDownTableNo_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDownTableNo.ValueChanged
        Try

            CreateDataPoints(Convert.ToInt32(NumericUpDownTableNo.Value))
            LoadPoints()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form on the first tick, so the timer's interval limits how long the window stays
    ''' open.
    ''' </summary>
    Private Sub Timer_Tick(sender As System.Object, e As System.EventArgs) Handles Timer.Tick
        Me.Close()
    End Sub
End Class
