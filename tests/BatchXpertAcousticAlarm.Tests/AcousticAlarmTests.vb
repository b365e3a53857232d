Imports System.Configuration
Imports System.Linq
Imports System.Threading
Imports SeldaRio.PLC.S7

''' <summary>
''' Runs the program itself (its Main, settings pointed at the PLC stand-in) and looks at the state its window keeps.
''' </summary>
Public Class AcousticAlarmTests
    Implements IClassFixture(Of PlcStandInFixture)

    ''' <summary>
    ''' Read and written by both helpers and watched by the program under test.
    ''' </summary>
    Private Const AlarmAddress As String = "DB2.DBX28.1"
    Private ReadOnly _Plc As PlcStandInFixture

    Public Sub New(plc As PlcStandInFixture)
        _Plc = plc
    End Sub

    Private Function ReadAlarmBit() As Object
        Dim connection As New S7Connection()
        connection.Settings.TCPSettings.Address = "127.0.0.1:" & _Plc.Port
        connection.Settings.CpuSlot = 2
        connection.Connect()
        Dim bit As New S7Value("AcousticAlarm", AlarmAddress)
        connection.LoadValue(bit)
        connection.Disconnect()
        Return bit.Value
    End Function

    Private Sub WriteAlarmBit(value As Boolean)
        Dim connection As New S7Connection()
        connection.Settings.TCPSettings.Address = "127.0.0.1:" & _Plc.Port
        connection.Settings.CpuSlot = 2
        connection.Connect()
        connection.WriteValue(New S7Value("AcousticAlarm", AlarmAddress) With {.Value = value})
        connection.Disconnect()
    End Sub

    ''' <summary>Starts the program on its own thread, its PLC address setting on the stand-in; returns its window.</summary>
    Private Function StartProgram(ByRef program As Thread) As Form
        ' Gets the program's settings singleton by type name (True makes a missing type throw).
        ' The program runs in this AppDomain, so the same shared instance is the one it reads its
        ' PLC address from.
        Dim settings As ApplicationSettingsBase = Type.GetType("BatchXpert_Acoustic_Alarm.My.MySettings, BatchXpert Acoustic Alarm", True).GetProperty("Default").GetValue(Nothing)
        settings("PLC_Address") = "127.0.0.1:" & _Plc.Port
        ' A background thread does not keep the test process alive; WinForms needs the STA
        ' apartment set before Start.
        program = New Thread(Sub() AppDomain.CurrentDomain.ExecuteAssemblyByName("BatchXpert Acoustic Alarm")) With {.IsBackground = True}
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        ' Waits for the window by Name and for its handle, since Invoke needs a handle.
        Return WaitFor(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "AcousticSoundPlayer" AndAlso f.IsHandleCreated))
    End Function

    Private Shared Sub StopProgram(window As Form, program As Thread)
        ' Application.Exit runs on the program's thread and ends its message loop; Join waits at
        ' most 10 s.
        window.Invoke(New MethodInvoker(AddressOf Application.Exit))
        program.Join(10000)
    End Sub

    ''' <summary>
    ''' Polls every 100 ms until the probe gives a non-default value or 15 s pass, then returns the
    ''' last result. A Boolean probe therefore waits for True, and a timeout fails the assertion
    ''' instead of hanging.
    ''' </summary>
    Private Shared Function WaitFor(Of T)(probe As Func(Of T)) As T
        Dim deadline As DateTime = DateTime.Now.AddSeconds(15)
        Do
            Dim result As T = probe()
            If Not Collections.Generic.EqualityComparer(Of T).Default.Equals(result, Nothing) OrElse DateTime.Now > deadline Then Return result
            Thread.Sleep(100)
        Loop
    End Function

    Private Shared Function OnWindow(Of T)(window As Form, read As Func(Of T)) As T
        ' Controls belong to the program's thread, so every read goes through Invoke.
        Return CType(window.Invoke(read), T)
    End Function

    <Fact>
    Public Sub AlarmBitInThePlcStartsTheSound()
        ' Clears the bit before start, so the sound label has to begin hidden.
        WriteAlarmBit(False)
        Dim program As Thread = Nothing
        Dim window As Form = StartProgram(program)
        Try
            Dim soundLabel As Control = OnWindow(window, Function() window.Controls.Find("LabelAccousticAlarmActive", True)(0))
            Assert.False(OnWindow(window, Function() soundLabel.Visible))
            WriteAlarmBit(True)
            Assert.True(WaitFor(Function() OnWindow(window, Function() soundLabel.Visible)))
            Assert.Equal("Connected", OnWindow(window, Function() window.Controls.Find("LabelPLCStatus", True)(0).Text))
        Finally
            StopProgram(window, program)
        End Try
    End Sub

    <Fact>
    Public Sub AlarmOffClearsTheBitInThePlc()
        ' Set before start, so the program finds the alarm already raised.
        WriteAlarmBit(True)
        Dim program As Thread = Nothing
        Dim window As Form = StartProgram(program)
        Try
            Dim detectedLabel As Control = OnWindow(window, Function() window.Controls.Find("LabelAlarmDetected", True)(0))
            Assert.True(WaitFor(Function() OnWindow(window, Function() detectedLabel.Visible)))
            ' The click runs on the window's thread; the Func returns True only because Invoke
            ' needs a result.
            OnWindow(window, Function()
                                 CType(window.Controls.Find("ButtonAlarmOff", True)(0), Button).PerformClick()
                                 Return True
                             End Function)
            Assert.Equal(False, ReadAlarmBit())
        Finally
            StopProgram(window, program)
        End Try
    End Sub
End Class
