' Shows a modal dialog with the log events that DBLogEventProvider reads through a BDE built on a
' connection the caller supplies. The form's Load handler fills the view, so the connection must
' be stored before the base ShowDialog runs.
Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Forms

Public Class DBLogDialog
    Dim _SQLBDEConnection As SqlConnection

    Public Overloads Sub ShowDialog(ByVal SQL As SqlConnection)

        _SQLBDEConnection = SQL
        MyBase.ShowDialog()

    End Sub

    Private Sub RefreshLog()
        ' Clearing first keeps a repeated refresh from showing entries twice.
        MessageLogView.ClearMessages()
        Dim oListMessages As New List(Of MessageLogViewEvent)
        For Each oEvent As DBLogEvent In DBLogEventProvider.GetLogEvents(New BDE(_SQLBDEConnection))
            oListMessages.Add(oEvent)

        Next
        ' All entries are passed to the view in one call instead of one at a time.
        MessageLogView.LogMessageRange(oListMessages)
    End Sub


    Private Sub DBLogDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any failure while loading is shown in a dialog, and the form still opens with whatever
        ' the view holds.
        Try
            RefreshLog()

        Catch ex As Exception
            Dim exDialog As New ExceptionDialog(ex)
            exDialog.ShowDialog()

        End Try

    End Sub



End Class
