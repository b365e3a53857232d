''' <summary>
''' Shows version and size figures for the databases behind the SQLBDEConnection,
''' SQLBatchConfigConnection and SQLMaterialConfigConnection connections, and offers maintenance
''' actions on them. A refresh runs DatabaseMetrics.GetMetrics on the BackgroundWorker and stores
''' the result in _Metrics. When the worker completes, EndRefresh re-enables the refresh button and
''' ShowMetrics rebuilds the controls from that result. Shrink and delete buttons appear only for
''' installed databases and only when IsElevatedSQLPriviledgeLevel returns True, and each successful
''' action queues a new refresh. Exceptions from actions and from the background fetch are passed to
''' ErrorHandler instead of propagating.
''' </summary>
Public Class AdministrationTool

    Private Delegate Sub OneText(ByVal Text As String)
    Private Delegate Sub OneBool(ByVal Bin As Boolean)

    ''' <summary>
    ''' The logger is named after the runtime type name, so a derived class would log under its own
    ''' name.
    ''' </summary>
    Private Log As New SeldaRio.Logging.Logger(Me.GetType().Name)
    ''' <summary>
    ''' Written on the worker thread in DoWork and read on the UI thread in ShowMetrics. It stays
    ''' Nothing until a GetMetrics call succeeds, and it keeps its previous value when a later call
    ''' throws.
    ''' </summary>
    Private _Metrics As DatabaseMetrics

    Public Sub New()

        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        InitalizeRibbon()
    End Sub

    Friend Overrides ReadOnly Property RibbonToolTab As System.Windows.Forms.RibbonTab
        Get
            Return RibbonTab
        End Get
    End Property

    Private Sub InitalizeRibbon()
        ' Tabs are cleared before Dispose so that RibbonTab is detached from RibbonMain and stays
        ' reachable through RibbonToolTab. In design mode the ribbon is kept, so the designer can
        ' still edit it.
        If Not Me.DesignMode AndAlso RibbonMain IsNot Nothing AndAlso Not RibbonMain.Disposing Then
            RibbonMain.Tabs.Clear()
            Me.Controls.Remove(RibbonMain)
            RibbonMain.Dispose()
            RibbonMain = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Every activation requests a refresh, and BeginRefresh ignores the request if one is already
    ''' running.
    ''' </summary>
    Friend Overrides Sub Activate()
        MyBase.Activate()
        RefreshData()
    End Sub

    Public Overloads Sub RefreshData()
        BeginRefresh()
    End Sub

    Private Overloads Sub BeginRefresh()

        ' While a refresh is in progress, further requests do nothing. This way repeated clicks,
        ' activations or the Load handler never call RunWorkerAsync on a busy worker, which would
        ' throw.
        If BackgroundWorker.IsBusy Then
            Return
        End If

        ' Marshals to the UI thread so the button state changes there and the worker is started
        ' from the UI context, where RunWorkerCompleted is then raised.
        If Me.InvokeRequired Then
            Invoke(DirectCast(AddressOf BeginRefresh, MethodInvoker))
        Else
            ' Stays disabled until EndRefresh runs after the worker finishes.
            RibbonButtonRefresh.Enabled = False
            BackgroundWorker.RunWorkerAsync()
        End If

    End Sub

    Private Sub EndRefresh()

        ' The same marshalling as BeginRefresh, so ShowMetrics always touches controls on the UI
        ' thread.
        If Me.InvokeRequired Then
            Invoke(DirectCast(AddressOf EndRefresh, MethodInvoker))
        Else
            RibbonButtonRefresh.Enabled = True
            ShowMetrics()
        End If

    End Sub

    Private Sub ShowMetrics()

        ' Every button needs a non-Nothing _Metrics, and the shrink and delete buttons also need
        ' elevated privileges. For example, BdeInstalled True without elevation leaves
        ' ButtonShowBDEVersion visible but ButtonShrinkBDE, ButtonRemoveBatches and
        ' ButtonRemoveManOps hidden.
        ButtonShowBDEVersion.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.BdeInstalled)
        ButtonShowBatchConfigVersion.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.BatchConfigInstalled)
        ButtonShowMaterialConfigVersion.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.MaterialInstalled)

        ButtonShrinkBDE.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.BdeInstalled AndAlso IsElevatedSQLPriviledgeLevel())
        ButtonShrinkBatchConfig.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.BatchConfigInstalled AndAlso IsElevatedSQLPriviledgeLevel())
        ButtonShrinkMaterialConfig.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.MaterialInstalled AndAlso IsElevatedSQLPriviledgeLevel())

        ButtonShowVersion.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.BatchConfigInstalled)

        ButtonRemoveBatches.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.BdeInstalled AndAlso IsElevatedSQLPriviledgeLevel())
        ButtonRemoveManOps.Visible = (_Metrics IsNot Nothing AndAlso _Metrics.BdeInstalled AndAlso IsElevatedSQLPriviledgeLevel())

        ' Without metrics, the text boxes, group boxes and ribbon buttons keep whatever they
        ' showed before; only the button visibility above is reset.
        If _Metrics IsNot Nothing Then

            If _Metrics.BdeInstalled Then
                TextBoxBDEVersion.Text = _Metrics.BDEVersion.ToString()
                TextBoxBDESize.Text = _Metrics.BdeSize
            Else
                TextBoxBDEVersion.Text = "not installed"
                TextBoxBDESize.Text = "not installed"
            End If

            If _Metrics.BatchConfigInstalled Then
                TextBoxBatchConfigVersion.Text = _Metrics.BatchConfigVersion.ToString()
                TextBoxBatchConfigSize.Text = _Metrics.BatchConfigSize
            Else
                TextBoxBatchConfigVersion.Text = "not installed"
                TextBoxBatchConfigSize.Text = "not installed"
            End If

            If _Metrics.MaterialInstalled Then
                TextBoxMaterialConfigVersion.Text = _Metrics.MaterialVersion.ToString()
                TextBoxMaterialConfigSize.Text = _Metrics.MaterialSize
            Else
                TextBoxMaterialConfigVersion.Text = "not installed"
                TextBoxMaterialConfigSize.Text = "not installed"
            End If

            ' The per-database group appears only when at least one database exists and the set is
            ' incompatible. With DatabasesAreCompatible False and NoDatabaseInstalled False,
            ' GroupBoxVersions is shown and GroupBoxVersion is hidden. With nothing installed,
            ' GroupBoxVersion is shown but GroupBox1 is hidden.
            GroupBoxVersions.Visible = Not _Metrics.DatabasesAreCompatible And Not _Metrics.NoDatabaseInstalled
            GroupBoxVersion.Visible = Not GroupBoxVersions.Visible
            GroupBox1.Visible = Not _Metrics.NoDatabaseInstalled

            ' The order of checks matters: "not installed" wins over "?". A compatible set without
            ' BatchConfig still shows "?", because the common version is read from
            ' BatchConfigVersion.
            If _Metrics.NoDatabaseInstalled Then
                TextBoxVersion.Text = "not installed"
            ElseIf Not _Metrics.DatabasesAreCompatible Then
                TextBoxVersion.Text = "?"
            ElseIf _Metrics.BatchConfigInstalled Then
                TextBoxVersion.Text = _Metrics.BatchConfigVersion.ToString()
            Else
                TextBoxVersion.Text = "?"
            End If

            ' Counts fall back to "0" when the BDE database is absent, so stale numbers from an
            ' earlier refresh are not left behind.
            If _Metrics.BdeInstalled Then
                TextBoxBatchCount.Text = _Metrics.BdeBatchCount
                TextBoxManOpCount.Text = _Metrics.BdeManOpCount
            Else
                TextBoxBatchCount.Text = "0"
                TextBoxManOpCount.Text = "0"
            End If

            ' Ribbon actions are enabled per database, matching which connections the dialogs
            ' behind them would use.
            RibbonButtonDBLog.Enabled = _Metrics.BdeInstalled

            RibbonButtonActivitiesBDE.Enabled = _Metrics.BdeInstalled
            RibbonButtonActivitiesBatchConfig.Enabled = _Metrics.BatchConfigInstalled
            RibbonButtonActivitiesMaterialConig.Enabled = _Metrics.MaterialInstalled

        End If

    End Sub

    Private Sub ShrinkBDEDataBase()
        ' An exception from the elevation step or from the shrink reaches the click handler's Try,
        ' which then skips RefreshData.
        CheckAndElevateSQLPriviledgeLevel()
        Log.Debug("Shrinking BDE Database")
        SeldaRio.SQL.SQLTools.ShrinkDatabase(SQLBDEConnection.ConnectionString)


    End Sub

    Private Sub ShrinkBatchConfigDataBase()
        CheckAndElevateSQLPriviledgeLevel()
        Log.Debug("Shrinking BatchConfig Database")
        SeldaRio.SQL.SQLTools.ShrinkDatabase(SQLBatchConfigConnection.ConnectionString)


    End Sub

    Private Sub ShrinkMaterialConfigDataBase()
        CheckAndElevateSQLPriviledgeLevel()
        Log.Debug("Shrinking MaterialConfig Database")
        SeldaRio.SQL.SQLTools.ShrinkDatabase(SQLMaterialConfigConnection.ConnectionString)
    End Sub

    Private Sub InfoControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Sets the initial state from privileges alone. ShowMetrics later hides shrink buttons
        ' again for databases that are not installed.
        If IsElevatedSQLPriviledgeLevel() Then
            RibbonPanelAdminPrivs.Visible = False
            ButtonShrinkBatchConfig.Visible = True
            ButtonShrinkBDE.Visible = True
            ButtonShrinkMaterialConfig.Visible = True

        Else
            RibbonPanelAdminPrivs.Visible = True
            ButtonShrinkBatchConfig.Visible = False
            ButtonShrinkBDE.Visible = False
            ButtonShrinkMaterialConfig.Visible = False
        End If

        ' Loads the metrics in the background as soon as the control is loaded.
        BeginRefresh()

    End Sub

    Private Sub RibbonPanelDatabaseLog_Click(sender As Object, e As EventArgs) Handles RibbonPanelDatabaseLog.Click
        Dim Dlg As New DBLogDialog()
        ' The log dialog receives the connection object itself, unlike the activity dialogs, which
        ' take a connection string.
        Dlg.ShowDialog(SQLBDEConnection)
    End Sub

    Private Sub ButtonShrinkBDE_Click(sender As Object, e As EventArgs) Handles ButtonShrinkBDE.Click
        Try
            ' RefreshData is reached only if the shrink returned normally. It queues a background
            ' reload so the new size shows up.
            ShrinkBDEDataBase()
            RefreshData()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonShrinkBatchConfig_Click(sender As Object, e As EventArgs) Handles ButtonShrinkBatchConfig.Click
        Try
            ShrinkBatchConfigDataBase()
            RefreshData()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonShrinkMaterialConfig_Click(sender As Object, e As EventArgs) Handles ButtonShrinkMaterialConfig.Click
        Try
            ShrinkMaterialConfigDataBase()
            RefreshData()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonPanelRefresh_Click(sender As Object, e As EventArgs) Handles RibbonPanelRefresh.Click
        BeginRefresh()
    End Sub

    Private Sub BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        ' Runs on the worker thread. Handling the exception here lets RunWorkerCompleted follow
        ' normally, so EndRefresh still re-enables the refresh button and shows the previous
        ' _Metrics.
        Try
            _Metrics = DatabaseMetrics.GetMetrics(SQLBDEConnection.ConnectionString, SQLBatchConfigConnection.ConnectionString, SQLMaterialConfigConnection.ConnectionString)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        ' Raised after DoWork finishes, whether or not GetMetrics threw.
        EndRefresh()
    End Sub

    Private Sub ButtonShowBDEVersion_Click(sender As Object, e As EventArgs) Handles ButtonShowBDEVersion.Click
        Try
            Dim BDEVerDlg As New SeldaRio.BatchXpert.Forms.BDEVersionDialog()
            ' Each dialog gets a fresh database object built from the connection string, not the
            ' connection instance.
            BDEVerDlg.ShowDialog(New SeldaRio.BatchXpert.DataBase.BDE(SQLBDEConnection.ConnectionString))
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonShowBatchConfigVersion_Click(sender As Object, e As EventArgs) Handles ButtonShowBatchConfigVersion.Click
        Try
            Dim VerDlg As New SeldaRio.BatchXpert.Forms.BatchConfigVersionDialog()
            VerDlg.ShowDialog(New SeldaRio.BatchXpert.DataBase.BatchConfig(SQLBatchConfigConnection.ConnectionString))
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonShowMaterialConfigVersion_Click(sender As Object, e As EventArgs) Handles ButtonShowMaterialConfigVersion.Click
        Try
            Dim VerDlg As New SeldaRio.BatchXpert.Forms.MaterialConfigVersionDialog()
            VerDlg.ShowDialog(New SeldaRio.BatchXpert.DataBase.MaterialConfig(Me.SQLMaterialConfigConnection.ConnectionString))
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonActivitiesBatchConfig_Click(sender As Object, e As EventArgs) Handles RibbonButtonActivitiesBatchConfig.Click
        Try

            Dim Dlg As New DBActivitiesDialog()
            Dlg.ShowDialog(SQLBatchConfigConnection.ConnectionString)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonActivitiesBDE_Click(sender As Object, e As EventArgs) Handles RibbonButtonActivitiesBDE.Click
        Try
            Dim Dlg As New DBActivitiesDialog()
            Dlg.ShowDialog(SQLBDEConnection.ConnectionString)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonActivitiesMaterialConig_Click(sender As Object, e As EventArgs) Handles RibbonButtonActivitiesMaterialConig.Click
        Try
            Dim Dlg As New DBActivitiesDialog()
            Dlg.ShowDialog(SQLMaterialConfigConnection.ConnectionString)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonElevateProcess_Click(sender As Object, e As EventArgs)
        CheckAndElevateSQLPriviledgeLevel()
    End Sub

    Private Sub RibbonButtonAdminPrivs_Click(sender As Object, e As EventArgs) Handles RibbonButtonAdminPrivs.Click
        Try
            ' Unlike the shrink and delete actions, no refresh follows here, so panel and button
            ' visibility stay as they were.
            CheckAndElevateSQLPriviledgeLevel()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonShowVersion_Click(sender As Object, e As EventArgs) Handles ButtonShowVersion.Click
        ' Reuses the BatchConfig version dialog, matching TextBoxVersion, which takes its value
        ' from BatchConfigVersion.
        ButtonShowBatchConfigVersion_Click(sender, e)
    End Sub

    Private Sub ButtonRemoveBatches_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRemoveBatches.Click
        Try

            ' Cancelling the age dialog leaves both tables and the connection untouched.
            Dim Dlg As New DeleteOldBdeDataSelectionDialog()

            If Dlg.ShowDialog() = DialogResult.OK Then
                ' The shared SQLBDEConnection is opened only when needed, but the Finally block
                ' closes it in every case, even if it was already open before.
                Dim SQLConn As SqlClient.SqlConnection = SQLBDEConnection

                If SQLConn.State <> ConnectionState.Open Then
                    SQLConn.Open()
                End If

                Try
                    LogMessage(String.Format("Deleting batches older than {0} days", Dlg.SelectedAge.TotalDays))

                    Dim SQLText As String
                    ' @Days is subtracted from the server's current time. With a SelectedAge of 30
                    ' days, a row stamped 31 days ago is deleted and one stamped 29 days ago is
                    ' kept.
                    SQLText = "Delete from BDE_CHARGE where TIME_ID < DATEADD(day, -@Days, GETDATE())"
                    Dim DeletedRows As Integer
                    Using SQLCommandDeleteBatches As New SqlClient.SqlCommand(SQLText, SQLConn)
                        SQLCommandDeleteBatches.Parameters.AddWithValue("@Days", Dlg.SelectedAge.TotalDays)
                        ' Five times the command's timeout; with the SqlCommand default of 30
                        ' seconds this allows 150 seconds for a large delete.
                        SQLCommandDeleteBatches.CommandTimeout = SQLCommandDeleteBatches.CommandTimeout * 5
                        ' ExecuteNonQuery returns the number of rows affected, which is logged
                        ' next.
                        DeletedRows = SQLCommandDeleteBatches.ExecuteNonQuery()
                    End Using

                    LogMessage(String.Format("{0} batches where deleted", DeletedRows))

                    LogMessage(String.Format("Deleting batch transfers older than {0} days", Dlg.SelectedAge.TotalDays))

                    ' Transfers are filtered on TIME_ID_START with the same age. The two deletes
                    ' are separate statements without a transaction, so if this one fails, the
                    ' batches already deleted stay deleted.
                    SQLText = "Delete from BDE_BATCH_TRANSFER where TIME_ID_START < DATEADD(day, -@Days, GETDATE())"
                    Using SQLCommandDeleteTransfers As New SqlClient.SqlCommand(SQLText, SQLConn)
                        SQLCommandDeleteTransfers.Parameters.AddWithValue("@Days", Dlg.SelectedAge.TotalDays)
                        SQLCommandDeleteTransfers.CommandTimeout = SQLCommandDeleteTransfers.CommandTimeout * 5
                        DeletedRows = SQLCommandDeleteTransfers.ExecuteNonQuery()
                    End Using

                    LogMessage(String.Format("{0} batch transfers where deleted", DeletedRows))
                Finally
                    ' The connection is closed even when a delete throws. The exception then skips
                    ' RefreshData and goes to the outer Catch.
                    SQLConn.Close()
                End Try

                ' Reloads the metrics so TextBoxBatchCount reflects the deletion.
                RefreshData()

            End If
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonRemoveManOps_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRemoveManOps.Click
        Try

            ' Uses the same age dialog and open/close handling as ButtonRemoveBatches, but with a
            ' single delete on BDE_MANUAL_OP.
            Dim Dlg As New DeleteOldBdeDataSelectionDialog()

            If Dlg.ShowDialog() = DialogResult.OK Then
                Dim SQLConn As SqlClient.SqlConnection = SQLBDEConnection

                If SQLConn.State <> ConnectionState.Open Then
                    SQLConn.Open()
                End If

                Try
                    LogMessage(String.Format("Deleting manual operations older than {0} days", Dlg.SelectedAge.TotalDays))

                    Dim SQLText As String
                    SQLText = "Delete from BDE_MANUAL_OP where TIME_ID < DATEADD(day, -@Days, GETDATE())"
                    Dim SQLCommandDelete As New SqlClient.SqlCommand(SQLText, SQLConn)
                    SQLCommandDelete.Parameters.AddWithValue("@Days", Dlg.SelectedAge.TotalDays)
                    ' Five times the default timeout, as in the batch delete.
                    SQLCommandDelete.CommandTimeout = SQLCommandDelete.CommandTimeout * 5
                    Dim DeletedRows As Integer = SQLCommandDelete.ExecuteNonQuery()

                    LogMessage(String.Format("{0} manual operations where deleted", DeletedRows))
                Finally
                    SQLConn.Close()
                End Try

                ' Refreshes so TextBoxManOpCount shows the count after the deletion.
                RefreshData()

            End If
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

End Class
