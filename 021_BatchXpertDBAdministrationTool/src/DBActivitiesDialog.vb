' Lists the sessions connected to one SQL Server database, read from sys.sysprocesses, in a
' ListView. Show or ShowDialog builds the shared connection from a connection string and fills the
' list before the form appears. The refresh button fills it again on the same connection, and OK
' closes that connection. The database filter is the Initial Catalog of the connection string, so
' it cannot change while the form is open.
Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Forms
Public Class DBActivitiesDialog
    Private _SQLConnection As SqlConnection


    ''' <summary>
    ''' Rejects a null or empty string before anything is built, so RefreshData always has a
    ''' connection to use.
    ''' </summary>
    Overloads Sub Show(ByVal SQLConnectionString As String)
        If String.IsNullOrEmpty(SQLConnectionString) Then
            Throw New ArgumentNullException("SQLConnection", "The SQL Connection can not be NULL")
        Else
            _SQLConnection = New SqlConnection(SQLConnectionString)
            ' Fills the list before the form appears, so the first view already holds data or the
            ' error has already been shown.
            RefreshData()
            MyBase.Show()
        End If
    End Sub

    Overloads Sub ShowDialog(ByVal SQLConnectionString As String)
        If String.IsNullOrEmpty(SQLConnectionString) Then
            Throw New ArgumentNullException("SQLConnection", "The SQL Connection can not be NULL")
        Else
            _SQLConnection = New SqlConnection(SQLConnectionString)
            RefreshData()
            MyBase.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Shows the exception in a modal dialog and returns, so the form stays open after a failed
    ''' query.
    ''' </summary>
    Private Sub ErrorHandler(ByVal ex As Exception)
        Dim exDialog As New ExceptionDialog(ex)
        exDialog.ShowDialog()

    End Sub

    ''' <summary>
    ''' SqlDataAdapter.Fill opens a closed connection and closes it again, so this method does not
    ''' open it itself.
    ''' </summary>
    Sub RefreshData()

        Dim oDataAdapter As New SqlDataAdapter

        Try

            ' The grouping folds together rows of the same host, program, open transaction count
            ' and status into one line.
            Dim oCommand As New SqlCommand("SELECT db_name(dbid) as DatabaseName, program_name, hostname, open_tran, status FROM sys.sysprocesses WHERE(dbid > 0) AND db_name(dbid) = @DBName GROUP BY dbid, hostname, program_name, open_tran, status", _SQLConnection)
            Dim oDataTable As New DataTable
            ' Initial Catalog=Sales in the connection string gives the label "Sales" and @DBName =
            ' "Sales".
            Dim oSqlConnectionStringBuilder As New SqlConnectionStringBuilder(_SQLConnection.ConnectionString)
            Me.ToolStripLabelDatabase.Text = oSqlConnectionStringBuilder.InitialCatalog
            oCommand.Parameters.Add("@DBName", SqlDbType.NVarChar).Value = oSqlConnectionStringBuilder.InitialCatalog
            oDataAdapter.SelectCommand = oCommand
            oDataAdapter.Fill(oDataTable)

            ' The list is cleared only after Fill succeeds, so a failed query leaves the earlier
            ' rows on screen.
            Me.ListView.Items.Clear()
            For Each oRow As DataRow In oDataTable.Rows
                Dim oLVI As ListViewItem
                oLVI = Me.ListView.Items.Add(oRow(0).ToString)
                ' TrimEnd removes the trailing spaces these fixed-width sysprocesses columns are
                ' padded with.
                oLVI.SubItems.Add(oRow(1).ToString.TrimEnd(" "c))
                oLVI.SubItems.Add(oRow(2).ToString.TrimEnd(" "c))
                ' The status column (index 4) is shown before open_tran (index 3), so the column
                ' order differs from the SELECT.
                oLVI.SubItems.Add(oRow(4).ToString.TrimEnd(" "c))
                oLVI.SubItems.Add(oRow(3).ToString.TrimEnd(" "c))

            Next
        Catch ex As Exception
            ErrorHandler(ex)
        End Try


    End Sub


    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        If _SQLConnection IsNot Nothing Then
            If _SQLConnection.State = ConnectionState.Open Then
                _SQLConnection.Close()
            End If
        End If
        Me.Close()
    End Sub

    Private Sub ToolStripButtonRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRefresh.Click
        RefreshData()
    End Sub
End Class
