' Keeps a few placeholder-named files and folders current across sync nodes, and also serves
' backup copies of the local ones. Start launches a background thread. Every
' ActualizationIntervall it deletes expired backup copies and asks each open server channel for
' its last change time. When a server's time is newer than the local one, that server makes a
' backup, which is downloaded fragment by fragment into SyncDirectory and copied over the local
' file. The public GetLast and Request functions do the same work for the other side: they report
' local times and copy local files into dated backups under SyncDirectory. Every backup copy, made
' or received, is recorded in _BackupPackages and removed after one day, and a manual-reset handle
' makes a new thread start only after the previous loop has ended.
Imports System.IO
Imports System.Threading
Imports SeldaRio.Logging
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.FileSystem

Public Class FileSyncManager

    ''' <summary>
    ''' Records one backup copy for later deletion. Either FileName or DirectoryName is set, and
    ''' CreationDate is the local time of registration, not the file's own time.
    ''' </summary>
    Private Class FileBackupPackage
        Public CreationDate As DateTime
        Public FileName As FileInfo
        Public DirectoryName As DirectoryInfo
    End Class
#Region "common declarations"
    Private _Log As New Logger(Me.GetType.Name)
    ''' <summary>
    ''' Read by the loop at each round. Stop clears it before cancelling, so the loop also ends at
    ''' its next While test.
    ''' </summary>
    Private _Running As Boolean = False

    Private _SyncService As SyncService

    ''' <summary>
    ''' Sum of decoded bytes written by TransferFile since the last Start. Stop does not reset it.
    ''' </summary>
    Private _BytesRecived As Int64

#End Region


#Region "Properties"
    ''' <summary>
    ''' The setter is public. Setting it to False ends the loop at its next check without cancelling
    ''' the token, so the thread may still sleep up to one interval first.
    ''' </summary>
    Property Running As Boolean
        Get
            Return _Running
        End Get
        Set(val As Boolean)
            _Running = val
        End Set
    End Property
    Private Property SyncService As SyncService
        Get
            Return _SyncService
        End Get
        Set(val As SyncService)
            _SyncService = val
        End Set
    End Property

    ReadOnly Property BytesRecived As Int64
        Get
            Return _BytesRecived
        End Get
    End Property
#End Region

#Region "Constructor"

    ''' <summary>
    ''' The Servers of this SyncService are the channels polled in each round.
    ''' </summary>
    Sub New(ByVal Sync As SyncService)
        _SyncService = Sync
    End Sub

#End Region


    ''' <summary>
    ''' A second Start while running does nothing. The byte counter restarts from zero only here.
    ''' </summary>
    Public Sub Start()
        If Not Running Then
            _Running = True
            _BytesRecived = 0
            BeginActualizeFiles()
        End If
    End Sub

    ''' <summary>
    ''' Blocks until the loop thread has signalled its end. If no thread was ever started, the
    ''' handle is still in its initial signalled state and this returns at once.
    ''' </summary>
    Public Sub [Stop]()
        _Running = False
        StopActualizeFiles()
    End Sub

    ''' <summary>
    ''' Raised on the loop thread after a file, or a whole directory, was taken from a server.
    ''' </summary>
    Public Event LocalFileActualized As EventHandler(Of LocalFileActualizedEventArgs)
#Region "Actualization backend"
    ''' <summary>
    ''' FileName carries the placeholder name such as "&lt;VisuDir&gt;\GpUsers.XML" or
    ''' "&lt;BxProjDir&gt;\Reports", not the expanded local path.
    ''' </summary>
    Class LocalFileActualizedEventArgs
        Inherits EventArgs
        Public HostName As SyncNodeInfo
        Public FileName As String

    End Class
    ''' <summary>
    ''' Pause between rounds. The pause is cut short when the token is cancelled.
    ''' </summary>
    Public Property ActualizationIntervall As TimeSpan = TimeSpan.FromSeconds(30)
    Private _ActualizeThread As Thread
    ''' <summary>
    ''' Created signalled so the first Start does not block. The loop thread resets it on entry and
    ''' sets it on exit, so a signalled handle means no loop is running.
    ''' </summary>
    Private _ActualizeShutDownWaitHandle As New EventWaitHandle(True, EventResetMode.ManualReset)
    Private _ActualizeCTs As New CancellationTokenSource()
    Private Sub BeginActualizeFiles()
        ' Waits for any earlier loop thread to finish before a new one is made.
        _ActualizeShutDownWaitHandle.WaitOne()
        _ActualizeThread = New Thread(AddressOf ActualizeFiles)
        ' A fresh source is needed for each start, because a cancelled source stays cancelled.
        _ActualizeCTs = New CancellationTokenSource()
        _ActualizeThread.Start(_ActualizeCTs.Token)
    End Sub

    Private Sub StopActualizeFiles()
        _ActualizeCTs.Cancel()
        ' Cancel wakes the loop out of its interval wait, so this returns once the current round
        ' has ended.
        _ActualizeShutDownWaitHandle.WaitOne()
        _ActualizeThread = Nothing
    End Sub

    Sub ActualizeFiles(ct As CancellationToken)
        _ActualizeShutDownWaitHandle.Reset()

        _Log.Info("Started Actualizing Files")
        While Running
            Try
                ' Checked inside the Try, so the Finally wait still runs. On a cancelled token
                ' that wait returns at once.
                If ct.IsCancellationRequested Then
                    Exit While
                End If

                ' Cleanup runs before the downloads, so copies registered in earlier rounds expire
                ' here, at most once per interval.
                DeleteObsoleteBackupPackages()

                ' Each call catches its own errors, so a failing file does not keep the directory
                ' from being synced in the same round.
                FindAndSyncFile("<VisuDir>\GpUsers.XML")
                FindAndSyncDirectory("<BxProjDir>\Reports")


            Catch e As ThreadAbortException
                Exit While

            Catch e As Exception
                _Log.Error(e)
            Finally
                ct.WaitHandle.WaitOne(ActualizationIntervall)
            End Try
        End While
        _Log.Debug("File Actualization stopped")
        ' Releases Stop and any pending Start.
        _ActualizeShutDownWaitHandle.Set()
    End Sub

    Private Sub FindAndSyncFile(ByVal FileName As String)
        Try
            ' A missing local file yields DateTime.MinValue, so any server that has the file wins.
            Dim lastDate = GetLastFileChange(FileName)
            Dim newest As SyncServerChannel = Nothing
            ' Only the server with the strictly latest time is used. Example: local 10:00, A
            ' 10:05, B 10:03 picks A. A server equal to the local time downloads nothing.
            For Each c In SyncService.Servers
                ' Channels that are not Opened are skipped rather than attempted.
                If c.State <> ServiceModel.CommunicationState.Opened Then
                    _Log.Debug("Encountered Unavailable ServerChannel while actualizing files. The servers state was {0}", c.State.ToString)
                    Continue For
                End If
                Dim newDate = c.SyncServer.GetLastFileChange(FileName)
                If newDate > lastDate Then
                    newest = c
                    lastDate = newDate
                End If
            Next
            If newest IsNot Nothing Then
                _Log.Debug("Found new file '{0}' on Server {1}", FileName, newest.NodeInfo.HostName)
                LoadFileFrom(newest, FileName)
            End If

        Catch e As ThreadAbortException
            ' Rethrown so the loop can end on an abort. Other errors are only logged.
            Throw
        Catch e As Exception
            _Log.Error("Error while actualizing file {0} with error {1}", FileName, e)
        End Try
    End Sub

    Private Sub FindAndSyncDirectory(ByVal DirectoryName As String)
        Try
            Dim lastDate = GetLastDirectoryChange(DirectoryName)
            Dim newest As SyncServerChannel = Nothing
            For Each c In SyncService.Servers
                If c.State <> ServiceModel.CommunicationState.Opened Then
                    _Log.Debug("Encountered Unavailable ServerChannel while actualizing dictionary. The servers state was {0}", c.State.ToString)

                    Continue For
                End If
                Dim newDate = c.SyncServer.GetLastDirectoryChange(DirectoryName)
                If newDate > lastDate Then
                    newest = c
                    lastDate = newDate
                End If
            Next
            If newest IsNot Nothing Then

                _Log.Debug("Found new Directory '{0}' on Server {1}", DirectoryName, newest.NodeInfo.HostName)
                LoadDirectoryFrom(newest, DirectoryName, lastDate)
            End If


        Catch e As ThreadAbortException
            Throw
        Catch e As Exception
            _Log.Error("Error while actualizing dictionary {0} with error {1}", DirectoryName, e)
        End Try
    End Sub


    ''' <summary>
    ''' Replaces placeholders with installation and project folders. Text without placeholders
    ''' passes unchanged, and unknown placeholders stay as text.
    ''' </summary>
    Private Function ExpandFileNameToLoacalFileName(fileName As String) As String

        Dim fname = fileName

        fname = fname.Replace("<BxBinDir>", BxInstallation.GetBatchXpertPath)
        fname = fname.Replace("<GPBinDir>", BxInstallation.GetVelvibexBinPath)
        fname = fname.Replace("<BxDataDir>", BxInstallation.GetDataPath)

        Dim proj = GeneralBatchXpertSettings.Instance.ProjectFile
        If proj IsNot Nothing Then
            fname = fname.Replace("<VisuDir>", proj.GetVisuProjectDirectory.FullName)
            fname = fname.Replace("<BxProjDir>", New FileInfo(proj.FileName).Directory.FullName)
        Else
            ' Without a loaded project file only <VisuDir> is resolved, from the folder of
            ' ProjectFileName. <BxProjDir> stays as written.
            Dim projFile As New FileInfo(GeneralBatchXpertSettings.Instance.ProjectFileName)
            fname = fname.Replace("<VisuDir>", projFile.Directory.FullName)

        End If
        Return fname
    End Function

    Private Sub LoadFileFrom(Server As SyncServerChannel, FileName As String)
        Dim c As FileTransferChannel = Nothing
        Try
            ' The server copies the file into its own backup folder first. Nothing means it had no
            ' file or refused the name, and nothing is downloaded.
            Dim back = Server.SyncServer.RequestFileBackup(FileName)
            If back Is Nothing Then
                Return
            End If
            _Log.Debug("Starting to actualize file '{1}' from server '{0}'", Server.NodeInfo.HostName, FileName)
            c = New FileTransferChannel
            _Log.Debug("Connecting to File transfer Service...")
            Dim fts = c.Connect(Server.NodeInfo.HostName, Server.NodeInfo.FileTransferPort)
            ' BackupName is relative to the server's SyncDirectory and is reused under the local
            ' one, so both ends share one layout.
            Dim tmpname As New FileInfo(Path.Combine(SyncDirectory.FullName, back.BackupName))
            ' The name comes from the server, so it is rejected if it resolves outside
            ' SyncDirectory, for instance through "..".
            If Not IsInsideDirectory(tmpname.FullName, SyncDirectory.FullName) Then
                _Log.Warning("Backup name '{0}' from server '{1}' is outside of the sync directory", back.BackupName, Server.NodeInfo.HostName)
                c.Disconnect()
                Return
            End If
            If Not tmpname.Directory.Exists Then tmpname.Directory.Create()
            TransferFile(fts, back.BackupName, tmpname.FullName)
            c.Disconnect()

            _Log.Info("file transfered successfully to {0}", tmpname)
            _Log.Debug("Copying File {0}", FileName)
            Dim tmp As New FileInfo(tmpname.FullName)
            Dim local As New FileInfo(ExpandFileNameToLoacalFileName(FileName))
            If Not local.Directory.Exists Then local.Directory.Create()
            tmp.CopyTo(local.FullName, True)
            ' Taking the server's write time makes the local time equal to that server's in the
            ' next round, so the file is not fetched again.
            local.LastWriteTimeUtc = back.LastWriteDateUTC
            _Log.Debug("file '{0}' successfully updated", FileName)

            RaiseEvent LocalFileActualized(Me, New LocalFileActualizedEventArgs() With {.FileName = FileName, .HostName = Server.NodeInfo})
            ' The downloaded temporary copy is kept for one day, then deleted by
            ' DeleteObsoleteBackupPackages.
            _BackupPackages.Add(New FileBackupPackage() With {.CreationDate = Now, .FileName = tmpname})


        Catch e As ThreadAbortException
            Throw
        Catch e As Exception
            _Log.Error("Failed to Actualize File {2} from server {0} with error {1}", Server.NodeInfo.HostName, e, FileName)
            ' c is still Nothing when the failure came before the channel was created.
            If c IsNot Nothing Then c.Disconnect()
        End Try
    End Sub
    Private Sub LoadDirectoryFrom(Server As SyncServerChannel, Directory As String, NewestDate As DateTime)
        Dim c As FileTransferChannel = Nothing
        Try
            ' Nothing ends here. An empty array, which the server returns for a missing folder,
            ' still connects, logs success and raises the event.
            Dim back = Server.SyncServer.RequestDirectoryBackup(Directory)
            If back Is Nothing Then
                Return
            End If
            _Log.Debug("Starting to actualize file '{1}' from server '{0}'", Server.NodeInfo.HostName, Directory)
            c = New FileTransferChannel
            _Log.Debug("Connecting to File transfer Service...")
            Dim fts = c.Connect(Server.NodeInfo.HostName, Server.NodeInfo.FileTransferPort)
            ' The expanded local folder bounds every file the server lists.
            Dim localBase = ExpandFileNameToLoacalFileName(Directory)
            For Each backFile In back
                Dim tmpname As New FileInfo(SyncDirectory.FullName & "\" & backFile.BackupName)
                ' OriginalName is the server's directory name plus a relative path, e.g.
                ' "<BxProjDir>\Reports\a\b.pdf", expanded here against local folders.
                Dim local As New FileInfo(ExpandFileNameToLoacalFileName(backFile.OriginalName))
                ' Both paths come from the server. The temporary copy must stay inside
                ' SyncDirectory and the target inside the local folder; otherwise that file is
                ' skipped and the rest continue.
                If Not IsInsideDirectory(tmpname.FullName, SyncDirectory.FullName) OrElse Not IsInsideDirectory(local.FullName, localBase) Then
                    _Log.Warning("Skipping file '{0}' from server '{1}' because its path is outside of the expected directory", backFile.OriginalName, Server.NodeInfo.HostName)
                    Continue For
                End If
                If Not tmpname.Directory.Exists Then tmpname.Directory.Create()
                ' Every listed file is downloaded, even one whose local copy is already as new.
                ' The comparison below only decides whether it is copied on.
                TransferFile(fts, backFile.BackupName, tmpname.FullName)
                _Log.Debug("file transfered successfully to {0}", tmpname)
                ' Each temporary file is registered on its own, so each expires separately.
                _BackupPackages.Add(New FileBackupPackage() With {.CreationDate = Now, .FileName = tmpname})

                ' Example: local 09:00 and backup 10:00 copies; local 11:00 keeps the local file.
                ' Local files the server does not list are left alone.
                If Not local.Exists OrElse local.LastWriteTimeUtc < backFile.LastWriteDateUTC Then
                    _Log.Debug("Copying File {0}", Directory)
                    If Not local.Directory.Exists Then
                        _Log.Debug("Creating new directory {0}", local.Directory.FullName)
                        local.Directory.Create()
                    End If
                    tmpname.CopyTo(local.FullName, True)
                    local.LastWriteTimeUtc = backFile.LastWriteDateUTC
                End If
            Next
            _Log.Info("Directory '{0}' successfully updated", Directory)
            c.Disconnect()

            ' One event for the whole directory, raised after all of its files.
            RaiseEvent LocalFileActualized(Me, New LocalFileActualizedEventArgs() With {.FileName = Directory, .HostName = Server.NodeInfo})
        Catch e As ThreadAbortException
            Throw
        Catch e As Exception
            _Log.Error("Failed to Actualize Directory {2} from server {0} with error {1}", Server.NodeInfo.HostName, e, Directory)
            If c IsNot Nothing Then c.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' The base gets exactly one trailing separator. So for "C:\Sync", "C:\SyncOther\x" fails,
    ''' "C:\Sync\a\..\..\x" fails after normalising, and "C:\Sync" itself fails. Case is ignored.
    ''' </summary>
    Private Shared Function IsInsideDirectory(fullPath As String, baseDirectory As String) As Boolean
        Dim basePath = Path.GetFullPath(baseDirectory).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Return Path.GetFullPath(fullPath).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' A name from a peer starts with a placeholder such as "&lt;VisuDir&gt;" and must resolve inside the folder that
    ''' the placeholder stands for. An absolute name, or one that climbs out with "..", does not.
    ''' </summary>
    Private Function IsInsidePlaceholderDirectory(fileName As String) As Boolean
        ' Example: "<VisuDir>\GpUsers.XML" gives "<VisuDir>". With no ">" the index is -1 and the
        ' placeholder is empty.
        Dim placeholder = fileName.Substring(0, fileName.IndexOf(">"c) + 1)
        ' An empty placeholder, or a name not starting with "<", fails the first test. Otherwise
        ' the full name and the bare placeholder are both expanded and compared.
        Return placeholder.StartsWith("<") AndAlso IsInsideDirectory(ExpandFileNameToLoacalFileName(fileName), ExpandFileNameToLoacalFileName(placeholder))
    End Function

    Private Sub TransferFile(srv As IFileTransferService, sourceFileName As String, destinationFilename As String)
        _Log.Debug("Beginning to transfer file '{0}' from server", sourceFileName)
        ' The first fragment comes with the start of the download. Later ones are fetched by its
        ' token until MoreData is false.
        Dim frag = srv.BeginFileDownload(sourceFileName)

        Dim tmpInfo As New FileInfo(destinationFilename)
        ' Create truncates an existing file of the same name. The file is closed also when a fragment fails.
        Using fs = tmpInfo.Create()
            ' Fragments arrive as Base64 text and are decoded before writing, appended in order of
            ' arrival.
            Dim c = Convert.FromBase64String(frag.DataBase64)
            fs.Write(c, frag.FragmentOffset, c.Length)

            ' Counts decoded bytes, not Base64 characters.
            _BytesRecived += c.Length

            While frag.MoreData
                frag = srv.DownloadFragment(frag.token)
                c = Convert.FromBase64String(frag.DataBase64)
                fs.Write(c, 0, c.Length)

                _BytesRecived += c.Length
            End While


        End Using

        _Log.Debug("Transfer finished for file '{0}' from server and saved as '{1}'", sourceFileName, destinationFilename)
    End Sub


#End Region
    ''' <summary>
    ''' Root both for backups made for peers and for downloaded temporary copies. Both sides join
    ''' BackupName to it.
    ''' </summary>
    Property SyncDirectory As New DirectoryInfo("C:\Daten\Transfer\Data Sync")

    Private Function CreateLocalBackupNameForFile(fileName As String, fileDate As DateTime) As FileInfo
        Dim fname = fileName

        ' Example: "<VisuDir>\GpUsers.XML" becomes "VisuDir\GpUsers.XML", so each placeholder
        ' turns into a subfolder of SyncDirectory. FileTools.ApendFileNameDate then adds the write
        ' time, giving one name per version.
        fname = fname.Replace(">", "").Replace("<", "")
        Return New FileInfo(Path.Combine(SyncDirectory.FullName, FileTools.ApendFileNameDate(fname, fileDate)))
    End Function


    Private Function CreateLocalBackupNameForDirectory(directoryName As String, fileDate As DateTime) As DirectoryInfo
        Dim fname = directoryName

        fname = fname.Replace(">", "").Replace("<", "")

        'in directories the fileDate is appended to the folder not to the file. 
        'this prevents broken paths. Creating file name breaks when the filenames length gets to long
        fname &= " " & fileDate.ToString("yyyy.MM.dd HH_mm_ss")
        ' Example: "<BxProjDir>\Reports" becomes "BxProjDir\Reports " plus the timestamp.
        ' Underscores stand in for the colons Windows forbids in names.
        Return New DirectoryInfo(Path.Combine(SyncDirectory.FullName, fname))
    End Function

    ''' <summary>
    ''' This is the time FindAndSyncFile compares with each server's. The trimming below turns ticks
    ''' ending in ...567 into ...560.
    ''' </summary>
    Public Function GetLastFileChange(fileName As String) As DateTime
        Dim tmp As New FileInfo(ExpandFileNameToLoacalFileName(fileName))
        If Not tmp.Exists Then
            ' VB turns Nothing into DateTime.MinValue here, which any existing file on a peer
            ' beats.
            Return Nothing
        End If

        ' Whole microseconds: a write time that Mono sets on a copy keeps no more, while the peer's file may keep
        ' nanoseconds, which would make the peer's copy look newer in every round.
        Return tmp.LastWriteTimeUtc.AddTicks(-(tmp.LastWriteTimeUtc.Ticks Mod 10))

    End Function

    ''' <summary>
    ''' Newest write time of any file anywhere below the folder. An empty or missing folder gives
    ''' DateTime.MinValue, and a new file with an older time leaves the result unchanged.
    ''' </summary>
    Public Function GetLastDirectoryChange(directory As String) As DateTime
        Dim tmp As New DirectoryInfo(ExpandFileNameToLoacalFileName(directory))
        If Not tmp.Exists Then
            Return Nothing
        End If
        Dim maxDate As DateTime = Nothing
        For Each f In tmp.GetFiles("*.*", SearchOption.AllDirectories)
            If f.LastWriteTimeUtc > maxDate Then
                maxDate = f.LastWriteTimeUtc
            End If
        Next

        ' Whole microseconds, as in GetLastFileChange.
        Return maxDate.AddTicks(-(maxDate.Ticks Mod 10))

    End Function


    ''' <summary>
    ''' Appended to by downloads and by both Request functions, and pruned only by
    ''' DeleteObsoleteBackupPackages. A reused backup is appended again on every request, each entry
    ''' with its own CreationDate.
    ''' </summary>
    Private _BackupPackages As New List(Of FileBackupPackage)
    ''' <summary>
    ''' Entries older than this, measured from CreationDate against local Now, are deleted.
    ''' </summary>
    Private _ExpirationTime = TimeSpan.FromDays(1)


    ''' <summary>
    ''' Returns Nothing when the file is missing, the name is rejected or copying fails. Otherwise
    ''' it returns a name relative to SyncDirectory, with OriginalName set to the name as requested.
    ''' </summary>
    Public Function RequestFileBackup(fileName As String) As BackupedFileName
        Try
            If Not SyncDirectory.Exists Then
                SyncDirectory.Create()
            End If
            Dim tmp As New FileInfo(ExpandFileNameToLoacalFileName(fileName))
            'check if file exists
            If Not tmp.Exists Then
                _Log.Warning("The requested file '{0}' does not exists", fileName)
                Return Nothing
            End If
            'create a backupFileName
            Dim tmpBackupFile = CreateLocalBackupNameForFile(fileName, tmp.LastWriteTimeUtc)
            ' The name comes from the peer: as on the download side, the file must stay inside the folder of its
            ' placeholder and the copy inside SyncDirectory.
            If Not IsInsidePlaceholderDirectory(fileName) OrElse Not IsInsideDirectory(tmpBackupFile.FullName, SyncDirectory.FullName) Then
                _Log.Warning("The requested file '{0}' is outside of its folder", fileName)
                Return Nothing
            End If
            'check if file allready exists
            If Not tmpBackupFile.Exists Then
                ' The backup name carries the source's write time, so an unchanged file maps to an
                ' existing backup, which is reused instead of copied again.
                If Not tmpBackupFile.Exists Then
                    tmpBackupFile.Directory.Create()
                End If
                tmp.CopyTo(tmpBackupFile.FullName, True)
                ' The backup keeps the source's write time rather than the time of copying.
                tmpBackupFile.LastWriteTimeUtc = tmp.LastWriteTimeUtc

            End If
            ' The path below SyncDirectory, which the downloader appends to its own SyncDirectory.
            Dim b = BackupedFileName.FromFileInfoRelativeTo(tmpBackupFile, SyncDirectory)
            b.OriginalName = fileName
            _BackupPackages.Add(New FileBackupPackage() With {.CreationDate = Now, .FileName = tmpBackupFile})
            Return b
        Catch e As Exception
            _Log.Error("Failed to create backup for file {1} {0}", e, fileName)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' A missing folder gives an empty array, while a rejected name or an error gives Nothing. The
    ''' downloader treats only Nothing as a refusal.
    ''' </summary>
    Public Function RequestDirectoryBackup(directory As String) As BackupedFileName()
        Try
            If Not SyncDirectory.Exists Then
                SyncDirectory.Create()
            End If

            Dim tmpDir As New DirectoryInfo(ExpandFileNameToLoacalFileName(directory))
            Dim lBack As New List(Of BackupedFileName)
            'check if dir exists
            If Not tmpDir.Exists Then
                _Log.Warning("The requested Directory '{0}' does not exists", directory)
                Return lBack.ToArray
            End If

            ' The newest write time names the backup. Any change in the tree creates a new backup
            ' folder, and an unchanged tree reuses the existing one.
            Dim lastdate = GetLastDirectoryChange(directory)
            'create a backupDirectoryName
            Dim tmpBackupDir = CreateLocalBackupNameForDirectory(directory, lastdate)
            ' Checked as in RequestFileBackup.
            If Not IsInsidePlaceholderDirectory(directory) OrElse Not IsInsideDirectory(tmpBackupDir.FullName, SyncDirectory.FullName) Then
                _Log.Warning("The requested Directory '{0}' is outside of its folder", directory)
                Return Nothing
            End If
            'check if file allready exists
            If Not tmpBackupDir.Exists Then
                tmpBackupDir.Create()
                ' Subfolders are rebuilt by swapping the source prefix for the backup path, e.g.
                ' "...\Reports\a" becomes "...\Reports <stamp>\a". Empty subfolders are mirrored
                ' too.
                For Each d In tmpDir.GetDirectories("*", SearchOption.AllDirectories)
                    Dim dTarget As New DirectoryInfo(d.FullName.Replace(tmpDir.FullName, tmpBackupDir.FullName))
                    dTarget.Create()
                Next
                For Each f In tmpDir.GetFiles("*.*", SearchOption.AllDirectories)
                    Dim fTarget As New FileInfo(f.FullName.Replace(tmpDir.FullName, tmpBackupDir.FullName))
                    ' No overwrite is needed, because the backup folder was just created.
                    f.CopyTo(fTarget.FullName)
                    fTarget.LastWriteTimeUtc = f.LastWriteTimeUtc
                Next

            End If
            ' Lists the backup folder, whether it was reused or just filled.
            For Each f In tmpBackupDir.GetFiles("*.*", SearchOption.AllDirectories)


                Dim bf = BackupedFileName.FromFileInfoRelativeTo(f, SyncDirectory)
                ' Example: backup file "...\BxProjDir\Reports <stamp>\a\b.pdf" gives
                ' "<BxProjDir>\Reports\a\b.pdf", the name the downloader expands locally.
                bf.OriginalName = directory & f.FullName.Remove(0, tmpBackupDir.FullName.Length)
                ' Path of the backup folder below SyncDirectory. The +1 drops the separator after
                ' SyncDirectory.
                bf.BaseDirectory = tmpBackupDir.FullName.Remove(0, SyncDirectory.FullName.Length + 1)
                lBack.Add(bf)
            Next

            ' Registered once as a directory, so expiry removes the whole tree.
            _BackupPackages.Add(New FileBackupPackage() With {.CreationDate = Now, .DirectoryName = tmpBackupDir})
            Return lBack.ToArray
        Catch e As Exception
            _Log.Error("Failed to create backup for file {1} {0}", e, directory)
            Return Nothing
        End Try
    End Function
    Private Sub DeleteObsoleteBackupPackages()
        Try
            'nothing to delete if the sync dir does not exist
            If Not SyncDirectory.Exists Then
                Return
            End If
            Dim lDelete As New List(Of FileBackupPackage)
            'delete logically- remove all packages out of memory that are outdated
            For Each p In _BackupPackages
                If Now.Subtract(p.CreationDate) > _ExpirationTime Then
                    'delete files
                    If p.FileName IsNot Nothing Then
                        If p.FileName.Exists Then
                            p.FileName.Delete()
                        End If
                    ElseIf p.DirectoryName IsNot Nothing Then
                        ' A directory package is removed with all its contents.
                        ClearDirectory(p.DirectoryName)
                    End If
                    lDelete.Add(p)
                End If
            Next

            ' delete them from Memory
            For Each d In lDelete
                ' Removal happens after the loop, because a List cannot change during For Each.
                _BackupPackages.Remove(d)
            Next

            ' Any subfolder of SyncDirectory with no file anywhere below it is removed. This
            ' clears placeholder folders once their expired files are gone.
            For Each d In SyncDirectory.GetDirectories
                Dim c = d.GetFiles("*.*", SearchOption.AllDirectories)
                If c.Length = 0 Then
                    d.Delete(True)
                End If
            Next
        Catch e As Exception
            ' Any error ends the pass. Entries not yet removed stay in the list and are tried
            ' again next round, where files already deleted are skipped by the Exists checks.
            _Log.Error("Failed to delete an Backup package")
        End Try
    End Sub

    Private Sub ClearDirectory(dir As DirectoryInfo)
        Try

            If Not dir.Exists Then
                Return
            End If
            ' Deletes files first, then the top-level subfolders with their contents, then the
            ' folder itself. Errors are logged, not thrown, so the package still leaves the list.
            For Each f In dir.GetFiles("*.*", SearchOption.AllDirectories) : f.Delete() : Next
            For Each d In dir.GetDirectories("*", SearchOption.TopDirectoryOnly) : d.Delete(True) : Next
            dir.Delete(True)
        Catch e As Exception
            _Log.Error("Failed to clear Directory of directory '{0}' with error {1}", dir.FullName, e)
        End Try
    End Sub


End Class
