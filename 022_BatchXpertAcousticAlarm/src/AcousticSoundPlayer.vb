' Shows a window that polls one Boolean alarm value from an S7 PLC once a second and plays a WAV
' sound while that value is set. The constructor connects to the PLC and starts the timer. Each
' tick loads the value, and its ValueChanged event sets AlarmDetected. That setter shows the
' label, drives the sound unless Mute is on, and can show or hide the window according to
' settings. Connection events stop or restart polling on the UI thread. The alarm-off button
' writes False back to the PLC.
Imports System.Media

Public Class AcousticSoundPlayer


#Region "Private declarations"
    ''' <summary>
    ''' Plays the entry assembly's embedded WAV by default; the constructor replaces it when the
    ''' configured sound file exists.
    ''' </summary>
    Private WithEvents Player As New SoundPlayer(Reflection.Assembly.GetEntryAssembly.GetManifestResourceStream("BatchXpert_Acoustic_Alarm.alarm.wav"))
    Private WithEvents PLC As New SeldaRio.PLC.S7.S7Connection
    Private WithEvents AcousticAlarmValue As New SeldaRio.PLC.S7.S7Value("AcousticAlarm", "DB2.DBX28.1")
    ''' <summary>
    ''' Polling runs only after Connect returns without throwing or after a reconnect, and stops
    ''' when the connection is lost.
    ''' </summary>
    Private WithEvents TimerRefresh As New Timer() With {.Interval = 1000}
    Private Log As New SeldaRio.Logging.Logger(Me.GetType.Name)
    Private _Mute As Boolean = False
    Private _PlayLoop As Boolean = True

#End Region


    ''' <summary>
    ''' The label's visibility stores the state. Setting True starts playback, looping if PlayLoop
    ''' is on; setting False stops it.
    ''' </summary>
    Private Property AccousticAlarmActive() As Boolean
        Get
            Return LabelAccousticAlarmActive.Visible
        End Get
        Set(value As Boolean)
            LabelAccousticAlarmActive.Visible = value
            If value Then
                If PlayLoop Then
                    Player.PlayLooping()
                Else
                    Player.Play()
                End If
            Else
                Player.Stop()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The label's visibility stores the state. Showing or hiding the window follows the
    ''' AtomaticShow and AutomaticHide settings whether or not sound is muted.
    ''' </summary>
    Private Property AlarmDetected() As Boolean
        Get
            Return LabelAlarmDetected.Visible
        End Get
        Set(value As Boolean)
            LabelAlarmDetected.Visible = value
            If Not Mute Then
                ' The getter now returns the value just assigned, so the sound follows the
                ' detected state.
                AccousticAlarmActive = AlarmDetected
            End If
            If value And My.Settings.AtomaticShow Then
                Me.WindowState = FormWindowState.Normal
                Me.TopMost = My.Settings.TopMost
            End If
            If Not value And My.Settings.AutomaticHide Then
                Me.TopMost = False
                Me.WindowState = FormWindowState.Minimized
            End If
        End Set
    End Property

    ''' <summary>
    ''' Muting silences the sound at once. Unmuting restarts it only if an alarm is still detected.
    ''' </summary>
    Private Property Mute() As Boolean
        Get
            Return _Mute
        End Get
        Set(value As Boolean)
            If value Then
                AccousticAlarmActive = False
            Else
                AccousticAlarmActive = AlarmDetected
            End If
            _Mute = value
        End Set
    End Property

    ''' <summary>
    ''' Turning looping off stops any current sound. Turning it on starts nothing; the new mode
    ''' applies on the next activation.
    ''' </summary>
    Private Property PlayLoop() As Boolean
        Get
            Return _PlayLoop
        End Get
        Set(value As Boolean)
            If Not value Then
                AccousticAlarmActive = False
            End If
            _PlayLoop = value
        End Set
    End Property

    Public Sub New()
        Try


            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            AccousticAlarmActive = False
            ' This runs the full setter, so with AutomaticHide enabled the window starts
            ' minimized.
            AlarmDetected = False
            ButtonMute.Enabled = My.Settings.AllowMute

            If FileIO.FileSystem.FileExists(My.Settings.AlarmSoundFile) Then
                Player = New SoundPlayer(My.Settings.AlarmSoundFile)
            End If

            If My.Settings.StartupMinimized Then
                Me.WindowState = FormWindowState.Minimized
            End If

            ' ConnectPLC catches its own errors, so a failed connect leaves the form open with
            ' status "Failed" and polling stopped.
            ConnectPLC()

        Catch ex As Exception
            Log.Critical("Exception during startup", ex)
        End Try
    End Sub

#Region "PLC"

    Private Sub ErrorHandling(ex As Exception)
        Log.Error(ex)
    End Sub

    Private Sub ConnectPLC()
        Try
            PLC.Settings.TCPSettings.Address = My.Settings.PLC_Address
            PLC.Settings.CpuSlot = CInt(My.Settings.PLC_Slot)
            Log.Debug(String.Format("Connecting to PLC with IP address {0} and Slot {1}", My.Settings.PLC_Address, My.Settings.PLC_Slot))
            PLC.Connect()
            TimerRefresh.Start()
            LabelPLCStatus.Text = "Connected"
        Catch ex As Exception
            LabelPLCStatus.Text = "Failed"
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub PLC_ConnectionLost(sender As Object, e As EventArgs) Handles PLC.ConnectionLost
        PLCConnectionLost()
        Log.Info("PLC Connection lost")
    End Sub

    Private Sub PLC_Reconnected(sender As Object, e As EventArgs) Handles PLC.Reconnected
        PLCReconnected()
        Log.Info("PLC Connection reestablished")
    End Sub

    ''' <summary>
    ''' Connection events may arrive off the UI thread, so the method re-invokes itself there before
    ''' touching controls. The AlarmDetected label stays as it was.
    ''' </summary>
    Private Sub PLCConnectionLost()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf PLCConnectionLost))
        Else
            LabelPLCStatus.Text = "Connection lost"
            AccousticAlarmActive = False
            TimerRefresh.Stop()
        End If
    End Sub

    Private Sub PLCReconnected()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf PLCReconnected))
        Else
            LabelPLCStatus.Text = "Connected"
            TimerRefresh.Start()
        End If
    End Sub




#End Region

    Private Sub ButtonMute_Click(sender As Object, e As EventArgs) Handles ButtonMute.Click
        ' The button turns green while muted.
        Mute = Not Mute
        If Mute Then
            ButtonMute.BackColor = Color.Green
        Else
            ButtonMute.BackColor = SystemColors.Control
        End If
    End Sub

    Private Sub AcousticAlarmValue_ValueChanged(sender As Object, e As EventArgs) Handles AcousticAlarmValue.ValueChanged
        ' Every change runs the AlarmDetected setter chain, which covers sound, label and window
        ' state.
        AlarmDetected = CBool(AcousticAlarmValue.Value)
    End Sub

    Private Sub TimerRefresh_Tick(sender As Object, e As EventArgs) Handles TimerRefresh.Tick
        Try
            ' Loads only while connected; any exception is logged and the next tick tries again.
            If PLC.ConnectionState = SeldaRio.PLC.S7.S7Connection.EnumConnectionState.Connected Then
                PLC.LoadValue(AcousticAlarmValue)
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub AcousticSoundPlayer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' With AllowClose off, a user close minimizes the window instead. Other close reasons,
        ' such as a system shutdown, still close it.
        If Not My.Settings.AllowClose And e.CloseReason = CloseReason.UserClosing Then
            Me.WindowState = FormWindowState.Minimized
            e.Cancel = True

        End If
    End Sub

    Private Sub NotifyIcon_Click(sender As Object, e As EventArgs) Handles NotifyIcon.Click
        Me.WindowState = FormWindowState.Normal
        Me.Visible = True

    End Sub

    Private Sub ButtonAlarmOff_Click(sender As Object, e As EventArgs) Handles ButtonAlarmOff.Click
        Try
            ' Writes False to the PLC value as an acknowledgement; the sound follows ValueChanged,
            ' not this click directly.
            AcousticAlarmValue.Value = False
            PLC.WriteValue(AcousticAlarmValue)
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub
End Class
