' Shows one status LED whose look follows a CPULedStatus. Setting LedStatus calls RefreshView,
' which hides the control, paints it in OnColor, or starts TimerBlink. Each timer tick calls
' SwitchColor to swap between OnColor and OffColor. The timer is stopped on every refresh and
' disposed with the control.
Imports System.Timers
Public Class CpuLed


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Dim WithEvents TimerBlink As New Timer

    Public Property OffColor As Color = Me.DefaultBackColor
    Public Property OnColor As Color = Color.Green


    Public Property LedName As String
        Get
            Return Me.labelName.Text
        End Get
        Set(value As String)
            Me.labelName.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Kept out of designer-generated code, so the status is only set at runtime.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property LedStatus As CPULedStatus
        Get
            Return _LedStatus
        End Get
        Set(value As CPULedStatus)
            _LedStatus = value
            RefreshView()
        End Set
    End Property
    Dim _LedStatus As CPULedStatus

    Private Sub RefreshView()

        ' Stopping first means a new status always cancels the previous blinking.
        Me.TimerBlink.Stop()

        If LedStatus Is Nothing Then
            Me.Visible = False
            Return
        End If

        If LedStatus.TurnedOn = False Then
            Me.BackColor = OffColor
            Me.Visible = False
            Return
        End If

        Me.Visible = True

        ' Each tick flips the colour once, so Fast gives a full on-off cycle of 500 ms and Slow
        ' one of 2 s.
        Select Case LedStatus.Blinking
            Case CPULedStatus.BlinkingEnum.NoBlinking
                Me.BackColor = OnColor
            Case CPULedStatus.BlinkingEnum.Fast
                Me.TimerBlink.Interval = 250
                Me.TimerBlink.Start()
            Case CPULedStatus.BlinkingEnum.Slow
                Me.TimerBlink.Interval = 1000
                Me.TimerBlink.Start()
        End Select

    End Sub

    Private Sub TimerBlink_Elapsed(sender As Object, e As ElapsedEventArgs) Handles TimerBlink.Elapsed

        If Me.IsDisposed Then Return
        SwitchColor()
        Me.TimerBlink.Start()

    End Sub

    Private Sub SwitchColor()
        ' The System.Timers timer raises Elapsed off the UI thread, so the call is re-run through
        ' Invoke, which waits until the colour is set.
        If Me.InvokeRequired = True Then
            Me.Invoke(New MethodInvoker(AddressOf SwitchColor))
            Exit Sub
        End If

        If Me.BackColor = OffColor Then
            Me.BackColor = OnColor
        Else
            Me.BackColor = OffColor
        End If


    End Sub

    Private Sub CpuLed_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Me.TimerBlink.Stop()
        Me.TimerBlink.Dispose()
    End Sub


End Class
