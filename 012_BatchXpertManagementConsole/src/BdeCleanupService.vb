' Manages two monthly Task Scheduler jobs that clean up old batch data and old manual-operation
' data; both jobs live in one task folder. RefreshTasks caches that folder's tasks. It also reads
' each installed task's age argument back into BatchMaxAge and ManOpMaxAge. The installed checks
' and task getters filter that cache by full path. InstallTasks deletes the cached tasks, then
' registers one task for each enabled flag with the current age, but it does not reload the cache.
Imports SeldaRio.Logging
Imports Microsoft.Win32.TaskScheduler
Imports SeldaRio.BatchXpert.Environment

Public Class BdeCleanupService
  Private Log As Logger = New Logger(Me.GetType.Name)
  ''' <summary>
  ''' Folder prefix that selects the tasks this class owns; both full task paths below sit under it.
  ''' </summary>
  Const STasksBaseName = "\SeldaRio\BatchXpert\Database"
  Dim STasksBatchCleanupName As String = "\SeldaRio\BatchXpert\Database\Historic Batch Cleanup"
  Dim STasksManOpCleanupName As String = "\SeldaRio\BatchXpert\Database\Historic ManOp Cleanup"

  ''' <summary>
  ''' Nothing means not loaded yet; the Tasks getter then calls RefreshTasks, which fills it through
  ''' the setter.
  ''' </summary>
  Private _Tasks As IEnumerable(Of Task) = Nothing
  Private Property Tasks As IEnumerable(Of Task)
    Get
      If _Tasks Is Nothing Then
        RefreshTasks()
      End If
      Return _Tasks
    End Get
    Set(value As IEnumerable(Of Task))
      _Tasks = value
    End Set
  End Property

  Public ReadOnly Property isBatchCleanupTaskInstalled As Boolean
    Get
      Return Tasks.Where(Function(t) t.Path = STasksBatchCleanupName).Count > 0
    End Get
  End Property
  Public ReadOnly Property BatchCleanupTask As Task
    Get
      If Not isBatchCleanupTaskInstalled Then Return Nothing
      Return Tasks.Where(Function(t) t.Path = STasksBatchCleanupName).First
    End Get
  End Property
  Public ReadOnly Property isManOpCleanupTaskInstalled As Boolean
    Get
      Return Tasks.Where(Function(t) t.Path = STasksManOpCleanupName).Count > 0
    End Get
  End Property
  Public ReadOnly Property ManOpCleanupTask As Task
    Get
      If Not isManOpCleanupTaskInstalled Then Return Nothing
      Return Tasks.Where(Function(t) t.Path = STasksManOpCleanupName).First
    End Get
  End Property

  Public Property BatchMaxAge As TimeSpan
  Public Property ManOpMaxAge As TimeSpan
  Sub New()
    BatchMaxAge = TimeSpan.FromDays(365)
    ManOpMaxAge = TimeSpan.FromDays(365)
    ActivateBatchCleanupTask = True
    ActivateManOpCleanupTask = True
  End Sub
  Public Sub RefreshTasks()
    Dim TS = New Microsoft.Win32.TaskScheduler.TaskService
    ' ToList takes one snapshot, so the checks below and later reads do not query the scheduler
    ' again.
    Tasks = TS.AllTasks.Where(Function(t) t.Path.StartsWith(STasksBaseName)).ToList

    ' Only installed tasks overwrite the ages; otherwise the earlier values, such as 365 days from
    ' the constructor, stay.
    If isBatchCleanupTaskInstalled Then
      Dim ACT As ExecAction = BatchCleanupTask.Definition.Actions(0)
      BatchMaxAge = GetAgeFromArguments(ACT.Arguments)
    End If
    If isManOpCleanupTaskInstalled Then
      Dim ACT As ExecAction = ManOpCleanupTask.Definition.Actions(0)
      ManOpMaxAge = GetAgeFromArguments(ACT.Arguments)
    End If
  End Sub

  ''' <summary>
  ''' Takes everything after the first "age=" as whole days, e.g. "-batch -age=360" gives "360" and
  ''' so 360 days, so the number must end the argument string.
  ''' </summary>
  Private Function GetAgeFromArguments(arguments As String) As TimeSpan
    'c:\program files (x86)\SeldaRio\BatchXpert\Command-line Tools\quatara.exe" -batch -age=360
    Dim StartIndex = arguments.IndexOf("age=") + "age=".Length
    Dim Substr = arguments.Substring(StartIndex)
    Return TimeSpan.FromDays(Integer.Parse(Substr))
  End Function

  Public Property ActivateBatchCleanupTask As Boolean
  Public Property ActivateManOpCleanupTask As Boolean
  Public Sub InstallTasks()
    Try
      ' Removes the cached tasks first, so a cleanup that is now switched off does not stay
      ' registered.
      UninstallBackupTasks()
      Log.Info("Installing Scheduled Tasks for Automatic Historical Batch and Manual operation data")

      Dim TS = New Microsoft.Win32.TaskScheduler.TaskService
      If Me.ActivateBatchCleanupTask Then
        Log.Debug("Creating Batch Cleanup Task")
        ' Fires on day 1 of every month at 03:30, with the boundary set from today's date.
        Dim MT = New MonthlyTrigger(1, MonthsOfTheYear.AllMonths)
        MT.StartBoundary = New DateTime(Now.Year, Now.Month, Now.Day, 3, 30, 0)

        ' TotalDays becomes the argument text, e.g. 365 days gives "-batch -age=365", which
        ' GetAgeFromArguments parses back.
        Dim Task = TS.AddTask(Me.STasksBatchCleanupName, MT, New ExecAction("""" & BxInstallation.GetBatchXpertCommandLineToolsPath() & "QuataRa.exe""", "-batch -age=" & BatchMaxAge.TotalDays, Nothing), Nothing, Nothing, TaskLogonType.InteractiveToken)
        Log.Debug("Installed Scheduled task: " & Task.Name)
      End If
      If ActivateManOpCleanupTask Then
        Log.Debug("Creating Manual Operations Cleanup Task")
        Dim MT = New MonthlyTrigger(1, MonthsOfTheYear.AllMonths)
        MT.StartBoundary = New DateTime(Now.Year, Now.Month, Now.Day, 3, 30, 0)

        Dim Task = TS.AddTask(Me.STasksManOpCleanupName, MT, New ExecAction("""" & BxInstallation.GetBatchXpertCommandLineToolsPath() & "QuataRa.exe""", "-manop -age=" & ManOpMaxAge.TotalDays, Nothing), Nothing, Nothing, TaskLogonType.InteractiveToken)
        Log.Debug("Installed Scheduled task: " & Task.Name)
      End If
      Log.Info("All Scheduled Task successfully Created")
    Catch ex As Exception
      Log.Error(ex)
      ' Rethrown after logging so the caller can report the failure.
      Throw
    End Try

  End Sub

  Public Sub UninstallBackupTasks()
    For Each Task In _Tasks
      Log.Debug("Removing Scheduled task: " & Task.Name)
      ' Deletes each task by name from its own folder, using the list from the last refresh.
      Task.Folder.DeleteTask(Task.Name, True)
    Next
    Log.Info("All Scheduled Tasks successfully Removed")
  End Sub

  Public Sub ShowDetailForTasks()
    Process.Start("Taskschd.msc", STasksBaseName)
  End Sub

End Class
