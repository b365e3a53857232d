' Shows a PLC's name, five of its LEDs and a network colour, and opens a read-only property grid
' on the PLC when clicked. Setting PLCStatus redraws everything through RefreshView. Set
' isProfibus before PLCStatus, because changing isProfibus alone does not redraw.
Imports SeldaRio.Forms

Public Class CpuView


    Private Sub FieldBusStationView_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim PLCData As New ReadOnlyPropertyGridDialog(Me.PLCStatus)

        PLCData.Show()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim PLCData As New ReadOnlyPropertyGridDialog(Me.PLCStatus)

        PLCData.Show()
    End Sub

    Public Property PLCStatus As PLC
        Get
            Return _PLCStatus
        End Get
        Set(value As PLC)
            _PLCStatus = value
            RefreshView()

        End Set
    End Property
    Dim _PLCStatus As PLC

    Public Property isProfibus As Boolean
        Get
            Return _isProfibus
        End Get
        Set(value As Boolean)
            _isProfibus = value
        End Set
    End Property
    Dim _isProfibus As Boolean

    Private Sub RefreshView()

        If PLCStatus Is Nothing Then
            Exit Sub
        End If
        Me.lblName.Text = Me.PLCStatus.Configuration.Name

        ' FindLED returns Nothing for a missing ID, which makes that CpuLed hide itself.
        Me.ledSF.LedStatus = FindLED(1)
        Me.ledStop.LedStatus = FindLED(5)
        Me.ledRun.LedStatus = FindLED(4)
        Me.ledBusF2.LedStatus = FindLED(12)
        Me.ledBF1.LedStatus = FindLED(11)

        Dim deviceColor As Color
        If isProfibus = False Then
            deviceColor = Color.Green
        Else
            deviceColor = Color.Purple
        End If

        Me.Panel1.BackColor = deviceColor
        Me.PaFildbusDrop.BackColor = deviceColor


    End Sub

    Private Function FindLED(id As Integer) As CPULedStatus

        ' Returns the first status in Leds with a matching ID, so later duplicates are ignored.
        ' PLCStatus must not be Nothing here.
        For Each Status As CPULedStatus In Me.PLCStatus.Leds
            If Status.ID = id Then
                Return Status
            End If
        Next
        Return Nothing
    End Function

    Private Sub FieldBusStationView_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' RefreshView exits at once on Nothing, so the labels keep their last text.
        Me.PLCStatus = Nothing
        Me.PictureBox1.Dispose()
    End Sub
End Class
