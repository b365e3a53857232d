Imports System.Data.SqlClient
Imports System.Diagnostics
Imports BatchXpert_Management_Console
Imports Microsoft.Win32.TaskScheduler
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.Logging

''' <summary>
''' The console's jobs on a folder of the test's own: the installation folder (BatchXpert.config) and the Task
''' Scheduler stand-in's store. The applets' Save buttons are enabled for an elevated process only (root here).
''' </summary>
Public Class ManagementConsoleTests
    Implements IDisposable

    ''' <summary>
    ''' Shared, so every test in the class uses the same GUID-named folder, but the instance
    ''' constructor creates it and Dispose deletes it, so each test starts with an empty folder.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "BatchXpertManagementConsole.Tests." & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The task store lies inside Folder, so the recursive delete in Dispose also removes every
    ''' task a test installed.
    ''' </summary>
    Private Shared ReadOnly Store As String = Path.Combine(Folder, "Tasks")

    ''' <summary>
    ''' Runs once, before the first test, so the applets and services read these paths from their
    ''' first use; being process-wide, they are also inherited by the console process that the
    ''' startup test launches.
    ''' </summary>
    Shared Sub New()
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", Folder)
        Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(Folder, "Data"))
        Environment.SetEnvironmentVariable("TASK_SCHEDULER_STORE", Store)
    End Sub

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>
    ''' Hosting the applet in a shown form gives it window handles before ToolActivate; the caller's
    ''' Using disposes the form and, with it, the applet it contains.
    ''' </summary>
    Private Shared Function ShowApplet(applet As Core.ManagementAppletBase) As Form
        Dim host As New Form()
        host.Controls.Add(applet)
        host.Show()
        applet.ToolActivate()
        Return host
    End Function

    ''' <summary>
    ''' Searches the whole control tree; Single throws when the name is missing or appears twice,
    ''' and DirectCast throws on the wrong type, so a renamed designer control fails the test at
    ''' once.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub DatabaseSettingsAreSavedAndReadBack()
        Dim applet As New DatabaseSettingsApplet()
        Using host = ShowApplet(applet)
            Dim selection = Find(Of SeldaRio.Forms.SQLServerSelection)(applet, "SqlServerSelection")
            selection.DataSource = "127.0.0.1,14330"
            selection.UserID = "operator"
            selection.Password = "secret"
            selection.sqlAuthentication = True
            ' Save is clicked while the host is still shown, before Using disposes the applet.
            Find(Of Button)(applet, "ButtonSave").PerformClick()
        End Using

        ' A fresh settings object's Load shows only what Save persisted, not what the applet still
        ' holds in memory.
        Dim stored As New GeneralBatchXpertSettings()
        stored.Load()
        ' All four connection strings must carry the one server and user typed into the selection
        ' control.
        For Each connection In {New SqlConnectionStringBuilder(stored.BatchConfigConnection), New SqlConnectionStringBuilder(stored.BdeConnection),
                                New SqlConnectionStringBuilder(stored.MaterialConnection), New SqlConnectionStringBuilder(stored.UserConfigConnection)}
            Assert.Equal("127.0.0.1,14330", connection.DataSource)
            Assert.Equal("operator", connection.UserID)
        Next
        ' The database names differ per connection: BatchConfig, BDE, Material, and Material again
        ' for the user configuration.
        Assert.Equal({"BatchConfig", "BDE", "Material", "Material"}, {stored.BatchConfigConnection, stored.BdeConnection, stored.MaterialConnection, stored.UserConfigConnection}.Select(Function(c) New SqlConnectionStringBuilder(c).InitialCatalog))
    End Sub

    <Fact>
    Public Sub StartupTaskIsInstalledUpgradedByTheCommandLineAndRemoved()
        Dim service As New BatchXpertStartupService()
        ' On the freshly created store no startup task exists yet.
        service.RefreshTasks()
        Assert.False(service.isSystemStartupTaskInstalled)
        service.StartupDelay = TimeSpan.FromSeconds(90)
        service.InstallTasks()

        ' The installer runs the console with /UpgradeTasks after moving the installation.
        Dim moved = Path.Combine(Folder, "Moved")
        ' The console executable is expected next to the test assembly; under Mono it is run
        ' through the mono host, with its quoted path as the first argument.
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BatchXpert Management Console.exe")
        Dim mono = Type.GetType("Mono.Runtime") IsNot Nothing
        ' UseShellExecute must be False for the EnvironmentVariables set on the next line to reach
        ' the child.
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ /UpgradeTasks", "/UpgradeTasks")) With {.UseShellExecute = False}
        ' Only the installation path changes for the child; it still inherits
        ' TASK_SCHEDULER_STORE, so it upgrades the very task installed above.
        info.EnvironmentVariables("BX_INSTALLATION_PATH") = moved
        Using upgrade = Process.Start(info)
            ' WaitForExit returns False after 60 s, failing here before ExitCode is read from a
            ' process that is still running.
            Assert.True(upgrade.WaitForExit(60000))
            Assert.Equal(0, upgrade.ExitCode)
        End Using

        ' A new service instance reads the store again, so the assertions see what the child
        ' process wrote.
        Dim installed As New BatchXpertStartupService()
        installed.RefreshTasks()
        Assert.True(installed.isSystemStartupTaskInstalled)
        Assert.Equal("\SeldaRio\BatchXpert\System\Startup", installed.SystemStartupTask.Path)
        ' The 90 s delay set before the upgrade must survive the rewrite of the task.
        Assert.Equal(TimeSpan.FromSeconds(90), installed.StartupDelay)
        ' The action now points into the Moved folder, taken from the child's BX_INSTALLATION_PATH
        ' rather than this process's Folder.
        Assert.Equal(Path.Combine(moved, "BatchXpert Launcher.exe"), DirectCast(installed.SystemStartupTask.Definition.Actions.Single(), ExecAction).Path)

        installed.UninstallTasks()
        ' RefreshTasks is needed after uninstalling; isSystemStartupTaskInstalled reflects only
        ' the last refresh.
        installed.RefreshTasks()
        Assert.False(installed.isSystemStartupTaskInstalled)
    End Sub

    <Fact>
    Public Sub CleanupTasksRunQuataRaWithTheAgeSet()
        Dim service As New BdeCleanupService()
        service.RefreshTasks()
        service.BatchMaxAge = TimeSpan.FromDays(90)
        service.ManOpMaxAge = TimeSpan.FromDays(400)
        ' One InstallTasks call writes both cleanup tasks: one with the batch age and one with the
        ' manual-operations age.
        service.InstallTasks()

        Dim installed As New BdeCleanupService()
        installed.RefreshTasks()
        ' Both ages are read back from the installed tasks, not from the object that set them.
        Assert.Equal(TimeSpan.FromDays(90), installed.BatchMaxAge)
        Assert.Equal(TimeSpan.FromDays(400), installed.ManOpMaxAge)
        Dim action = DirectCast(installed.BatchCleanupTask.Definition.Actions.Single(), ExecAction)
        ' The executable path is stored with its surrounding quotes and lies in the installation
        ' folder.
        Assert.Equal("""" & Path.Combine(Folder, "QuataRa.exe") & """", action.Path)
        ' The age argument is the whole number of days: BatchMaxAge of 90 days gives -age=90.
        Assert.Equal("-batch -age=90", action.Arguments)
        ' The manual-operations task runs monthly, on day 1 only, at 03:30.
        Dim trigger = DirectCast(installed.ManOpCleanupTask.Definition.Triggers.Single(), MonthlyTrigger)
        Assert.Equal({1}, trigger.DaysOfMonth)
        Assert.Equal(New TimeSpan(3, 30, 0), trigger.StartBoundary.TimeOfDay)

        ' Saving with the manual operations unchecked removes their task.
        installed.ActivateManOpCleanupTask = False
        installed.InstallTasks()
        installed.RefreshTasks()
        Assert.True(installed.isBatchCleanupTaskInstalled)
        Assert.False(installed.isManOpCleanupTaskInstalled)
    End Sub

    <Fact>
    Public Sub LogLevelIsSaved()
        Dim applet As New LoggingApplet()
        Using host = ShowApplet(applet)
            Find(Of ComboBox)(applet, "ComboBoxLogLevel").SelectedItem = LogManager.LoggingLevel.Warning
            ' Validates the host's controls before Save, as leaving the combo box would, so the
            ' new selection is committed.
            host.ValidateChildren()
            Find(Of Button)(applet, "ButtonSave").PerformClick()
        End Using

        Dim stored As New GeneralBatchXpertSettings()
        stored.Load()
        Assert.Equal(LogManager.LoggingLevel.Warning, stored.LogLevel)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes recursively after every test: the config, the data folder and the task store.
        Directory.Delete(Folder, True)
    End Sub
End Class
