' Hosts a set of management applets in a tree and shows the selected one in a panel. The
' constructor handles the command line first, then builds the form and the tree, and subscribes to
' UI culture changes, which rebuild the tree. Choosing a node hands that node's applet to
' CurrentTool, whose setter swaps what the panel shows. When the form closes, each applet in
' _Tools is asked BeforeClose in tree order, and the first refusal cancels the close.
Imports System.IO
Imports System.ComponentModel
Imports BatchXpert_Management_Console.Core
Imports SeldaRio.Forms
Imports SeldaRio.Security
Imports SeldaRio.Localization
Imports SeldaRio.CommandLine
Imports SeldaRio.Logging

Public Class Main

    Private Log As New Logger(Me.GetType.Name)
    ''' <summary>
    ''' The setter deactivates and removes the old applet before adding and activating the new one,
    ''' so at most one applet sits in the panel. Setting Nothing only clears the panel. Setting the
    ''' applet already shown deactivates it, removes it, then adds and activates it again.
    ''' </summary>
    Private Property CurrentTool As ManagementAppletBase
        Get
            Return _CurrentTool
        End Get
        Set(value As ManagementAppletBase)
            If _CurrentTool IsNot Nothing Then
                _CurrentTool.ToolDeactivate()
                PanelMangementView.Controls.Remove(_CurrentTool)
                _CurrentTool = Nothing
            End If

            If value IsNot Nothing Then
                PanelMangementView.Controls.Add(value)
                _CurrentTool = value
                _CurrentTool.ToolActivate()
                _CurrentTool.Dock = DockStyle.Top
                _CurrentTool.Visible = True
            End If

        End Set
    End Property
    Private _CurrentTool As ManagementAppletBase

    ''' <summary>
    ''' Holds the applets that are asked BeforeClose on closing, in the order they were added to the
    ''' tree.
    ''' </summary>
    Private _Tools As New List(Of ManagementAppletBase)


    Private Sub InitTreeView()


        Dim Tool As ManagementAppletBase
        Dim ToolNode As TreeNode
        Dim SubToolNode As TreeNode

        ' This also runs on every culture change. The current tool, the nodes and _Tools are
        ' cleared, so only applets from this build are shown and asked BeforeClose on closing.
        Me.CurrentTool = Nothing
        _Tools.Clear()
        TreeViewManagementTools.Nodes.Clear()

        'Home
        Tool = New HomeApplet()
        ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextHome.ToString)
        ToolNode.Tag = Tool
        ToolNode.ImageKey = "Home"
        ToolNode.SelectedImageKey = ToolNode.ImageKey
        _Tools.Add(Tool)

        'Database
        Tool = New DatabaseSettingsApplet()
        ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextDatabase.ToString)
        ' The parent Database node shows its own DatabaseStatusApplet instance, separate from the
        ' one under the DB-Status subnode. It is never added to _Tools, so it is not asked
        ' BeforeClose. Tool still holds the settings applet for the next subnode.
        ToolNode.Tag = New DatabaseStatusApplet()
        ToolNode.ImageKey = "Database"
        ToolNode.SelectedImageKey = ToolNode.ImageKey

        'Datenbanksettings
        SubToolNode = ToolNode.Nodes.Add(LocalizedTextDatabaseSettings.ToString)
        SubToolNode.Tag = Tool
        SubToolNode.ImageKey = "DatabaseSettings"
        SubToolNode.SelectedImageKey = SubToolNode.ImageKey
        _Tools.Add(Tool)

        'DateMngt/Cleanup
        Tool = New BdeSettings()
        SubToolNode = ToolNode.Nodes.Add(LocalizedTextHistoricDataCleanup.ToString)
        SubToolNode.Tag = Tool
        SubToolNode.ImageKey = "DataCleanup"
        SubToolNode.SelectedImageKey = SubToolNode.ImageKey
        _Tools.Add(Tool)

        'DB-Status
        Tool = New DatabaseStatusApplet()
        SubToolNode = ToolNode.Nodes.Add(LocalizedTextDatabaseStatus.ToString)
        SubToolNode.Tag = Tool
        SubToolNode.ImageKey = "DatabaseStatus"
        SubToolNode.SelectedImageKey = SubToolNode.ImageKey
        _Tools.Add(Tool)

        'Startup
        Tool = New SystemStartupApplet()
        ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextStartup.ToString)
        ToolNode.Tag = Tool
        ToolNode.ImageKey = "Startup"
        ToolNode.SelectedImageKey = ToolNode.ImageKey
        _Tools.Add(Tool)

        'BxProjekt
        Tool = New BxProjectApplet()
        ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextProject.ToString)
        ToolNode.Tag = Tool
        ToolNode.ImageKey = "Visualization"
        ToolNode.SelectedImageKey = ToolNode.ImageKey
        _Tools.Add(Tool)

        'Web Reporting
        If IsWebReportingInstalled() Then
            Tool = New WebReportingApplet()
            ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextWebReporting.ToString)
            ToolNode.Tag = Tool
            ToolNode.ImageKey = "WebReporting"
            ToolNode.SelectedImageKey = ToolNode.ImageKey
            _Tools.Add(Tool)
        End If

        'Meldesys Pro
        If IsMeldeSysProInstalled() Then
            Tool = New MeldeSysProApplet()
            ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextMeldeSysPro.ToString)
            ToolNode.Tag = Tool
            ToolNode.ImageKey = "MeldeSysPro"
            ToolNode.SelectedImageKey = ToolNode.ImageKey
            _Tools.Add(Tool)
        End If

        'Windows Settings
        Tool = New WindowsSettingsApplet()
        ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextWindowsSettings.ToString)
        ToolNode.Tag = Tool
        ToolNode.ImageKey = "WindowsSettings"
        ToolNode.SelectedImageKey = ToolNode.ImageKey
        _Tools.Add(Tool)

        'Backup
        Tool = New BackupApplet()
        ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextBackup.ToString)
        ToolNode.Tag = Tool
        ToolNode.ImageKey = "Backup"
        ToolNode.SelectedImageKey = ToolNode.ImageKey
        _Tools.Add(Tool)

        'Logging
        Tool = New LoggingApplet()
        ' This caption is a fixed string, so it does not change when the culture is switched.
        ToolNode = TreeViewManagementTools.Nodes.Add("Logging")
        ToolNode.Tag = Tool
        ToolNode.ImageKey = "Logging"
        ToolNode.SelectedImageKey = ToolNode.ImageKey
        _Tools.Add(Tool)

        'Installed Version
        Tool = New InstalledVersionApplet()
        ToolNode = TreeViewManagementTools.Nodes.Add(LocalizedTextInstalledVersion.ToString)
        ToolNode.Tag = Tool
        ToolNode.ImageKey = "InstalledVersion"
        ToolNode.SelectedImageKey = ToolNode.ImageKey
        _Tools.Add(Tool)

    End Sub

    ''' <summary>
    ''' Looks for the explorer executable under the Program Files folder of the current process and
    ''' reports whether the file exists.
    ''' </summary>
    Private Function IsWebReportingInstalled()
        Dim ProgramFiles = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)

        Dim WebReportExplorer As New FileInfo(ProgramFiles & "\UltiDev\Web Server\UWS.Explorer.exe")

        Return WebReportExplorer.Exists
    End Function

    ''' <summary>
    ''' Unlike the Web Reporting check, this looks under the x86 Program Files folder and tests for
    ''' a directory, not a file.
    ''' </summary>
    Private Function IsMeldeSysProInstalled()
        Dim ProgramFiles = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)

        Dim PageControlDir As New DirectoryInfo(ProgramFiles & "\informel\PageControl")

        Return PageControlDir.Exists
    End Function

    ''' <summary>
    ''' Logs the exception and then blocks on a modal dialog; the caller resumes only after the
    ''' dialog is closed.
    ''' </summary>
    Private Sub ErrorHandler(ByVal ex As System.Exception)
        Log.Error(ex)
        Dim Dialog As New ExceptionDialog(ex)
        Dialog.ShowDialog()

    End Sub

    Private Sub ErrorHandler(ByVal ex As System.Exception, ByVal Message As String)
        Log.Error(Message, ex)
        Dim Dialog As New ExceptionDialog(ex, Message)
        Dialog.ShowDialog()

    End Sub

    ''' <summary>
    ''' With the UpgradeTasks flag, the process refreshes the tasks, upgrades the startup task only
    ''' when it is installed, and exits with code 0. The form is never shown in that case.
    ''' </summary>
    Private Sub HandleCommandline()

        Dim UpgradeTasksArg As New BooleanCmdArguement("UpgradeTasks")
        Dim Commandline As New CommandLineParser()
        Commandline.Arguments.Add(UpgradeTasksArg)
        Commandline.DefaultCmdLineHandling()

        If UpgradeTasksArg.wasPresent Then
            Log.Info("Upgrading Installed Tasks")

            Dim Service As New BatchXpertStartupService()

            Service.RefreshTasks()

            If Service.isSystemStartupTaskInstalled Then
                Log.Info("Startup Task was installed, Reinstall to Upgrade")
                Service.Upgrade()
            End If

            Environment.Exit(0)
        End If

    End Sub


    Public Sub New()

        ' A failure anywhere here is logged and shown, and then the process ends with code -1.
        ' HandleCommandline runs before InitializeComponent, so an upgrade run creates no
        ' controls.
        Try


            HandleCommandline()

            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            InitTreeView()

            AddHandler UICultureChanger.UICultureChanged, AddressOf Me.UICultureChanged

            ' Marks the title when the process is elevated; UICultureChanged repeats this after a
            ' rebuild.
            If UAC.IsElevatedProcess() Then
                Me.Text = Me.Text & " (Administrator)"
            End If


        Catch ex As Exception

            ErrorHandler(ex)
            Environment.Exit(-1)
        End Try

    End Sub

    Private Sub TreeViewManagementTools_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewManagementTools.AfterSelect

        Try

            ' Every node built by InitTreeView carries an applet in its Tag, so the Tag can be
            ' handed straight to CurrentTool.
            If TreeViewManagementTools.SelectedNode IsNot Nothing Then
                Me.CurrentTool = TreeViewManagementTools.SelectedNode.Tag

            End If

        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim Dialog As New AboutDialog()
        Dialog.ShowDialog()
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()

    End Sub

    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ' The visible applet is deactivated before any BeforeClose call. For example, if Backup
        ' refuses, the applets added before it have already been asked, the ones after it are not,
        ' and Backup is shown again so the user sees why closing stopped.
        Me.CurrentTool = Nothing

        For Each Tool As ManagementAppletBase In _Tools

            If Not Tool.BeforeClose() Then
                e.Cancel = True
                Me.CurrentTool = Tool
                Exit For
            End If

        Next

    End Sub

    Private Sub LanguageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LanguageToolStripMenuItem.Click
        Dim Dialog As New CultureSelectionDialog()

        Dialog.ShowDialog()

    End Sub

    ''' <summary>
    ''' The rebuild creates new applet instances and clears the selection, so the user has to choose
    ''' a tool again after the language changes.
    ''' </summary>
    Private Sub UICultureChanged(sender As Object, e As UICultureChangedEventArgs)
        InitTreeView()

        If UAC.IsElevatedProcess() Then
            Me.Text = Me.Text & " (Administrator)"
        End If

    End Sub

End Class
