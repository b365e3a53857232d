Imports System.ServiceModel
Imports System.IO
Imports System.ServiceModel.Description

''' <summary>
''' Serves files from the public directory in fragments. BeginFileDownload or ResumeFileDownload
''' opens a read stream, registers it under a new token and returns the first fragment. The client
''' then calls DownloadFragment with that token until MoreData is False, at which point the stream
''' is closed and unregistered. The service can also list file and folder names below the public
''' directory.
''' </summary>
Public Class FileTransferService
    Implements IFileTransferService
    Implements IDisposable

    ''' <summary>
    ''' One open download. The token, the creation and access times, and the calling
    ''' OperationContext are all captured when the entry is constructed, so entries must be created
    ''' inside a service call. LastAccess is what the idle cleanup compares against.
    ''' </summary>
    Private Class FileTransferEntry
        Public Token As Guid = Guid.NewGuid
        Public Stream As FileStream
        Public CreationDate As Date = Now()
        Public LastAccess As Date = Now()
        Public Client As OperationContext = OperationContext.Current
    End Class

    ''' <summary>
    ''' Shared by every service instance, so its count enforces the server-wide limit across all
    ''' clients.
    ''' </summary>
    Private Shared FileTransfersTotal As New System.Collections.Concurrent.ConcurrentDictionary(Of Guid, FileTransferEntry)
    ''' <summary>
    ''' Holds only this instance's transfers; with per-session instances this means one client
    ''' session. The same entry objects sit in both dictionaries under the same token, so every add
    ''' and remove touches both.
    ''' </summary>
    Private FileTransfersClient As New System.Collections.Concurrent.ConcurrentDictionary(Of Guid, FileTransferEntry)

    ''' <summary>
    ''' Fires every 60000 ms (one minute) on a thread-pool thread, so cleanup runs alongside service
    ''' calls; this is why the dictionaries are concurrent.
    ''' </summary>
    Private WithEvents CleanupTimer As New System.Timers.Timer With {.Interval = 60000}
    Private Settings As FileTransferServiceSettings
    Private Log As New SeldaRio.Logging.Logger("FileTransferService")
    Public Sub New()
        ' The host adds the settings to its extensions before opening, and reading
        ' OperationContext.Current here means the instance must be created by the service runtime
        ' during a call.
        Settings = OperationContext.Current.Host.Extensions.Find(Of FileTransferServiceSettings)
        CleanupTimer.Start()
    End Sub

    ''' <summary>
    ''' Runs before any stream is opened. With the defaults of 2 per client, a third concurrent
    ''' download in the same session throws.
    ''' </summary>
    Private Sub CheckFileTransferLimits()
        If FileTransfersClient.Count >= Settings.ConcurrentFileTransfersPerClient Then
            Throw New ConstraintException("reached the maximum file transfers per client")
        End If
        If FileTransfersTotal.Count >= Settings.ConcurrentFileTransfersTotal Then
            Throw New ConstraintException("reached the maximum file transfers per Server")
        End If
    End Sub

    ''' <summary>
    ''' Turns a client-supplied relative path into a full path and rejects anything that resolves
    ''' outside the public directory. With base C:\Pub, "sub\a.txt" gives C:\Pub\sub\a.txt and
    ''' passes, while "..\x" gives C:\x and throws. Appending the separator stops C:\Pub2 from
    ''' matching the C:\Pub prefix. An empty path resolves to the base itself and is accepted, and
    ''' comparisons ignore case.
    ''' </summary>
    Private Function ResolvePublicPath(ByVal RelativePath As String) As String
        Dim BaseDir As String = Path.GetFullPath(Settings.PublicDir.FullName).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Dim FullPath As String = Path.GetFullPath(Path.Combine(Settings.PublicDir.FullName, RelativePath))
        Dim TrimmedFullPath As String = FullPath.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        If Not TrimmedFullPath.Equals(BaseDir, StringComparison.OrdinalIgnoreCase) AndAlso
           Not FullPath.StartsWith(BaseDir & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException("The requested path is outside of the public directory")
        End If
        Return FullPath
    End Function

    ''' <summary>
    ''' Resolves and checks the file, then opens it read-only. The returned entry owns the open
    ''' stream, so callers must close it if they fail before registering. The exception reports the
    ''' name as the client sent it, not the resolved path.
    ''' </summary>
    Private Function CreateNewFileTransferEntry(ByVal FileName As String) As FileTransferEntry
        Dim FilePath As String = ResolvePublicPath(FileName)
        Dim FI As New FileInfo(FilePath)
        If Not FI.Exists Then
            Throw New System.IO.FileNotFoundException("File not found", FileName)
        End If

        Dim FS As New FileStream(FilePath, FileMode.Open, FileAccess.Read)

        Dim Entry = New FileTransferEntry With
            {
                      .Stream = FS
                  }
        Return Entry
    End Function

    ''' <summary>
    ''' Registers the entry in the per-client dictionary and then the shared one. If either TryAdd
    ''' fails, the catch removes the token from both, closes the stream and rethrows, so the caller
    ''' sees the failure.
    ''' </summary>
    Private Sub AddFileTransferEntry(ByVal fileTransferEntry As FileTransferEntry)
        Try
            Log.Debug($"Starting file transfer for file '{fileTransferEntry.Stream.Name}' from client '{fileTransferEntry.Client.SessionId}'")
            If Not FileTransfersClient.TryAdd(fileTransferEntry.Token, fileTransferEntry) Then
                Throw New Exception("the file transfer could not be initiated")
            End If
            If Not FileTransfersTotal.TryAdd(fileTransferEntry.Token, fileTransferEntry) Then
                Throw New Exception("the file transfer could not be initiated")
            End If
        Catch ex As Exception
            Log.[Error]($"Failed to add File transfer entry for file '{fileTransferEntry.Stream.Name}' from client '{fileTransferEntry.Client.SessionId}'")
            FileTransfersClient.TryRemove(fileTransferEntry.Token, fileTransferEntry)
            FileTransfersTotal.TryRemove(fileTransferEntry.Token, fileTransferEntry)
            fileTransferEntry.Stream.Close()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Closes the stream before unregistering, so a removed entry never holds an open file. Used
    ''' both after the last fragment and by the idle cleanup.
    ''' </summary>
    Private Sub RemoveFileTransferEntry(ByVal fileTransferEntry As FileTransferEntry)
        Log.Debug($"Closing file transfer for file '{fileTransferEntry.Stream.Name}' from client '{fileTransferEntry.Client.SessionId}'")
        fileTransferEntry.Stream.Close()
        FileTransfersClient.TryRemove(fileTransferEntry.Token, fileTransferEntry)
        FileTransfersTotal.TryRemove(fileTransferEntry.Token, fileTransferEntry)
    End Sub

    ''' <summary>
    ''' Collects the idle entries first and removes them afterwards, and only looks at this
    ''' instance's transfers. With the two-minute default, an entry last touched 150 s ago exceeds
    ''' 120 s and is closed. Because the timer fires every 60 s, an idle transfer can survive up to
    ''' about 180 s. Errors are logged rather than thrown because this runs on a timer thread.
    ''' </summary>
    Private Sub CleanupTimer_Tick(sender As Object, e As EventArgs) Handles CleanupTimer.Elapsed
        Try
            Dim AbandonedFileTransfers = New List(Of FileTransferEntry)
            For Each FileTransferEntry In FileTransfersClient.Values
                If Now().Subtract(FileTransferEntry.LastAccess).TotalSeconds > Settings.FileTransferMaxIdleTime.TotalSeconds Then
                    AbandonedFileTransfers.Add(FileTransferEntry)
                End If
            Next
            For Each abandonedFileTransfer In AbandonedFileTransfers
                Log.Warning($"Found abandoned file transfer for file '{abandonedFileTransfer.Stream.Name}' from client '{abandonedFileTransfer.Client.SessionId}'")
                RemoveFileTransferEntry(abandonedFileTransfer)
            Next
        Catch ex As Exception
            Log.Error("File entry Cleanup failed", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as BeginFileDownload, except the stream is positioned at offset before registration, so
    ''' the first fragment starts there. An offset equal to the file length yields an empty fragment
    ''' with MoreData False, and the transfer ends at once.
    ''' </summary>
    Public Function ResumeFileDownload(FileName As String, offset As Integer) As FileFragment Implements IFileTransferService.ResumeFileDownload
        Try
            CheckFileTransferLimits()
            Dim FileTransferEntry = CreateNewFileTransferEntry(FileName)
            ' A failed seek (for example a negative offset) happens before registration, so the
            ' stream is closed here so that it is not left open.
            Try
                FileTransferEntry.Stream.Seek(offset, SeekOrigin.Begin)
                AddFileTransferEntry(FileTransferEntry)
            Catch
                FileTransferEntry.Stream.Close()
                Throw
            End Try
            Return DownloadFragment(FileTransferEntry.Token)
        Catch ex As Exception
            Log.[Error]("Error while resuming file '{0}' at offset {1} with error {2}", FileName, offset, ex)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Looks the token up only in this session's dictionary, so an unknown, finished or foreign
    ''' token throws. Each call refreshes LastAccess and reads up to FragmentLength bytes from the
    ''' current position. For a 120000-byte file with 52000-byte fragments, the offsets are 0, 52000
    ''' and 104000; the third read gets 16000 bytes, MoreData becomes False, and the transfer is
    ''' removed.
    ''' </summary>
    Public Function DownloadFragment(token As Guid) As FileFragment Implements IFileTransferService.DownloadFragment
        Try
            Dim FileTransferEntry = FileTransfersClient(token)
            FileTransferEntry.LastAccess = Now()
            Dim FF As New FileFragment() With
            {
                .FragmentOffset = CInt(FileTransferEntry.Stream.Position),
                .token = token,
                .TotalLength = CInt(FileTransferEntry.Stream.Length)
            }
            ' The remaining length is computed as Long before narrowing. Position and Length are
            ' narrowed with CInt, which throws for files longer than Integer.MaxValue bytes.
            Dim l = CInt(Math.Min(CLng(Settings.FragmentLength), FileTransferEntry.Stream.Length - FileTransferEntry.Stream.Position))
            Dim data(l - 1) As Byte
            FileTransferEntry.Stream.Read(data, 0, l)
            FF.DataBase64 = Convert.ToBase64String(data)
            FF.MoreData = FileTransferEntry.Stream.Position < FileTransferEntry.Stream.Length
            ' After the last fragment the token is gone, so any further call with it fails.
            If Not FF.MoreData Then RemoveFileTransferEntry(FileTransferEntry)

            Return FF
        Catch ex As Exception
            Log.[Error]("Error while downloading fragment for token '{0}' with error {1}", token, ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' A file no larger than one fragment is fully delivered by this call, and its token is already
    ''' unregistered when it returns.
    ''' </summary>
    Public Function BeginFileDownload(ByVal FileName As String) As FileFragment Implements IFileTransferService.BeginFileDownload
        Try
            CheckFileTransferLimits()
            Dim FileTransferEntry = CreateNewFileTransferEntry(FileName)
            AddFileTransferEntry(FileTransferEntry)

            Return DownloadFragment(FileTransferEntry.Token)
        Catch ex As Exception
            Log.[Error]("Error while starting file download '{0}' with error {1}", FileName, ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns bare file names, not paths, from the top level of the resolved directory only. An
    ''' empty argument lists the public directory itself, and a missing directory throws.
    ''' </summary>
    Public Function GetFileNames(ByVal Directory As String) As String() Implements IFileTransferService.GetFileNames

        Try
            Dim Target = ResolvePublicPath(Directory)

            Dim DI As New DirectoryInfo(Target)
            Dim tmp = DI.GetFiles

            ' With no files this declares result(-1), an empty array, so the caller gets zero
            ' names rather than Nothing.
            Dim result(tmp.Length - 1) As String
            For n = 0 To tmp.Length - 1
                result(n) = tmp(n).Name
            Next

            Return result
        Catch ex As Exception
            Log.[Error]("Failed while listing files for directory '{0}' with error {1}", Directory, ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same resolution and naming rules as GetFileNames, but for the immediate subdirectories.
    ''' </summary>
    Public Function GetDirectoryNames(ByVal Directory As String) As String() Implements IFileTransferService.GetDirectoryNames
        Try
            Dim Target = ResolvePublicPath(Directory)

            Dim DI As New DirectoryInfo(Target)
            Dim tmp = DI.GetDirectories

            Dim result(tmp.Length - 1) As String
            For n = 0 To tmp.Length - 1
                result(n) = tmp(n).Name
            Next
            Return result
        Catch ex As Exception
            Log.[Error]("Failed while listing files for directory '{0}' with error {1}", Directory, ex)
            Throw ex
        End Try
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Frees this session's transfers. It first removes them from the shared dictionary so the
        ' server-wide count drops, then closes their streams and clears the local dictionary.
        ' Finally it stops the cleanup timer so no tick runs against a disposed instance.
        If Not Me.disposedValue Then
            If disposing Then
                For Each FileTransferEntry In FileTransfersClient.Values
                    FileTransfersTotal.TryRemove(FileTransferEntry.Token, FileTransferEntry)
                Next

                For Each FileTransferEntry In FileTransfersClient.Values
                    FileTransferEntry.Stream.Close()
                Next
                FileTransfersClient.Clear()
                CleanupTimer.Stop()
                CleanupTimer.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code fügt eine Public Sub Dispose hinzu, um ordnungsgemäß freigegebene Ressourcen sicherzustellen.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

End Class
