Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.Configuration

''' <summary>
''' Whether the suite's databases (BatchConfig, BDE, Material) answer on their configured
''' connections, and the server's version. Checked on each activation, off the UI thread.
''' </summary>
Public Class DatabaseStatusApplet
    Inherits Core.ManagementAppletBase

    Private WithEvents BackgroundWorker As New System.ComponentModel.BackgroundWorker
    Private ListViewStatus As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New()
        Me.Size = New Size(467, 160)
        ListViewStatus.Columns.Add("Database", 100)
        ListViewStatus.Columns.Add("Server", 120)
        ListViewStatus.Columns.Add("Status", 240)
        Me.Controls.Add(ListViewStatus)
    End Sub

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        ' A check still running is left to finish: RunWorkerAsync would throw on a busy worker,
        ' and the list is not cleared while its results are pending.
        If BackgroundWorker.IsBusy Then Exit Sub
        ListViewStatus.Items.Clear()
        BackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        ' Runs on a worker thread, so no control is touched here; the rows are built and passed
        ' back through e.Result.
        Dim Settings = GeneralBatchXpertSettings.Instance
        Dim Rows As New List(Of ListViewItem)
        For Each Connection In {Settings.BatchConfigConnection, Settings.BdeConnection, Settings.MaterialConnection}
            ' Only used for the row's database and server columns; a malformed connection string
            ' throws here, outside the Try, ends the whole check and arrives as e.Error.
            Dim Builder As New SqlConnectionStringBuilder(Connection)
            Dim Status As String
            Try
                Using Con As New SqlConnection(Connection)
                    Con.Open()
                    Status = "Online (SQL Server " & Con.ServerVersion & ")"
                End Using
            Catch ex As Exception
                ' The first line is enough for the list; SqlClient repeats it.
                Status = ex.Message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)(0)
            End Try
            ' For example "Data Source=SRV1;Initial Catalog=BDE" gives the row BDE, SRV1 and
            ' either Online with the server version or the error's first line.
            Rows.Add(New ListViewItem({Builder.InitialCatalog, Builder.DataSource, Status}))
        Next
        e.Result = Rows
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        ' Runs back on the UI thread; on an error no rows are added and the list stays empty.
        If e.Error IsNot Nothing Then
            Exception(e.Error)
        Else
            ListViewStatus.Items.AddRange(DirectCast(e.Result, List(Of ListViewItem)).ToArray)
        End If
    End Sub

End Class
