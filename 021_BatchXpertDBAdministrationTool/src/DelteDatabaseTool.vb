''' <summary>
''' A ribbon tool view that shows which of three databases are installed, with their versions, and
''' offers to drop each one once the user has elevated SQL privileges. Metrics are read on a
''' BackgroundWorker thread into the shared _Metrics field, and the UI is updated only afterwards,
''' on the UI thread. The order is BeginRefresh, then DoWork, then RunWorkerCompleted, then
''' EndRefresh, then ShowMetrics. Each delete button asks for confirmation, drops the database
''' behind one of three connection strings, and then starts a new refresh.
''' </summary>
Public Class DelteDatabaseTool
    Inherits ToolViewBase
    Private Log As New SeldaRio.Logging.Logger(Me.GetType.Name)
    ''' <summary>
    ''' Written by the worker thread and read on the UI thread by ShowMetrics. It stays Nothing
    ''' until a metrics read succeeds, and a failed read keeps the previous value.
    ''' </summary>
    Private _Metrics As DatabaseMetrics
    Private Delegate Sub OneText(Text As String)
    Private Delegate Sub OneBool(Bin As Boolean)

    Friend Overrides ReadOnly Property RibbonToolTab As RibbonTab
        Get
            Return RibbonTab
        End Get
    End Property

    ''' <summary>
    ''' Runs only at runtime, right after InitializeComponent. It clears, removes and disposes the
    ''' designer's RibbonMain, which leaves RibbonTab to be exposed through RibbonToolTab.
    ''' </summary>
    Private Sub InitalizeRibbon()
        If Not Me.DesignMode AndAlso RibbonMain IsNot Nothing AndAlso Not RibbonMain.Disposing Then
            Call RibbonMain.Tabs.Clear()
            Me.Controls.Remove(RibbonMain)
            RibbonMain.Dispose()
            RibbonMain = Nothing
        End If
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Call InitalizeRibbon()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Friend Overrides Sub Activate()
        MyBase.Activate()
        Call RefreshData()
    End Sub

    ''' <summary>
    ''' The SqlConnection is only built here to read the database name from the connection string
    ''' for the confirmation text. After a Yes, the database is dropped and a refresh updates the
    ''' button visibility and the version boxes.
    ''' </summary>
    Private Sub DelteDatabase(sql As String)
        Dim Con As New SqlClient.SqlConnection(sql)
        If MsgBox(ltDeleteWarning.ToString(Con.Database), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Call SeldaRio.SQL.SQLTools.DropDatabase(Con)
            Call RefreshData()
        End If
    End Sub

    Sub RefreshData()
        Me.BeginRefresh()
    End Sub

    ''' <summary>
    ''' If the worker is already busy, the call is ignored, so overlapping refreshes collapse into
    ''' one. Calls from other threads are marshalled to the UI thread with Invoke because they touch
    ''' controls. The refresh button stays disabled until EndRefresh runs.
    ''' </summary>
    Private Sub BeginRefresh()
        If Not BackgroundWorker.IsBusy Then
            If Me.InvokeRequired Then
                Dim Deleg As New MethodInvoker(AddressOf BeginRefresh)
                Me.Invoke(Deleg)
            Else
                RibbonButtonRefresh.Enabled = False
                BackgroundWorker.RunWorkerAsync()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs from RunWorkerCompleted and marshals to the UI thread if it is needed. It enables the
    ''' refresh button again before the metrics are shown.
    ''' </summary>
    Private Sub EndRefresh()
        If Me.InvokeRequired Then
            Dim Deleg As New MethodInvoker(AddressOf EndRefresh)
            Me.Invoke(Deleg)
        Else
            RibbonButtonRefresh.Enabled = True
            Call ShowMetrics()
        End If
    End Sub

    ''' <summary>
    ''' A delete button is shown only when three conditions all hold: metrics exist, that component
    ''' is installed, and privileges are elevated. For example, if BDE is installed but privileges
    ''' are not elevated, ButtonDeleteBDE stays hidden.
    ''' </summary>
    Private Sub ShowMetrics()
        If _Metrics IsNot Nothing AndAlso _Metrics.BdeInstalled AndAlso IsElevatedSQLPriviledgeLevel() Then
            ButtonDeleteBDE.Visible = True
        Else
            ButtonDeleteBDE.Visible = False
        End If

        If _Metrics IsNot Nothing AndAlso _Metrics.BatchConfigInstalled AndAlso IsElevatedSQLPriviledgeLevel() Then
            ButtonDeleteBatchConfig.Visible = True
        Else
            ButtonDeleteBatchConfig.Visible = False
        End If

        If _Metrics IsNot Nothing AndAlso _Metrics.MaterialInstalled AndAlso IsElevatedSQLPriviledgeLevel() Then
            ButtonDelteMaterialConfig.Visible = True
        Else
            ButtonDelteMaterialConfig.Visible = False
        End If

        ' If no metrics were ever read, the version text boxes keep whatever text they had.
        If _Metrics IsNot Nothing Then
            If _Metrics.BdeInstalled Then
                Me.TextBoxBDEVersion.Text = _Metrics.BDEVersion.ToString
            Else
                Me.TextBoxBDEVersion.Text = "not installed"
            End If
            If _Metrics.BatchConfigInstalled Then
                Me.TextBoxBatchConfigVersion.Text = _Metrics.BatchConfigVersion.ToString
            Else
                Me.TextBoxBatchConfigVersion.Text = "not installed"
            End If
            If _Metrics.MaterialInstalled Then
                Me.TextBoxMaterialConfigVersion.Text = _Metrics.MaterialVersion.ToString
            Else
                Me.TextBoxMaterialConfigVersion.Text = "not installed"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Privileges are raised before the shrink, so an elevation failure stops the shrink from
    ''' running.
    ''' </summary>
    Private Sub ShrinkBDEDataBase()
        Call CheckAndElevateSQLPriviledgeLevel()
        Log.Debug("Shrinking BDE Database")
        Call SeldaRio.SQL.SQLTools.ShrinkDatabase(SQLBDEConnection.ConnectionString)
    End Sub

    Private Sub ShrinkBatchConfigDataBase()
        Call CheckAndElevateSQLPriviledgeLevel()
        Log.Debug("Shrinking BatchConfig Database")
        Call SeldaRio.SQL.SQLTools.ShrinkDatabase(SQLBatchConfigConnection.ConnectionString)
    End Sub

    Private Sub ShrinkMaterialConfigDataBase()
        Call CheckAndElevateSQLPriviledgeLevel()
        Log.Debug("Shrinking MaterialConfig Database")
        Call SeldaRio.SQL.SQLTools.ShrinkDatabase(SQLMaterialConfigConnection.ConnectionString)
    End Sub

    ''' <summary>
    ''' These first visibility settings depend on privileges alone. ShowMetrics later narrows the
    ''' buttons further, based on what is actually installed.
    ''' </summary>
    Private Sub InfoControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If IsElevatedSQLPriviledgeLevel() Then
            RibbonPanelAdminPrivs.Visible = False
            ButtonDeleteBatchConfig.Visible = True
            ButtonDeleteBDE.Visible = True
            Me.ButtonDelteMaterialConfig.Visible = True
        Else
            RibbonPanelAdminPrivs.Visible = True
            ButtonDeleteBatchConfig.Visible = False
            ButtonDeleteBDE.Visible = False
            Me.ButtonDelteMaterialConfig.Visible = False
        End If

        Me.BeginRefresh()
    End Sub

    Private Sub RibbonPanelRefresh_Click(sender As Object, e As EventArgs) Handles RibbonPanelRefresh.Click
        Me.BeginRefresh()
    End Sub

    ''' <summary>
    ''' Exceptions are handled here, on the worker thread, so RunWorkerCompleted still fires and the
    ''' refresh button is enabled again.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Try
            _Metrics = DatabaseMetrics.GetMetrics(SQLBDEConnection.ConnectionString, SQLBatchConfigConnection.ConnectionString, SQLMaterialConfigConnection.ConnectionString)
        Catch ex As Exception
            Call ErrorHandler(ex)
        End Try
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        Call EndRefresh()
    End Sub

    ''' <summary>
    ''' Each delete handler passes its own connection string to DelteDatabase and routes any failure
    ''' to ErrorHandler instead of letting it escape the click event.
    ''' </summary>
    Private Sub ButtonDeleteBDE_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDeleteBDE.Click
        Try
            DelteDatabase(SQLBDEConnection.ConnectionString)
        Catch ex As Exception
            Call ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonDeleteBatchConfig_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDeleteBatchConfig.Click
        Try
            DelteDatabase(SQLBatchConfigConnection.ConnectionString)
        Catch ex As Exception
            Call ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonDelteMaterialConfig_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDelteMaterialConfig.Click
        Try
            DelteDatabase(SQLMaterialConfigConnection.ConnectionString)
        Catch ex As Exception
            Call ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Elevating privileges does not change which buttons or panels are visible; that changes only
    ''' on the next ShowMetrics or Load.
    ''' </summary>
    Private Sub RibbonButtonAdminPrivs_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonAdminPrivs.Click
        Try
            CheckAndElevateSQLPriviledgeLevel()
        Catch ex As Exception
            Call ErrorHandler(ex)

        End Try
    End Sub

End Class
