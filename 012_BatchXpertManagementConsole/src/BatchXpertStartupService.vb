' Keeps one Windows Task Scheduler task that starts the BatchXpert launcher when the current user
' logs on. The scheduler's tasks under the startup path are loaded lazily into a cached list.
' StartupDelay is read back from the installed task's trigger, so a refresh overwrites any value
' set earlier. InstallTasks registers the task, Upgrade repoints its action at the current install
' path, and UninstallTasks deletes whatever the cached list holds.
Imports Microsoft.Win32.TaskScheduler
Imports System.Security.Principal
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.Logging
Imports System.Linq

Public Class BatchXpertStartupService
	Private Log As New Logger(Me.GetType.Name)

	Private Const STasksBaseName As String = "\SeldaRio\BatchXpert\System"
	''' <summary>
	''' Serves both as the startup task's full path and as the prefix that filters the scheduler's
	''' tasks.
	''' </summary>
	Private STasksStartupName As String = STasksBaseName & "\Startup"

	Private _Tasks As IEnumerable(Of Task) = Nothing
	Private Property Tasks() As IEnumerable(Of Task)
		Get
			' Loads on first read, so the scheduler is queried at most once until RefreshTasks
			' runs again.
			If _Tasks Is Nothing Then RefreshTasks()
			Return _Tasks
		End Get
		Set(ByVal value As IEnumerable(Of Task))
			_Tasks = value
		End Set
	End Property

	Public ReadOnly Property isSystemStartupTaskInstalled As Boolean
		Get
			Return Tasks.Where(Function(t) t.Path = STasksStartupName).Count > 0
		End Get
	End Property

	Public ReadOnly Property SystemStartupTask As Task
		Get
			If Not isSystemStartupTaskInstalled Then Return Nothing
			Return Tasks.Where(Function(t) t.Path = STasksStartupName).First
		End Get
	End Property

	Public Property StartupDelay As TimeSpan = New TimeSpan(0, 0, 30)

	Public Sub RefreshTasks()
		Dim ts As New TaskService()
		' StartsWith also picks up tasks nested below the startup path, and ToList takes a
		' snapshot so later reads don't query the scheduler again.
		Tasks = (From t In ts.AllTasks Where t.Path.StartsWith(STasksStartupName)).ToList

		' The cast expects the first trigger to be a LogonTrigger, which is how InstallTasks
		' builds it.
		If isSystemStartupTaskInstalled Then StartupDelay = DirectCast(SystemStartupTask.Definition.Triggers(0), LogonTrigger).Delay
	End Sub

	Public Sub InstallTasks()
		Try
			Log.Info("Installing Scheduled Tasks for Automatic System Startup")

			Dim ts As New TaskService()

			'Create the Startup Task
			Log.Debug("Create System Startup Task")
			Dim t As Task
			Dim lt As New LogonTrigger()
			' The trigger fires only for the logon of the account running this code.
			lt.UserId = WindowsIdentity.GetCurrent.Name
			lt.Delay = StartupDelay
			t = ts.AddTask(STasksStartupName, lt, New ExecAction(BxInstallation.GetBatchXpertPath & "BatchXpert Launcher.exe"), Nothing, Nothing, TaskLogonType.InteractiveToken)
			Log.Debug("Installed Scheduled task: " & t.Name)
			Log.Info("All Scheduled Task successfully Created")
		Catch ex As Exception
			Log.Error(ex)
			' Rethrows after logging so the caller still sees the failure.
			Throw
		End Try
	End Sub
	Public Sub Upgrade()
		Dim t As Task = SystemStartupTask
		If t Is Nothing Then Return

		' Clearing first leaves exactly one action, the launcher at the current path.
		t.Definition.Actions.Clear()
		t.Definition.Actions.Add(New ExecAction(BxInstallation.GetBatchXpertPath & "BatchXpert Launcher.exe"))
		' Edits to the definition take effect only once they are registered.
		t.RegisterChanges()
	End Sub


	Public Sub UninstallTasks()
		For Each t In _Tasks
			Log.Debug("Removing Scheduled task: " & t.Name)
			t.Folder.DeleteTask(t.Name, True)
		Next
		Log.Info("All Scheduled Tasks successfully Removed")
	End Sub

	Public Sub ShowDetailForTasks()
		Process.Start("Taskschd.msc", STasksBaseName)
	End Sub

End Class
