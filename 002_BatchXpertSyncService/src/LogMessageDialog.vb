' Shows Trace output in the dialog's log view, adding a listener on load and removing it on close
' so it stops receiving messages.
Imports SeldaRio.Logging
Public Class LogMessageDialog
    Dim LogListener As MessageLogViewTraceListener

    Private Sub LogMessageDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LogListener = New SeldaRio.Logging.MessageLogViewTraceListener(Me.MessageLogView1)
        Trace.Listeners.Add(LogListener)
    End Sub

    Private Sub LogMessageDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Trace.Listeners.Remove(LogListener)
    End Sub
End Class
