Public Class DeleteOldBdeDataSelectionDialog

    Public Property SelectedAge() As TimeSpan
        Get
            Return TimeSpan.FromDays(NumericUpDownAge.Value)
        End Get
        Set(ByVal value As TimeSpan)
            ' The value must be between 30 and 100000 days, the range of NumericUpDownAge.
            NumericUpDownAge.Value = value.TotalDays
        End Set
    End Property

    Public Property SelectedDate() As DateTime
        Get
            Return DateTimePickerTime.Value
        End Get
        Set(ByVal value As DateTime)
            DateTimePickerTime.Value = value
        End Set
    End Property

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        NumericUpDownAge.Value = 365

    End Sub

    ''' <summary>
    ''' This handler and NumericUpDownAge_ValueChanged keep days and date in step. For example, 365
    ''' days gives the date Now minus 365 days.
    ''' </summary>
    Private Sub DateTimePickerTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePickerTime.ValueChanged
        ' A date fewer than 30 or more than 100000 days back falls outside the range of
        ' NumericUpDownAge, so the days are limited to that range.
        Dim days As Decimal = CDec(Now.Subtract(DateTimePickerTime.Value).TotalDays)
        NumericUpDownAge.Value = Math.Min(NumericUpDownAge.Maximum, Math.Max(NumericUpDownAge.Minimum, days))
    End Sub

    Private Sub NumericUpDownAge_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownAge.ValueChanged
        DateTimePickerTime.Value = Now.Subtract(TimeSpan.FromDays(NumericUpDownAge.Value))
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
