' Starts and stops the plant's HMI runtime for the launcher. The HMI kind is worked out once from
' the configured project file, so StartHMI and ShutDownHMI act on the same result. On startup, if
' no communication-module process is running yet, the visualization settings and UDL connection
' files are rewritten from the shared settings singleton, and then the module executable is
' launched with the project path. On shutdown the running module is brought to the foreground when
' it has no window title and asked to close. The GP8 database is then detached whatever the
' outcome.
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.Logging
Imports System.IO
Imports System.Threading
Public Class HmiStartupManager
    Private Log As New Logger(Me.GetType.Name)
    Private Settings As GeneralBatchXpertSettings = GeneralBatchXpertSettings.Instance

    Public Enum HmiTypes
        ''' <summary>
        ''' With None at -1, GaldaTia gets the value 0 and Movicon the value 1.
        ''' </summary>
        None = -1
        GaldaTia
        Movicon
    End Enum

    ''' <summary>
    ''' Nothing means detection has not run yet.
    ''' </summary>
    Private DetectedHmiType As HmiTypes?

    ''' <summary>
    ''' When True, the /S switch is left out of the startup arguments.
    ''' </summary>
    Public Property DontStartProject As Boolean = False

    ''' <summary>
    ''' Detection runs once and is cached, so StartHMI and ShutDownHMI act on the same type.
    ''' DetectHmiType only returns None or GaldaTia.
    ''' </summary>
    Private ReadOnly Property HmiType As HmiTypes
        Get
            If Not DetectedHmiType.HasValue Then
                DetectedHmiType = DetectHmiType()
            End If
            Return DetectedHmiType.Value
        End Get
    End Property

    Public Sub StartHMI()
        ' Only GaldaTia has a branch, so None and Movicon make StartHMI do nothing.
        Select Case HmiType
            Case HmiTypes.GaldaTia
                StartUpGaldaTia()
        End Select
    End Sub

    Public Sub ShutDownHMI()
        Select Case HmiType
            Case HmiTypes.GaldaTia
                ShutDownGaldaTia()
        End Select
    End Sub

    Private Function DetectHmiType() As HmiTypes
        Dim visuProjectFile As IO.FileInfo = Nothing
        ' A loaded ProjectFile takes precedence. Otherwise the raw file name counts only if its
        ' extension is .gpp in any case, e.g. "Plant.GPP".
        If Not Settings.ProjectFile Is Nothing Then
            visuProjectFile = Settings.ProjectFile.GetVisuProjectFile
        ElseIf New IO.FileInfo(Settings.ProjectFileName).Extension.ToLower = ".gpp" Then
            visuProjectFile = New IO.FileInfo(Settings.ProjectFileName)
        End If
        If visuProjectFile Is Nothing Then Return HmiTypes.None
        Return HmiTypes.GaldaTia
    End Function

    Private Function GetGaldaTiaKommModuleFileName() As IO.FileInfo
        ' The newer module is chosen only when both GpKomm.exe and Guti.dll exist in the bin path.
        ' Otherwise the Gp8Komm.exe path is returned without checking that it exists.
        Dim gpkomm As New FileInfo(BxInstallation.GetVelvibexBinPath & "\GpKomm.exe")
        Dim guti As New FileInfo(BxInstallation.GetVelvibexBinPath & "\Guti.dll")
        If gpkomm.Exists And guti.Exists Then
            Log.Debug("Found GaldaTia 8.9 GPKomm exe, start newer version")
        Else
            Log.Debug("GaldaTia 8.9 GPKomm exe not available, so start legacy GrapPic 8.5 GP8Komm exe")
            gpkomm = New FileInfo(BxInstallation.GetVelvibexBinPath & "\Gp8Komm.exe")
        End If
        Return gpkomm
    End Function

    Private Function GetGaldaTiaKommModuleProcess() As Process
        ' Looks for Gp8Komm first and then Gpkomm. If several processes match, the first one
        ' returned is used.
        Dim gpKommProcess() As Process = Process.GetProcessesByName("Gp8Komm")
        If gpKommProcess.Length = 0 Then
            gpKommProcess = Process.GetProcessesByName("Gpkomm")
            If gpKommProcess.Length = 0 Then
                Log.Debug("GaldaTia is not Running")
                Return Nothing
            Else
                Log.Debug("GaldaTia 8.9 is running")
            End If
        Else
            Log.Debug("GaldaTia 8.5 is running")
        End If
        Return gpKommProcess.First
    End Function

    Private Function GaldaTiaisAlreadyRunning() As Boolean
        Return Not GetGaldaTiaKommModuleProcess() Is Nothing
    End Function

    Private Sub StartUpGaldaTia()
        ' Files are written only when no module is running, so a live session does not have its
        ' configuration changed underneath it.
        If Not GaldaTiaisAlreadyRunning() Then
            PrepareVisualiztionProject()
        Else
            Log.Warning("GaldaTia was already Running, so don't write any files regarding GaldaTia")
        End If
        Log.Info("Startup Visu")
        ' Resolves the project file the same way as DetectHmiType. The two must stay in step, or
        ' detection and startup would disagree.
        Dim visuProjectFile As IO.FileInfo = Nothing
        If Not Settings.ProjectFile Is Nothing Then
            visuProjectFile = Settings.ProjectFile.GetVisuProjectFile
        ElseIf New IO.FileInfo(Settings.ProjectFileName).Extension.ToLower = ".gpp" Then
            visuProjectFile = New IO.FileInfo(Settings.ProjectFileName)
        End If
        If Not visuProjectFile Is Nothing Then
            If Not visuProjectFile.Exists Then Throw New FileNotFoundException(My.Resources.VisualizationFileDoesNotExist)
            ' For C:\P\Plant.gpp with DontStartProject False, the arguments become
            ' "C:\P\Plant.gpp" /S /AV, quoted so that spaces in the path survive.
            Dim argument As String = """" & visuProjectFile.FullName & """"
            If DontStartProject = False Then
                argument &= " /S"
            End If
            argument &= " /AV" 'This Parameter is for GaldaTia to start within the administrator context
            Dim dateil As FileInfo = GetGaldaTiaKommModuleFileName()
            Log.Debug(String.Format("Starting GaldaTia Komm Module: Filename '{0}' and Arguments '{1}'", dateil.FullName, argument))
            Dim pro As Process = Process.Start(dateil.FullName, argument)
            Dim falseStart As Boolean = False
            Try
                ' WaitForInputIdle returns False after 10 seconds without the module going idle,
                ' which leads to the TimeoutException below.
                falseStart = Not pro.WaitForInputIdle(10 * 1000)
            Catch ex As Exception
                Log.Error("Error during Visu Startup, waiting for input idle did not return in 10 seconds. This means GaldaTia did not start up within 10 seconds!", ex)
            End Try
            If falseStart Then Throw New TimeoutException(My.Resources.ErrorStartupVisualization)
        End If
    End Sub

    Private Sub PrepareVisualiztionProject()
        ' Nothing is prepared when only ProjectFileName is set, because the visu project file
        ' comes from ProjectFile.
        If Not Settings.ProjectFile Is Nothing Then
            Log.Debug("Preparing Visualization Project")
            Dim visuProjectFile As IO.FileInfo = Settings.ProjectFile.GetVisuProjectFile

            Dim visuSettings As New VisuSettings
            ' Existing values are loaded first, so any field not overwritten below keeps its
            ' stored value.
            visuSettings.Load()
            ' Each language setting is parsed as a culture name and converted to the HMI's
            ' language ID.
            visuSettings.StartupLanguage = GaldaTiaCultureConverter.CultureToGaldaTiaLanguageID(New System.Globalization.CultureInfo(Settings.StartupLanguage))
            visuSettings.SystemLanguage0 = GaldaTiaCultureConverter.CultureToGaldaTiaLanguageID(New System.Globalization.CultureInfo(Settings.SystemLanguage0))
            visuSettings.SystemLanguage1 = GaldaTiaCultureConverter.CultureToGaldaTiaLanguageID(New System.Globalization.CultureInfo(Settings.SystemLanguage1))
            visuSettings.SystemLanguage2 = GaldaTiaCultureConverter.CultureToGaldaTiaLanguageID(New System.Globalization.CultureInfo(Settings.SystemLanguage2))
            visuSettings.StationNo = Settings.TranslateAndValidateMasterStaionNumber
            Log.Info("Starting BatchXpert as Station number {0}", visuSettings.StationNo)
            visuSettings.BDEConnectionString = Settings.BdeConnection
            visuSettings.BatchConfigConnectionString = Settings.BatchConfigConnection
            visuSettings.MaterialConnectionString = Settings.MaterialConnection
            visuSettings.VelviBexBinPath = BxInstallation.GetVelvibexBinPath
            visuSettings.BatchXpertBinPath = BxInstallation.GetBatchXpertPath
            ' The settings are saved at their default location only if its directory exists. A
            ' second copy is written next to the project below.
            If visuSettings.FileName.Directory.Exists Then visuSettings.Save()
            If Not visuProjectFile Is Nothing Then
                Dim DirName As String = Path.GetFileNameWithoutExtension(visuProjectFile.Name)
                ' For C:\P\Plant.gpp this gives C:\P\Plant, and the settings file keeps its own
                ' name inside that folder.
                Dim VisuSettingsDirectory As New DirectoryInfo(Path.Combine(visuProjectFile.Directory.FullName, DirName))
                visuSettings.FileName = New FileInfo(Path.Combine(VisuSettingsDirectory.FullName, visuSettings.FileName.Name))
                visuSettings.Save()
                ' Each Batch* subfolder that already contains BatchConfig.Udl has that file
                ' overwritten with the batch config connection. Missing files are not created.
                For Each batchSubDir As DirectoryInfo In VisuSettingsDirectory.GetDirectories("Batch*")
                    Dim fileForBatchDir As New FileInfo(batchSubDir.FullName & "\BatchConfig.Udl")
                    If fileForBatchDir.Exists Then
                        WriteUdlFile(fileForBatchDir, Settings.BatchConfigConnection)
                    End If
                Next

                ' Removing the catalog turns the connection into a server-level one for the shared
                ' template UDL files.
                Dim GpConnection As New Data.SqlClient.SqlConnectionStringBuilder(Settings.BatchConfigConnection)
                GpConnection.Remove("Initial Catalog")
                GpConnection.Remove("Persist Security Info")
                'XP: c:\Documents und Einstellungen\All Users\DOKUMENTE\GP8\templates\Database\LocalServer.udl
                'W7: C:\Benutzer\Public\Dokumente\GP8\templates\Database\LocalServer.udl
                Dim GPDirectoy As New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\GP8\templates\Database\LocalServer.udl")
                If GPDirectoy.Exists Then
                    WriteUdlFile(GPDirectoy, GpConnection.ToString)
                End If
                ' A second template location is updated in the same way. Each file is rewritten
                ' only if it already exists.
                GPDirectoy = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\GP8.9\templates\Database\LocalServer.udl")
                If GPDirectoy.Exists Then
                    WriteUdlFile(GPDirectoy, GpConnection.ToString)
                End If
            End If
        End If
    End Sub

    Private Sub WriteUdlFile(ByVal filename As IO.FileInfo, ByVal sqlString As String)
        Dim udlText As String = "[oledb]"
        udlText &= vbCrLf & "; Everything after this line Is an OLE DB initstring"
        ' For example, "Data Source=srv;Integrated Security=True" becomes
        ' "Provider=SQLOLEDB.1;Data Source=srv;Integrated Security=SSPI", because OLE DB expects
        ' SSPI.
        udlText &= vbCrLf & "Provider=SQLOLEDB.1;" & sqlString.Replace("Integrated Security=True", "Integrated Security=SSPI") & vbCrLf
        ' Password values are masked before logging, so "Pwd=abc;" is logged as "Pwd=*****;".
        Dim loggedSqlString As String = System.Text.RegularExpressions.Regex.Replace(sqlString, "(Password|Pwd)\s*=[^;]*", "$1=*****", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Log.Debug("Adjusting UDF file '{0}' to Database '{1}'", filename.FullName, loggedSqlString)
        ' The file is overwritten, not appended, and written with UTF-16 (UnicodeEncoding).
        FileIO.FileSystem.WriteAllText(filename.FullName, udlText, False, New System.Text.UnicodeEncoding)
    End Sub

    Private Sub ShutDownGaldaTia()
        Try
            Dim pro As Process = GetGaldaTiaKommModuleProcess()
            If pro Is Nothing Then Return
            ' An empty title is taken to mean the main window is not shown. Starting the module's
            ' own executable with /AN is used to bring it forward so that CloseMainWindow has a
            ' window to close.
            If String.IsNullOrEmpty(pro.MainWindowTitle) Then
                Log.Debug("Bringing GaldaTia to foreground")
                Log.Debug("Running GaldaTia Exes has filename: {0}", pro.MainModule.FileName)
                Process.Start(pro.MainModule.FileName, "/AN")
                If Not pro.WaitForInputIdle(20 * 1000) Then
                    Throw New TimeoutException("The visu was not responding to be brought into foreground")
                End If
                ' Gives the window time to appear after the module goes idle and before the close
                ' request is sent.
                Thread.Sleep(2000)
            End If
            Log.Debug("Closing Main Window")
            pro.CloseMainWindow()
            ' Waits up to 30 seconds for the process to exit after the close request.
            If Not pro.WaitForExit(30 * 1000) Then
                Throw New TimeoutException("the visu was not shutting down in time")
            End If
        Catch ex As System.ComponentModel.Win32Exception
            ' Native error 5 means access denied, so it is rethrown as a privileges error. Other
            ' Win32 errors are only logged.
            If ex.NativeErrorCode = &H5 Then
                Throw New AccessViolationException("Cannot Shutdown the GaldaTia SCADA system. Administrative Privileges are required", ex)
            Else
                Log.Error(ex)
            End If
        Finally
            ' Runs even after the early Return when no module is running, so the database check
            ' always happens on shutdown.
            ShutdownGPDatabaseIfNecesary()
        End Try
    End Sub

    Private Sub ShutdownGPDatabaseIfNecesary()
        Try
            ' Uses the batch config server and credentials, but targets the GP8 catalog.
            Dim connectionBuilder As New Data.SqlClient.SqlConnectionStringBuilder(Settings.BatchConfigConnection) With {.InitialCatalog = "GP8"}
            If SeldaRio.SQL.SQLTools.DatabaseExists(connectionBuilder.ToString) Then
                Log.Debug("BatchXpert Database is still active, detaching From server...")
                SeldaRio.SQL.SQLTools.DetachDatabase(connectionBuilder.ToString)
            End If
        Catch ex As Exception
            Log.Error("Failed to detach GaldaTia database {0}", ex)
            Log.Debug("ignoring error and continue with shutdown")
        End Try
    End Sub
End Class
