' Decides at startup whether the program runs a backup or restore from command-line arguments and
' then exits, or opens one of its main windows. The constructor calls HandleCommandline before
' InitializeComponent. A True result ends the process with code 0, while False leads to showing
' either WizzardMain or AdvancedMain according to My.Settings.StartupWizzardView. The openconfig
' and openarchive arguments preload Globals.BackupProject and Globals.RestoreProject and force the
' advanced view. Backup and restore jobs run either directly or on a thread-pool thread behind a
' ProjectBackupStatusDialog, and any exception on either path is logged and ends the process with
' code -1.
Imports SeldaRio
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.Backup.Core

Public Class AppStartupHandler
    ''' <summary>
    ''' Logger that HandleCommanLineError writes every failure to.
    ''' </summary>
    Private ReadOnly Log As New SeldaRio.Logging.Logger("Command Line")

    ''' <summary>
    ''' Set only when openarchive is given; New then opens AdvancedMain on its restore tab.
    ''' </summary>
    Private InitWithRestoreTab As Boolean = False
    ''' <summary>
    ''' Each argument below is registered with the parser in HandleCommandline and read afterwards
    ''' through wasPresent or Value; the aliases are alternative names for the same argument.
    ''' </summary>
    Private ReadOnly BackupCmd As New CommandLine.BooleanCmdArguement("backup") With {.Aliases = {"bak"}}
    Private ReadOnly RestoreCmd As New CommandLine.BooleanCmdArguement("restore") With {.Aliases = {"rest"}}
    Private ReadOnly SourceFileCmd As New CommandLine.StringCmdArgument("file")
    Private ReadOnly TemplateCmd As New CommandLine.StringCmdArgument("template") With {.Aliases = {"temp"}}
    Private ReadOnly DestinationCmd As New CommandLine.StringCmdArgument("destination") With {.Aliases = {"dest"}}
    Private ReadOnly RestoreTypeOrgCmd As New CommandLine.BooleanCmdArguement("orginal") With {.Aliases = {"org"}}
    Private ReadOnly RestoreTypeDirCmd As New CommandLine.BooleanCmdArguement("directory") With {.Aliases = {"dir"}}
    ''' <summary>
    ''' Its Value decides whether a job runs on a thread-pool thread behind a status dialog (True)
    ''' or directly on the calling thread.
    ''' </summary>
    Private ReadOnly ShowUICmd As New CommandLine.BooleanCmdArguement("silent", True) With {.Aliases = {"noui"}}
    Private ReadOnly ApendDateCmd As New CommandLine.BooleanCmdArguement("date") With {.Aliases = {"d"}}
    ''' <summary>
    ''' Holds a semicolon-separated list of element names to restore; its value is used only when
    ''' the argument was given, otherwise the whole archive is restored.
    ''' </summary>
    Private ReadOnly RestoreItemsCmd As New CommandLine.StringCmdArgument("restoreitems", "all") With {.Aliases = {"items"}}

    Private ReadOnly OpenConfigCmd As New CommandLine.StringCmdArgument("openconfig")
    Private ReadOnly OpenArchiveCmd As New CommandLine.StringCmdArgument("openarchive")

    ''' <summary>
    ''' Closes the form as soon as it loads, so it is never left on screen; the windows shown in New
    ''' are separate forms.
    ''' </summary>
    Private Sub AppStartupHandler_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Close()
    End Sub

    Public Sub New()
        MyBase.New()

        ' A True result means a command-line job has run, so the process ends with code 0 before
        ' InitializeComponent or any window.
        If HandleCommandline() Then
            Environment.Exit(0)
        End If

        ' Registered only for interactive starts, so settings such as the StartupWizzardView
        ' change made by openconfig or openarchive are saved when the application exits.
        AddHandler Application.ApplicationExit, AddressOf OnApplicationExit

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Hide()

        If My.Settings.StartupWizzardView Then
            Dim w As New WizzardMain
            w.Show()
        Else
            Dim a As New AdvancedMain
            a.Show()
            ' InitWithRestoreTab is only honoured in the advanced view, which openarchive forces
            ' anyway.
            If Me.InitWithRestoreTab Then
                a.ActivateRestoreTab()
            End If

        End If
    End Sub


    Private Sub OnApplicationExit(sender As Object, e As EventArgs)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Ends the whole process with code -1, also when called from a thread-pool worker while a
    ''' status dialog is open, so HandleCommandline never returns after its Catch.
    ''' </summary>
    Private Sub HandleCommanLineError(ex As Exception)
        Log.Error(ex)
        Environment.Exit(-1)
    End Sub

    Private Function HandleCommandline() As Boolean
        Try
            ' Carries user settings over from a prior install of the application before any
            ' setting is read or changed, once: later starts keep what was saved since.
            If My.Settings.UpgradeRequired Then
                My.Settings.Upgrade()
                My.Settings.UpgradeRequired = False
                My.Settings.Save()
            End If

            Dim p As New CommandLine.CommandLineParser
            p.Arguments.Add(BackupCmd)
            p.Arguments.Add(RestoreCmd)
            p.Arguments.Add(SourceFileCmd)
            p.Arguments.Add(TemplateCmd)
            p.Arguments.Add(DestinationCmd)
            p.Arguments.Add(RestoreTypeOrgCmd)
            p.Arguments.Add(RestoreTypeDirCmd)
            p.Arguments.Add(ShowUICmd)
            p.Arguments.Add(ApendDateCmd)
            p.Arguments.Add(RestoreItemsCmd)

            p.Arguments.Add(OpenConfigCmd)
            p.Arguments.Add(OpenArchiveCmd)

            ' Skip(1) drops the executable path, which GetCommandLineArgs puts first.
            p.Parse(Environment.GetCommandLineArgs().Skip(1))

            ' openconfig is checked before openarchive, and both skip backup and restore handling
            ' and start the interface instead; each global gets its own load of the same file.
            If Me.OpenConfigCmd.wasPresent Then
                Globals.BackupProject = ProjectBackupFile.LoadXmlConfig(Me.OpenConfigCmd.Value)
                Globals.RestoreProject = ProjectBackupFile.LoadXmlConfig(Me.OpenConfigCmd.Value)
                My.Settings.StartupWizzardView = False
                Return False
            End If
            If Me.OpenArchiveCmd.wasPresent Then
                Globals.BackupProject = ProjectBackupFile.Load(Me.OpenArchiveCmd.Value)
                Globals.RestoreProject = ProjectBackupFile.Load(Me.OpenArchiveCmd.Value)
                My.Settings.StartupWizzardView = False
                Me.InitWithRestoreTab = True
                Return False
            End If

            ' If both org and dir are given, org wins; with neither, restore goes to the original
            ' location.
            Dim restoreTypeString As String = "org"
            Dim restoreItemsString As String = "all"

            If RestoreTypeOrgCmd.wasPresent Then : restoreTypeString = "org"
            ElseIf RestoreTypeDirCmd.wasPresent Then : restoreTypeString = "dir"
            End If

            ' No backup or restore flag means an interactive start; giving both throws, and the
            ' Catch turns that into exit code -1.
            If Not BackupCmd.wasPresent And Not RestoreCmd.wasPresent Then Return False
            If BackupCmd.wasPresent And RestoreCmd.wasPresent Then Throw New InvalidOperationException("can not backup and restore at the same time")

            Dim backup As ProjectBackupFile = Nothing

            If Me.BackupCmd.wasPresent Then
                ' VB string comparison treats Nothing as equal to "", so an argument that was
                ' never given counts as empty here.
                If Me.TemplateCmd.Value = "" And Me.SourceFileCmd.Value = "" Then
                    Throw New InvalidOperationException("an template or an config file must be given")
                End If
                If Me.DestinationCmd.Value = "" Then
                    Throw New InvalidOperationException("no destination file for backup selected")
                End If

                ' A config file is used in preference to a template when both are given; the
                ' template must be full, visu, db or trend, anything else throws.
                If Me.SourceFileCmd.Value <> "" Then
                    backup = ProjectBackupFile.LoadXmlConfig(Me.SourceFileCmd.Value)
                Else
                    Select Case Me.TemplateCmd.Value
                        Case "full" : backup = New Templates.FullBatchXpertSystemBackup()
                        Case "visu" : backup = New Templates.SystemVisuBackup()
                        Case "db" : backup = New Templates.DatabaseSystemBackup
                        Case "trend" : backup = New Templates.VisuTrendBackup()
                        Case Else
                            Throw New Collections.Generic.KeyNotFoundException("Selected Template not found")
                    End Select
                End If

                If Me.ApendDateCmd.Value Then
                    ' The suffix is a space plus the current time as yyyy.MM.dd HH_mm, with an
                    ' underscore rather than a colon, which Windows file names cannot contain.
                    Me.DestinationCmd.Value = SeldaRio.FileSystem.FileTools.ApendFileNameWithoutExtension(Me.DestinationCmd.Value, (" " & DateTime.Now.ToString("yyyy.MM.dd HH_mm")))
                End If
                backup.Filename = Me.DestinationCmd.Value

                If Me.ShowUICmd.Value Then
                    System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoBackup, backup)
                    Dim vDlg As New UI.ProjectBackupStatusDialog()
                    vDlg.showdialog(backup)
                Else
                    DoBackup(backup)
                End If

            ElseIf RestoreCmd.wasPresent Then
                If restoreTypeString = "dir" And Me.DestinationCmd.Value = "" Then
                    Throw New InvalidOperationException("no destination directory to restore selected")
                End If
                If Me.SourceFileCmd.Value = "" Then
                    Throw New InvalidOperationException("no source file to restore selected")
                End If
                backup = ProjectBackupFile.Load(Me.SourceFileCmd.Value)

                If RestoreItemsCmd.wasPresent Then
                    restoreItemsString = RestoreItemsCmd.Value
                End If

                ' Names match case-insensitively: for example restoreitems Visu;DB becomes the set
                ' {visu, db}, and an element named Trend is removed from the loaded archive before
                ' restoring; any token equal to all keeps every element.
                Dim argItems() As String = restoreItemsString.Split(";"c)
                Dim restoreItems = New Generic.HashSet(Of String)
                Dim DoesContainAll As Boolean = False
                For Each item As String In argItems
                    If item.ToLower = "all" Then
                        DoesContainAll = True
                    End If
                    restoreItems.Add(item.ToLower)
                Next
                If Not DoesContainAll Then
                    'remove anything that does not match
                    Dim removeItems As New List(Of BackupBase)
                    For Each item In backup.BackupElements
                        If Not restoreItems.Contains(item.Metadata.Name.ToLower) Then
                            removeItems.Add(item)
                        End If
                    Next
                    For Each item In removeItems
                        backup.BackupElements.Remove(item)
                    Next
                End If

                If restoreTypeString = "dir" Then
                    If Me.ShowUICmd.Value Then
                        ' QueueUserWorkItem passes a single state object, so the archive and
                        ' target directory travel together in an array that DoRestoreToDir
                        ' unpacks; the direct call uses the same shape.
                        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoRestoreToDir, New Object() {backup, Me.DestinationCmd.Value})
                        Dim vDlg As New UI.ProjectBackupStatusDialog()
                        vDlg.showdialog(backup)
                    Else
                        DoRestoreToDir(New Object() {backup, Me.DestinationCmd.Value})
                    End If
                Else
                    If Me.ShowUICmd.Value Then
                        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoRestoreToOrg, backup)
                        Dim vDlg As New UI.ProjectBackupStatusDialog()
                        vDlg.showdialog(backup)
                    Else
                        DoRestoreToOrg(backup)
                    End If
                End If

            End If
            ' Reached once the job has run directly or its status dialog has returned.
            Return True
        Catch ex As Exception
            HandleCommanLineError(ex)
        End Try
    End Function

    Private Sub DoBackup(backup As ProjectBackupFile)
        Try
            backup.MakeBackup()
        Catch ex As Exception
            HandleCommanLineError(ex)
        End Try
    End Sub

    Private Sub DoRestoreToDir(state As Object())
        Try
            DirectCast(state(0), ProjectBackupFile).RestoreToDirectory(CStr(state(1)))
        Catch ex As Exception
            HandleCommanLineError(ex)
        End Try
    End Sub

    Private Sub DoRestoreToOrg(backup As ProjectBackupFile)
        Try
            ' Restoring to the original location always uses the Overwrite action for existing
            ' items.
            backup.RestoreToOriginalLocation(BackupBase.RestoreAction.Overwrite)
        Catch ex As Exception
            HandleCommanLineError(ex)
        End Try
    End Sub

End Class
