' Lets a user choose two HMI modules, one per monitor, and at runtime starts them and places each
' one's window on its own screen. On load the form connects to the host through its client
' interface and reads Settings.xml from the module's config directory. It then picks configuration
' mode, where the user chooses and saves the pair, or runtime mode when "/a " is in the command
' line. Runtime mode can first sync the two modules' Visu files, then starts and places the HMIs
' on a thread-pool thread, and does so again after every display change. Every runtime method
' reads the first MultiMonitor row of the shared Settings dataset.
Imports SeldaRio.Logging
Imports Velvibex.GaldaTia.GpClientIntf
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Reflection


Public Class ConfigDialog
    Dim Log As New Logger("configuration Dialog")
    Dim ModuleDir As IO.DirectoryInfo
    Dim SettingsFile As IO.FileInfo
    ''' <summary>
    ''' Typed dataset loaded from Settings.xml. Runtime code reads only its first MultiMonitor row,
    ''' and a save writes only row 0.
    ''' </summary>
    Dim Settings As New MultiMonitorSettings

    ''' <summary>
    ''' Host connection, set in Load and dropped on close or dispose. The startup code also uses it
    ''' to create command items.
    ''' </summary>
    Dim GPIntf As Velvibex.GaldaTia.GpClientIntf.ApplicationIntf

    Private Sub ConfigDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try


            Log.Info("Trying to get Project directory from GaldaTia")

            Log.Debug("Trying to connect to GaldaTia Kommunikations Module..")

            GPIntf = New Velvibex.GaldaTia.GpClientIntf.ApplicationIntf
            GPIntf.ConnectToGp(Environment.CommandLine)

            Log.Debug("Connected Successfully to GaldaTia")

            ' Synchronize treats this directory's parent as the root that holds each module's
            ' folder.
            ModuleDir = New IO.DirectoryInfo(GPIntf.ConfigPath)

            SettingsFile = New IO.FileInfo(IO.Path.Combine(ModuleDir.FullName, "Settings.xml"))


            ' Must run before either mode, because both read Settings. With no saved row, the
            ' runtime path calls First on an empty table, which throws, and the catch below closes
            ' the form.
            LoadSettings()


            ' The command line is lowercased, so "/A " matches too. The trailing space is part of
            ' the test, so a bare "/a" at the very end does not match.
            If Environment.CommandLine.ToLower.Contains("/a ") Then
                RuntimeMode(GPIntf)
            Else
                ConfigurationMode(GPIntf)
            End If

        Catch ex As Exception
            ' A failure in connecting, loading or mode setup ends in Close, and FormClosed then
            ' disconnects.
            Log.Error(ex)
            Me.Close()
        End Try


    End Sub

    Private Sub LoadSettings()

        Try
            Log.Debug("Loading Settings")

            ' If the file is missing, Settings stays empty and the controls keep their defaults.
            If Not SettingsFile.Exists Then
                Exit Sub
            End If

            Settings.ReadXml(SettingsFile.FullName)

        Catch ex As Exception
            ' An unreadable file is logged and passed on, so the dialog closes.
            Log.Error("Failed to load settings file: {0}", ex)
            Throw

        End Try

    End Sub

    Private Sub ConfigurationMode(ByVal GPintf As Velvibex.GaldaTia.GpClientIntf.ApplicationIntf)
        Log.Debug("Load Configuration Mode")
        ' "None" sits at index 0 as the default. WaitForStartup checks for the same literal to
        ' skip positioning.
        ComboBoxPrimScreen.Items.Add("None")
        ComboBoxSecScreen.Items.Add("None")

        ComboBoxPrimScreen.SelectedIndex = 0
        ComboBoxSecScreen.SelectedIndex = 0

        ' Column 0 of each row is the module name shown in both lists. Rows whose column 1 equals
        ' "Visualisierung" are left out, and every other row is added.
        For Each key As Object In GPintf.GetModuleItemsDataSet.Tables(0).Rows
            If Not (key(1) = "Visualisierung") Then
                ComboBoxPrimScreen.Items.Add(key(0))
                ComboBoxSecScreen.Items.Add(key(0))

            End If
        Next

        ' Runs after the lists are filled, so saved names that are already listed can be selected.
        RefreshSettingsView()
    End Sub

    Private Sub RuntimeMode(ByVal GPintf As Velvibex.GaldaTia.GpClientIntf.ApplicationIntf)
        Log.Debug("Load Runtime Mode")
        Synchronize(GPintf)

        ' Runs on the thread pool, so Load is not held up by start-up waits and by up to five
        ' minutes of polling.
        AsyncWaitForStartup()

        ListenForScreenSettingsChange()

        RefreshSettingsView()
        ' In runtime mode the form only shows the settings and cannot change or save them.
        ComboBoxPrimScreen.Enabled = False
        ComboBoxSecScreen.Enabled = False
        ButtonSave.Enabled = False
        CheckBoxSync.Enabled = False
        CheckBoxHMIStartup.Enabled = False
    End Sub

    Private Sub RefreshSettingsView()

        ' An empty table leaves every control at its default.
        If Not Settings.MultiMonitor.Rows.Count = 0 Then
            CheckBoxSync.Checked = Settings.MultiMonitor.First.Syncronize
            CheckBoxHMIStartup.Checked = Settings.MultiMonitor.First.HandleHMIStartup

            ' A saved name that is no longer in the list is appended, so the saved choice still
            ' shows.
            If Not ComboBoxPrimScreen.Items.Contains(Settings.MultiMonitor.First.PrimMonitor) Then
                ComboBoxPrimScreen.Items.Add(Settings.MultiMonitor.First.PrimMonitor)
            End If
            ' FindStringExact matches the whole item without regard to case.
            ComboBoxPrimScreen.SelectedIndex = ComboBoxPrimScreen.FindStringExact(Settings.MultiMonitor.First.PrimMonitor)

            If Not ComboBoxSecScreen.Items.Contains(Settings.MultiMonitor.First.SecMonitor) Then
                ComboBoxSecScreen.Items.Add(Settings.MultiMonitor.First.SecMonitor)
            End If
            ComboBoxSecScreen.SelectedIndex = ComboBoxSecScreen.FindStringExact(Settings.MultiMonitor.First.SecMonitor)
        End If

    End Sub

    Private Sub ButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click
        Try
            Log.Info("Saving Settings")
            Dim Row As MultiMonitorSettings.MultiMonitorRow
            ' The first save creates the single row, and later saves overwrite row 0 only.
            If Settings.MultiMonitor.Rows.Count = 0 Then

                Row = Settings.MultiMonitor.NewMultiMonitorRow
                Settings.MultiMonitor.AddMultiMonitorRow(Row)

            Else
                Row = Settings.MultiMonitor.Rows(0)
            End If

            Row.Syncronize = CheckBoxSync.Checked
            Row.HandleHMIStartup = CheckBoxHMIStartup.Checked
            ' SelectedItem is stored as is, so choosing "None" saves that literal string.
            Row.PrimMonitor = ComboBoxPrimScreen.SelectedItem
            Row.SecMonitor = ComboBoxSecScreen.SelectedItem

            ' WriteXml writes the whole dataset. A failure here is shown in a message box and the
            ' form stays open.
            Settings.WriteXml(SettingsFile.FullName)

        Catch ex As Exception
            Log.Error(ex)
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub AsyncWaitForStartup()

        System.Threading.ThreadPool.QueueUserWorkItem(Sub() WaitForStartup())

    End Sub

    Private Sub WaitForStartup()

        Log.Debug("Waiting for both Screens to start up")
        Log.Debug("{0} monitors are currently connected", Screen.AllScreens.Count)


        ' Start-up is triggered before polling, so the loop below only has to find and move the
        ' windows.
        HandleHMIStartup()

        ' Both names must differ from "None"; otherwise nothing is positioned.
        If Not Settings.MultiMonitor.First.PrimMonitor = "None" And Not Settings.MultiMonitor.First.SecMonitor = "None" Then

            If Screen.AllScreens.Count >= 2 Then
                Dim PrimHMISuccess As Boolean = False
                Dim SecHMISucces As Boolean = False

                Dim MyTimer As New Stopwatch
                MyTimer.Start()

                ' Each pass retries only the HMIs not yet placed, one second apart. For example,
                ' if the primary window appears after 3 s and the secondary after 40 s, the loop
                ' exits after about 40 passes.
                While MyTimer.Elapsed < TimeSpan.FromMinutes(5)

                    If Not PrimHMISuccess Then
                        PrimHMISuccess = SetPositionForPrimaryHMI()
                    End If

                    If Not SecHMISucces Then
                        SecHMISucces = SetPositionForSecondaryHMI()
                    End If

                    If PrimHMISuccess = True And SecHMISucces = True Then
                        Exit While
                    End If

                    Threading.Thread.Sleep(TimeSpan.FromSeconds(1))
                End While

                ' The loop only runs past five minutes when some HMI was never placed. A
                ' successful exit leaves Elapsed under the limit, so no error is logged.
                If MyTimer.Elapsed > TimeSpan.FromMinutes(5) Then
                    Log.Error("Timeout while waiting for the HMI's to start up")
                    Exit Sub
                End If

            Else
                Log.Warning("Not enough monitors found, monitor count {0}", Screen.AllScreens.Count)
                Exit Sub
            End If
        Else
            Log.Warning("at least one monitor is without configuration")
        End If


    End Sub

    Private Sub HandleHMIStartup()

        ' Only runs when the saved HandleHMIStartup flag is set.
        If Settings.MultiMonitor.First.HandleHMIStartup Then
            Log.Debug("Handling HMI startup")

            ' The check also moves the primary window if it is already running, so a start is
            ' requested only when it is not found.
            If Not SetPositionForPrimaryHMI() Then

                ' A command item is set to OnChange mode. When its state reports a change, the
                ' handler writes the module name into it and switches it to Exec.
                Dim OnStartupVItem = GPHelpers.GetOrCreateValueItem(GPIntf, "$SystemCommands:ActivateModule")
                OnStartupVItem.Mode = Velvibex.GaldaTia.Types.ItemMode.OnChange

                Dim StartPrimaryHandler = Sub(sender, e)
                                              ' State is a flag set, so the OnChange bit is tested
                                              ' with a bitwise And.
                                              If (OnStartupVItem.State And Velvibex.GaldaTia.Types.ItemState.OnChange) > 0 Then
                                                  Log.Info("Starting Primary HMI")
                                                  OnStartupVItem.Value = Settings.MultiMonitor.First.PrimMonitor
                                                  OnStartupVItem.Mode = Velvibex.GaldaTia.Types.ItemMode.Exec
                                              End If
                                          End Sub

                AddHandler OnStartupVItem.OnStateChange, StartPrimaryHandler

                ' The handler is attached for one second only, then detached, and the item is
                ' removed. A state change after that does not start the module.
                System.Threading.Thread.Sleep(1000)
                RemoveHandler OnStartupVItem.OnStateChange, StartPrimaryHandler
                GPHelpers.RemoveValueItem(OnStartupVItem)

            End If

            ' The secondary start is attempted only with more than one screen, while the primary
            ' start above does not depend on the screen count.
            If Screen.AllScreens.Count > 1 Then
                Log.Info("Secondary monitor found")

                If Not SetPositionForSecondaryHMI() Then

                    Dim OnStartupVItem = GPHelpers.GetOrCreateValueItem(GPIntf, "$SystemCommands:ActivateModule")
                    OnStartupVItem.Mode = Velvibex.GaldaTia.Types.ItemMode.OnChange

                    Dim StartSecondaryHandler = Sub(sender, e)
                                                    If (OnStartupVItem.State And Velvibex.GaldaTia.Types.ItemState.OnChange) > 0 Then
                                                        Log.Info("Starting Secondary HMI")
                                                        OnStartupVItem.Value = Settings.MultiMonitor.First.SecMonitor
                                                        OnStartupVItem.Mode = Velvibex.GaldaTia.Types.ItemMode.Exec
                                                    End If
                                                End Sub

                    AddHandler OnStartupVItem.OnStateChange, StartSecondaryHandler

                    System.Threading.Thread.Sleep(1000)
                    RemoveHandler OnStartupVItem.OnStateChange, StartSecondaryHandler
                    GPHelpers.RemoveValueItem(OnStartupVItem)

                End If
            End If
        End If

    End Sub

    Private Function SetPositionForPrimaryHMI() As Boolean
        ' The primary HMI goes to index 0 of Screen.AllScreens and the secondary to index 1.
        Return SetPositionForHMI(Settings.MultiMonitor.First.PrimMonitor, 0)
    End Function

    Private Function SetPositionForSecondaryHMI() As Boolean
        Return SetPositionForHMI(Settings.MultiMonitor.First.SecMonitor, 1)
    End Function

    ''' <summary>
    ''' Finds the first "gpvisur" process whose window title contains the name as a substring and
    ''' does not belong to the other configured HMI whose longer name contains this one. It
    ''' returns False when the window is missing or the screen index is out of range, which makes
    ''' the callers retry.
    ''' </summary>
    Private Function SetPositionForHMI(ByVal HmiWindowName As String, ByVal ScreenNumber As Integer) As Boolean
        Dim GPHMI() As Process = Process.GetProcessesByName("gpvisur")

        For Each p As Process In GPHMI
            If p.MainWindowTitle.Contains(HmiWindowName) AndAlso Not IsWindowOfOtherHMI(p.MainWindowTitle, HmiWindowName) Then
                Log.Debug("{0} is started up, setting window position to monitor {1}", HmiWindowName, ScreenNumber)

                If Screen.AllScreens.Count <= ScreenNumber Then
                    Log.Info("Can not set HMI to screen number {0}, because there where only {1} screens", ScreenNumber, Screen.AllScreens.Count)
                    Return False
                End If

                Dim TargetScreen = Screen.AllScreens(ScreenNumber)

                ' The window is moved to and resized to fill the screen's working area, with
                ' repaint requested. For example, a working area at X=1920, Y=0, 1920x1040 gives
                ' the window exactly that position and size.
                MoveWindow(p.MainWindowHandle, TargetScreen.WorkingArea.X, TargetScreen.WorkingArea.Y, TargetScreen.WorkingArea.Width,
                                                TargetScreen.WorkingArea.Height, True)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Example: with names "Line" and "Line2", a search for "Line" that sees the title "Line2 ..."
    ''' finds "Line2", which differs from "Line", contains it and is in the title, so that window is
    ''' skipped.
    ''' </summary>
    Private Function IsWindowOfOtherHMI(ByVal Title As String, ByVal HmiWindowName As String) As Boolean
        For Each OtherName As String In {Settings.MultiMonitor.First.PrimMonitor, Settings.MultiMonitor.First.SecMonitor}
            If OtherName <> HmiWindowName AndAlso OtherName.Contains(HmiWindowName) AndAlso Title.Contains(OtherName) Then
                Return True
            End If
        Next
        Return False
    End Function

    ' Einhängen der DLL
    Public Declare Function MoveWindow Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal x As Int32, ByVal y As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, ByVal bRepaint As Boolean) As Boolean

    ''' <summary>
    ''' Fills a RECT with a window's screen coordinates. WindowPosition turns such a RECT into a
    ''' position and a size.
    ''' </summary>
    Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef rect As RECT) As Boolean

    Public Declare Function GetForegroundWindow Lib "user32.dll" () As IntPtr

    ' Deklaration des Records
    Public Structure RECT
        ''' <summary>
        ''' Field order follows the Win32 RECT layout (left, top, right, bottom), because the
        ''' structure is passed ByRef to GetWindowRect.
        ''' </summary>
        Dim left As Integer
        Dim top As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure

    Private Sub Synchronize(ByVal GPintf As Velvibex.GaldaTia.GpClientIntf.ApplicationIntf)
        ' Only runs when the saved Syncronize flag is set.
        If Settings.MultiMonitor.First.Syncronize Then
            Log.Info("Synchronizing Visu Files")

            Dim PrimScreenVisuPath As IO.FileInfo = Nothing
            Dim SecScreenVisuPath As IO.FileInfo = Nothing

            Dim PrimScreenIniPath As IO.FileInfo = Nothing
            Dim SecScreenIniPath As IO.FileInfo = Nothing

            ' Column 3 gives each module's folder under the parent of ModuleDir. If a name appears
            ' in more than one row, the last match wins.
            For Each key As Object In GPintf.GetModuleItemsDataSet.Tables(0).Rows
                If key(0) = Settings.MultiMonitor.First.PrimMonitor Then
                    PrimScreenVisuPath = New IO.FileInfo(IO.Path.Combine(ModuleDir.Parent.FullName, key(3), "Visu.gp"))
                    PrimScreenIniPath = New IO.FileInfo(IO.Path.Combine(ModuleDir.Parent.FullName, key(3), "Visu.ini"))
                End If

                If key(0) = Settings.MultiMonitor.First.SecMonitor Then
                    SecScreenVisuPath = New IO.FileInfo(IO.Path.Combine(ModuleDir.Parent.FullName, key(3), "Visu.gp"))
                    SecScreenIniPath = New IO.FileInfo(IO.Path.Combine(ModuleDir.Parent.FullName, key(3), "Visu.ini"))

                End If
            Next

            ' Only the Visu paths are checked, because each Ini path is set in the same branch as
            ' its Visu path.
            If Not PrimScreenVisuPath Is Nothing AndAlso Not SecScreenVisuPath Is Nothing Then
                SyncFile(PrimScreenVisuPath, SecScreenVisuPath)
                SyncFile(PrimScreenIniPath, SecScreenIniPath)
            Else
                Log.Warning("Synchronization could not be performed, because at least one HMI was not found in the configuration")
            End If


        End If
    End Sub


    Private Sub SyncFile(ByVal File1 As IO.FileInfo, ByVal File2 As IO.FileInfo)
        Log.Debug("Synchronizing File 1 '{0}' and File 2 '{1}'", File1.Name, File2.Name)

        ' With both files missing nothing is copied. With only one present, one of the branches
        ' below copies it to the other.
        If Not File1.Exists And Not File2.Exists Then
            Log.Warning("Neither File 1 '{0}' nor File 2 '{1}' do exist", File1.Name, File2.Name)
            Exit Sub
        End If

        If Not File2.Exists OrElse File1.LastWriteTimeUtc > File2.LastWriteTimeUtc Then
            Log.Info("File 1 was newer {0}", File1.Name)
            If Not File2.Directory.Exists Then
                File2.Directory.Create()
            End If
            File1.CopyTo(File2.FullName, True)
            ' Copying the timestamp makes both files equal, so the next run reaches the "same"
            ' branch. For example, if File 1 was written later than File 2, it overwrites File 2
            ' and File 2 takes its write time.
            File2.LastWriteTimeUtc = File1.LastWriteTimeUtc
            Exit Sub
        End If


        If Not File1.Exists OrElse File2.LastWriteTimeUtc > File1.LastWriteTimeUtc Then
            Log.Info("File 2 was newer {0}", File2.Name)
            If Not File1.Directory.Exists Then
                File1.Directory.Create()
            End If
            File2.CopyTo(File1.FullName, True)
            File1.LastWriteTimeUtc = File2.LastWriteTimeUtc
            Exit Sub
        End If

        ' Reached only when the write times are equal, and contents are not compared.
        Log.Debug("Both files where the same. File 1 '{0}'; File 2 '{1}'", File1.Name, File2.Name)

    End Sub

    Private Sub ListenForScreenSettingsChange()

        ' Each display change queues a fresh WaitForStartup, so the HMIs are placed again after a
        ' monitor is added or removed.
        AddHandler SystemEvents.DisplaySettingsChanged,
            Sub(sender, e)
                Log.Info("Screen settings changed. Now there are {0} screens", Screen.AllScreens.Count)
                AsyncWaitForStartup()
            End Sub
    End Sub

    ''' <summary>
    ''' Disposed runs the same disconnect, so DisconnectFromGp can be called twice for one
    ''' connection.
    ''' </summary>
    Private Sub ConfigDialog_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not GPIntf Is Nothing Then
            GPIntf.DisconnectFromGp()
        End If

    End Sub

    Private Sub ConfigDialog_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If Not GPIntf Is Nothing Then
            GPIntf.DisconnectFromGp()
        End If

    End Sub

    ''' <summary>
    ''' Wraps a RECT and gives its left and top corner plus a size derived from the opposite edges.
    ''' </summary>
    Class WindowPosition
        Private R As RECT

        'Konstruktor
        Public Sub New(ByVal Rect As RECT)
            R = Rect
        End Sub

        Public ReadOnly Property X As Integer
            Get
                Return R.left
            End Get
        End Property

        Public ReadOnly Property Y As Integer
            Get
                Return R.top
            End Get
        End Property

        Public ReadOnly Property Width As Integer
            Get
                ' Example: left 100 and right 900 give a width of 800. Height is worked out the
                ' same way from top and bottom.
                Return R.right - R.left
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return R.bottom - R.top
            End Get
        End Property

    End Class


End Class
