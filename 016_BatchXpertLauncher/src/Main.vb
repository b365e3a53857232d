' Main is the launcher's splash and tray form, and it drives the shared StartupManager instance.
' On Load it subscribes to the manager's error, step, finished and shutdown events, then begins
' either startup or shutdown depending on command-line switches. Handlers that change the form or
' show dialogs go through Invoke, so that work runs on the form's thread. Once a project is
' running, the form hides and the notify icon's menu offers project info, a confirmed shutdown and
' launchers for the companion programs in the installation folder.
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.BatchXpert.Utils
Imports SeldaRio.Logging
Imports SeldaRio.Configuration
Imports SeldaRio.Forms
Imports SeldaRio.Localization

''' <summary>
''' Carries the identifier of the current startup step; Main's StartupStep handler passes StepID
''' straight to SetStatusText, so it is shown as the status line.
''' </summary>
Public Class StartupStepEventArgs
    Inherits EventArgs
    Private _StepID As String
    Public Property StepID() As String
        Get
            Return _StepID
        End Get
        Set(ByVal value As String)
            _StepID = value
        End Set
    End Property

End Class



Partial Public Class Main

    ''' <summary>
    ''' Named from the runtime type, so entries are tagged "Main" here. As a field initializer it
    ''' exists before the constructor body runs, so ErrorHandler can log failures from New.
    ''' </summary>
    Dim Log As New Logger(Me.GetType.Name)

    Public Sub New()
        ' Culture setup must come before InitializeComponent, or resources loaded during component
        ' creation would not use the chosen language.
        Try
            'Set localization of the application to the primary language for Windows Applications
            SeldaRio.BatchXpert.Environment.BxApplicationBase.SetupStartupCulture()

            'This call is necessary to initialize all the forms and Components of this application. 
            InitializeComponent()

        Catch ex As Exception
            'If we have a localized exception occouring here it's because something went wrong 
            'during the creation of the Form itself or setting up her localization.
            ErrorHandler(ex)
            '...which is fatal enough to exit the whole application with exit code 1 (error)
            System.Environment.Exit(1)
        End Try
    End Sub

    ''' <summary>
    ''' Logs the exception and then shows it modally, centered on screen; the caller continues only
    ''' after the user closes the dialog.
    ''' </summary>
    Private Sub ErrorHandler(ByVal ex As Exception)
        'One possibility of handling errors is to log it and display a simple Messagebox 
        'containing the error.

        'But we want to do it more pretty here and show our predefined SeldaRio.Forms.ExceptionDialog.
        'We want to use that dialogue to provide some support and problem pattern identifying.

        Log.Error(ex)
        Dim ErrorDialog As New SeldaRio.Forms.ExceptionDialog(ex)
        ErrorDialog.StartPosition = FormStartPosition.CenterScreen
        ErrorDialog.ShowDialog()

    End Sub
    ''' <summary>
    ''' Same as the single-argument overload, but the message is passed both to the log entry and to
    ''' the dialog as context for the exception.
    ''' </summary>
    Private Sub ErrorHandler(ByVal ex As Exception, ByVal Message As String)
        Log.Error(Message, ex)
        Dim ErrorDialog As New SeldaRio.Forms.ExceptionDialog(ex, Message)
        ErrorDialog.StartPosition = FormStartPosition.CenterScreen
        ErrorDialog.ShowDialog()

    End Sub

    Private Sub BatchXpertSystemStartup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The {0} placeholder is filled with the project file name, so the log records which
            ' project this run used.
            Log.Debug("Starting Up with Project file '{0}'", GeneralBatchXpertSettings.Instance.ProjectFileName)

            VersionText = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertVersion.ToString

            'Register Handlers
            AddHandler StartupManager.Instance.ErrorOccoured, Sub(csender As Object, ce As SeldaRio.Tools.ExceptionThrownEventArgs)
                      ' Invoke blocks the thread that raised the event until the chosen modal
                      ' dialog is closed. An UnauthorizedAccessException gets the SQL access
                      ' dialog, a PlatformNotSupportedException gets the SQL version dialog, and
                      ' any other exception gets the generic dialog.
                      Invoke(New MethodInvoker(Sub()
                                 If TypeOf ce.Exception Is UnauthorizedAccessException Then
                                     Dim errorDialog As New ProjectSQLAccessError(ce.Exception)
                                     errorDialog.ShowDialog()
                                 ElseIf TypeOf ce.Exception Is PlatformNotSupportedException Then
                                     Dim errorDialog As New ProjectSQLVersionError(ce.Exception)
                                     errorDialog.ShowDialog()
                                 Else
                                     Dim errorDialog As New ExceptionDialog(ce.Exception)
                                     errorDialog.ShowDialog()
                                 End If
                             End Sub))
                  End Sub

            AddHandler StartupManager.Instance.StartupStep, Sub(csender As Object, ce As StartupStepEventArgs)
                                                                SetStatusText(ce.StepID)
                                                            End Sub

            AddHandler StartupManager.Instance.StartupFinished, Sub(csender As Object, ce As EventArgs)
                                                                    ' No project after startup means there is nothing to
                                                                    ' keep running, so the form closes. Otherwise the
                                                                    ' form hides and the notify icon's tooltip names the
                                                                    ' project.
                                                                    If StartupManager.Instance.CurrentProject Is Nothing Then
                                                                        Invoke(New MethodInvoker(AddressOf Close))
                                                                    Else
                                                                        Invoke(New MethodInvoker(Sub()
                                                                                   Hide()
                                                                                   NotifyIcon.Text = StartupManager.Instance.CurrentProject.ProjectName
                                                                               End Sub))
                                                                    End If
                                                                End Sub

            AddHandler StartupManager.Instance.ShutdownStarted, Sub(csender As Object, ce As EventArgs)
                                                                    ' With the no-UI switch the form stays hidden during
                                                                    ' shutdown; otherwise it reappears with the shutdown
                                                                    ' title so progress is visible.
                                                                    If Cmd.Instance.cmdArgNoUI.wasPresent = False Then
                                                                        SetApplicationTitleText(ltShutdown.ToString)
                                                                        Invoke(New MethodInvoker(AddressOf Show))
                                                                    End If
                                                                End Sub
            AddHandler StartupManager.Instance.ShutdownFinished, Sub(csender As Object, ce As EventArgs)
                                                                     ' Closing the form here ends the launcher once
                                                                     ' shutdown completes, and Main_Closed removes the
                                                                     ' tray icon.
                                                                     Invoke(New MethodInvoker(AddressOf Close))
                                                                 End Sub

            'Start up or shutdown the current project
            If Cmd.Instance.cmdArgShutdown.wasPresent = False Then
                'Start project if there is no request for shuting it down
                ApplicationTitleText = LtStartingSystem.ToString

                ' Must be set before BeginStartup, since the manager reads it during startup. With
                ' the no-start switch the project is prepared but not started.
                StartupManager.Instance.DontStartProject = Cmd.Instance.cmdNoStart.wasPresent
                StartupManager.Instance.BeginStartup()
            Else
                ApplicationTitleText = ltShutdown.ToString
                StartupManager.Instance.BeginShutdown()
            End If

            'Hide splash screen if requested
            If Cmd.Instance.cmdArgNoUI.wasPresent Then
                ' BeginInvoke queues the Hide until Load has returned and the form has been shown;
                ' calling Hide directly inside Load could be undone when the form becomes visible.
                Me.BeginInvoke(New MethodInvoker(AddressOf Hide))
            End If
        Catch ex As Exception
            ' Closing after the failure dialog has been dismissed ends the launcher instead of
            ' leaving a half-started splash screen.
            StartupFailed(ex)
            Me.Close()
        End Try
    End Sub

    Private Sub StartupFailed(ByVal ex As Exception)

        Log.Error(ex)
        'Display error message
        SetStatusText(LtStartupFailed.ToString)
        ' Makes the splash closable and stops it fading or staying on top, so the error dialog and
        ' the user are not blocked by it.
        Dim AllowCloseAction As New MethodInvoker(Sub()
                                                      CloseButtonVisible = True
                                                      FadeOut = False
                                                      TopMost = False
                                                  End Sub)

        ' Invoke runs the action on the form's thread, and it runs synchronously when called from
        ' that thread already.
        Invoke(AllowCloseAction)

        Dim ErrorDialog As New SeldaRio.Forms.ExceptionDialog(ex)
        ErrorDialog.StartPosition = FormStartPosition.CenterScreen
        ErrorDialog.ShowDialog()

    End Sub


    Private Sub ShowMessage(text As String)
        ' When called from another thread, the method calls itself again through Invoke, so MsgBox
        ' always runs on the form's thread.
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf ShowMessage), {text})
        Else
            MsgBox(text)
        End If
    End Sub

    Private Sub Main_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Hides the tray icon on close so it does not remain in the notification area after the
        ' launcher exits.
        NotifyIcon.Visible = False
    End Sub

    Private Sub ToolStripMenuItemShutdownProject_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemShutdownProject.Click
        Dim output = New ProjectShutdownWarning With {.StartPosition = FormStartPosition.CenterScreen}

        ' Shutdown begins only if the warning dialog returns OK; any other result leaves the
        ' project running.
        If output.ShowDialog() = Windows.Forms.DialogResult.OK Then
            StartupManager.Instance.BeginShutdown()
        End If

    End Sub

    ''' <summary>
    ''' Despite its name, this handles DoubleClick and opens a non-modal read-only view of the
    ''' current project; a single click is handled by NotifyIcon_Click_1.
    ''' </summary>
    Private Sub NotifyIcon_Click(sender As Object, e As EventArgs) Handles NotifyIcon.DoubleClick
        Dim report = New ReadOnlyPropertyGridDialog(StartupManager.Instance.CurrentProject)

        report.Show()
    End Sub

    Private Sub ProjectInfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProjectInfoToolStripMenuItem.Click
        Dim report = New ReadOnlyPropertyGridDialog(StartupManager.Instance.CurrentProject)

        report.Show()
    End Sub

    Private Sub ManagementConsoleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManagementConsoleToolStripMenuItem.Click
        ' Each companion tool is started by file name relative to the installation path returned
        ' by BxInstallation.
        Process.Start(System.IO.Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertPath, "BatchXpert Management Console.exe"))
    End Sub

    Private Sub ProjectBackupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProjectBackupToolStripMenuItem.Click
        Process.Start(System.IO.Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertPath, "BatchXpert Project Administration Tool.exe"))
    End Sub

    Private Sub OpenProjectFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenProjectFolderToolStripMenuItem.Click
        ' Runs only when a project file is loaded, and opens Explorer at that project's folder.
        If GeneralBatchXpertSettings.Instance.ProjectFile IsNot Nothing Then
            Process.Start("Explorer", GeneralBatchXpertSettings.Instance.ProjectFile.ProjectPath.FullName)
        End If

    End Sub

    Private Sub BatchConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BatchConfigurationToolStripMenuItem.Click

        Process.Start(System.IO.Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertPath, "WeldeNia.exe"))
    End Sub

    Private Sub BatchReportingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BatchReportingToolStripMenuItem.Click
        Process.Start(System.IO.Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertPath, "BatchXpert BatchProtocol.exe"))
    End Sub

    Private Sub MaterialAdministrationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MaterialAdministrationToolStripMenuItem.Click
        Process.Start(System.IO.Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertPath, "BatchXpert Material Management.exe"))
    End Sub

    Private Sub UserAdministrationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserAdministrationToolStripMenuItem.Click
        Process.Start(System.IO.Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertPath, "BatchXpert User Administration.exe"))
    End Sub

    Private Sub NotifyIcon_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon.Click
        ' Shows the tray context menu at the current mouse position, because a left click does not
        ' open it on its own.
        ContextMenuStripNotifyIcon.Show(System.Windows.Forms.Cursor.Position)
    End Sub
End Class
