Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports BatchXpert_Launcher
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.SQL

Public Class LauncherTests
    Implements IClassFixture(Of LauncherFixture)

    Private ReadOnly _Plant As LauncherFixture

    Public Sub New(plant As LauncherFixture)
        _Plant = plant
    End Sub

    ''' <summary>
    ''' Runs the launcher's form Main on its own UI thread, as the program does, with a start-up manager of its own (the
    ''' program has one a process), keeps the errors the manager reports and closes the error dialogs it shows.
    ''' </summary>
    Private NotInheritable Class LauncherRun
        Public Form As Main
        Public ReadOnly Errors As New List(Of Exception)
        Public ErrorDialogsClosed As Integer
        Private ReadOnly _Finished As New ManualResetEventSlim
        Private ReadOnly _Thread As Thread

        Public Sub New()
            GetType(StartupManager).GetField("_Instance", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New StartupManager)
            AddHandler StartupManager.Instance.ErrorOccoured, Sub(s, e) Errors.Add(e.Exception)
            AddHandler StartupManager.Instance.StartupFinished, Sub(s, e) _Finished.Set()
            Dim created As New ManualResetEventSlim
            _Thread = New Thread(Sub()
                                     Form = New Main
                                     created.Set()
                                     Application.Run(Form)
                                 End Sub)
            _Thread.SetApartmentState(ApartmentState.STA)
            _Thread.Start()
            Assert.True(created.Wait(30000), "Main was not created")
        End Sub

        Public ReadOnly Property Ended As Boolean
            Get
                Return Not _Thread.IsAlive
            End Get
        End Property

        ''' <summary>waits (closing error dialogs) until the condition holds; False when it does not in time</summary>
        Public Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
            Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
            While Not condition()
                If DateTime.Now > deadline Then Return False
                Try
                    ' Under Mono, Invoke waits for ever when Main closes before the call has run; this wait is bounded.
                    If Form.IsHandleCreated AndAlso Not Form.IsDisposed Then
                        Form.BeginInvoke(Sub()
                                             For Each dialog In Application.OpenForms.OfType(Of SeldaRio.Forms.ExceptionDialog)().ToList()
                                                 dialog.Close()
                                                 ErrorDialogsClosed += 1
                                             Next
                                         End Sub).AsyncWaitHandle.WaitOne(10000)
                    End If
                Catch ex As Exception When TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
                End Try
                Thread.Sleep(200)
            End While
            Return True
        End Function

        ''' <summary>waits until the start-up has finished and Main has gone to the tray</summary>
        Public Sub WaitForTray()
            Assert.True(WaitFor(Function() _Finished.IsSet AndAlso Not Form.Visible, 120), "the start-up did not end in the tray")
        End Sub

        ''' <summary>shuts the system down from this process (as the tray menu does after its warning); Main closes</summary>
        Public Sub ShutDown()
            StartupManager.Instance.BeginShutdown()
            Assert.True(WaitFor(Function() Ended, 30), "Main did not close after the shutdown")
        End Sub
    End Class

    <Fact>
    Public Sub StartupRunsEveryStepToTheTray()
        Dim run As New LauncherRun
        Try
            run.WaitForTray()
            ' The project's databases are attached and the project named after PROJECT_INFORMATION.
            Assert.Equal("Test plant", StartupManager.Instance.CurrentProject.ProjectName)
            Assert.Equal("P-16", StartupManager.Instance.CurrentProject.ProjectID)
            Assert.True(SQLTools.DatabaseExists(_Plant.ConnectionString("Material")))
            ' The default report templates were written to the project's report folder.
            Assert.True(File.Exists(Path.Combine(_Plant.ProjectFolder, "Reports", "BatchTrace", "Default.rtf")))
            ' The visualisation settings were written beside the visualisation project, which runs.
            Assert.Contains("BatchConfig", File.ReadAllText(Path.Combine(_Plant.ProjectFolder, "plant", "BX.ini")))
            Assert.True(_Plant.RuntimeAnswers())
            ' Under Mono, Process.WaitForInputIdle answers False at once, so the launcher reports that the visualisation
            ' did not start in time (its only error here) and goes on to the tray.
            Assert.All(run.Errors, Sub(ex) Assert.IsType(Of TimeoutException)(ex))
        Finally
            run.ShutDown()
            _Plant.EndRuntime()
        End Try
    End Sub

    <Fact>
    Public Sub StartupWithTheDatabaseCheckRunsSqlRepair()
        GeneralBatchXpertSettings.Instance.StartupCheckDatabases = True
        Dim run As New LauncherRun
        Try
            run.WaitForTray()
            Assert.True(File.Exists(Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetLogfilePath(), "SqlRepair.log")))
        Finally
            GeneralBatchXpertSettings.Instance.StartupCheckDatabases = False
            run.ShutDown()
            _Plant.EndRuntime()
        End Try
    End Sub

    <Fact>
    Public Sub TrayMenuStartsTheProgramOfTheInstallation()
        Dim form As New Main
        Dim menu = CType(GetType(Main).GetProperty("ContextMenuStripNotifyIcon", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), ContextMenuStrip)
        menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(item) item.Text = "Management Console").PerformClick()

        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        While _Plant.Starts("BatchXpert Management Console.exe").Length = 0 AndAlso DateTime.Now < deadline
            Thread.Sleep(100)
        End While
        Assert.Single(_Plant.Starts("BatchXpert Management Console.exe"))
        form.Dispose()
    End Sub

    <Fact>
    Public Sub ShutdownArgumentStopsTheStartedSystem()
        Dim run As New LauncherRun
        Try
            run.WaitForTray()
            Assert.True(SQLTools.DatabaseExists(_Plant.ConnectionString("BatchConfig")))

            Dim shutdown As Process = LauncherFixture.Start("BatchXpert Launcher.exe", "-shutdown")
            Assert.True(shutdown.WaitForExit(60000), "the launcher did not end after -shutdown")

            ' The databases are detached and their versions written to the project file.
            For Each database In {"BatchConfig", "BDE", "Material"}
                Assert.False(SQLTools.DatabaseExists(_Plant.ConnectionString(database)), database & " is still attached")
            Next
            Dim project As BatchXpertProjectFile = BatchXpertProjectFile.LoadNew(_Plant.ProjectFileName)
            Assert.Equal("1.6.0.0", project.DataBaseVersion)
            Assert.Equal(project.LastStartedSQLServerVersion, project.DataBaseFileVersion)
        Finally
            run.ShutDown()
            _Plant.EndRuntime()
        End Try
    End Sub

    <Fact>
    Public Sub StartupWithoutSqlServerShowsTheErrorDialogAndCloses()
        Dim settings As GeneralBatchXpertSettings = GeneralBatchXpertSettings.Instance
        Dim connection As String = settings.BatchConfigConnection
        ' No server listens on the port of the stopped stand-in.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim deadPort As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        settings.BatchConfigConnection = connection.Replace("," & _Plant.SqlPort & ";", "," & deadPort & ";") & ";Connect Timeout=2"
        Try
            Dim run As New LauncherRun
            ' The server check tries twice, 30 s apart, before the launcher gives up.
            Assert.True(run.WaitFor(Function() run.Ended, 150), "Main did not close")
            Assert.Equal(1, run.ErrorDialogsClosed)
            Assert.Equal("The SQL Server is not available.", Assert.Single(run.Errors).Message)
            Assert.Null(StartupManager.Instance.CurrentProject)
        Finally
            settings.BatchConfigConnection = connection
        End Try
    End Sub
End Class
