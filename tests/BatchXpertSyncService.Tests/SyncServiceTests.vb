Imports System.IO

''' <summary>
''' One test a job of the sync service, with node A in this process and nodes B (same project) and C (another
''' project) as programs; see SyncFixture.
''' </summary>
Public Class SyncServiceTests
    Implements IClassFixture(Of SyncFixture)

    Private ReadOnly F As SyncFixture

    Public Sub New(fixture As SyncFixture)
        F = fixture
    End Sub

    <Fact>
    Public Sub NodesOfOneProjectConnectEachOther()
        ' A connects to B from BC_STATIONS, and B to A (A lists B's session among its clients).
        Assert.True(SyncFixture.WaitFor(Function() F.Service.Servers.Any(Function(s) s.Settings.EndpointAddress = F.B.Uri AndAlso s.State = ServiceModel.CommunicationState.Opened) AndAlso
                                                 F.Service.Clients.Count > 0, 45), "A and B did not connect")
        Assert.Equal("P-1", F.Service.Servers.First(Function(s) s.Settings.EndpointAddress = F.B.Uri).SyncServer.GetProjectID())
    End Sub

    <Fact>
    Public Sub ChannelWithDefaultSettingsConnectsToThisNode()
        ' Connect() without an address reaches the host of this node (A).
        Dim channel As New BatchXpert_SyncService.SyncServerChannel
        Assert.Equal("P-1", channel.Connect().GetProjectID())
        channel.Disconnect()
    End Sub

    <Fact>
    Public Sub PeerOfAnotherProjectIsRejected()
        Assert.True(SyncFixture.WaitFor(Function() F.Messages.Any(Function(m) m.Contains("different Project ID") AndAlso m.Contains(F.C.Uri)), 110), "C was not rejected")
        Assert.DoesNotContain(F.Service.Servers, Function(s) s.Settings.EndpointAddress = F.C.Uri)
    End Sub

    <Fact>
    Public Sub RowAddedOnOneNodeReachesTheOtherThroughTheDatabaseSync()
        ' B's BatchConfig is the newest: A fetches B's backup through B's file transfer service and restores it.
        Assert.True(SyncFixture.WaitFor(Function() "Hectolitre".Equals(SyncFixture.Scalar(F.A, "SELECT [TEXT_1] FROM [BC_ENG_UNITS] WHERE [TEXT_0] = 'hl'")), 110), "the row did not reach A")
        Assert.Equal("BatchConfig", F.Service.DatabaseSyncStatistics.LastSyncDatabase)
    End Sub

    <Fact>
    Public Sub ReportOfOneNodeReachesTheOther()
        Dim report As String = Path.Combine(F.A.Reports, "Batch 4711.txt")
        Assert.True(SyncFixture.WaitFor(Function() File.Exists(report) AndAlso File.ReadAllText(report) = "Batch 4711 report", 75), "the report did not reach A")
        ' The copy takes the peer's write time, so that the next round finds B's folder no newer than A's.
        Dim peer = F.Service.Servers.First(Function(s) s.Settings.EndpointAddress = F.B.Uri).SyncServer.GetLastDirectoryChange("<BxProjDir>\Reports")
        Assert.True(SyncFixture.WaitFor(Function() peer = F.Service.GetLastDirectoryChange("<BxProjDir>\Reports"), 10), "B's folder stays newer than A's copy")
    End Sub

    <Fact>
    Public Sub FileTransferRefusesFilesOutsideItsFolder()
        ' A serves its sync folder only; the refusal reaches the client as a fault (not as a hang or an unreadable answer).
        Dim channel As New BatchXpert_SyncService.FileTransferChannel
        Dim service = channel.Connect("127.0.0.1", F.A.FileTransferPort)
        Dim fault = Assert.Throws(Of ServiceModel.FaultException(Of ServiceModel.ExceptionDetail))(Function() service.BeginFileDownload(Path.Combine("..", "..", "Installation", "BatchXpert.config")))
        Assert.Contains("outside of the public directory", fault.Message)
        channel.Disconnect()
    End Sub

    <Fact>
    Public Sub BackupRequestOutsideItsFolderIsRefused()
        ' A peer asks for a file or folder beside the project: nothing is copied or served.
        Assert.Null(F.Service.RequestFileBackup("<VisuDir>\..\..\Installation\BatchXpert.config"))
        Assert.Null(F.Service.RequestDirectoryBackup("<BxProjDir>\..\Installation"))
    End Sub

    <Fact>
    Public Sub TransferThatBreaksOffLeavesTheFileClosed()
        ' The peer goes away after the first fragment: the file that was begun can be opened and written again.
        Dim target As String = Path.Combine(F.A.Folder, "Tmp", "broken.bak")
        For Each field In {"BatchConfigSync", "VisuFileSync"}
            Dim manager = GetType(BatchXpert_SyncService.SyncService).GetField(field, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F.Service)
            Dim transfer = manager.GetType().GetMethod("TransferFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Assert.Throws(Of Reflection.TargetInvocationException)(Function() transfer.Invoke(manager, {New BrokenTransfer, "broken.bak", target}))
            File.Open(target, FileMode.Create, FileAccess.ReadWrite, FileShare.None).Close()
        Next
    End Sub

    ''' <summary>a peer's file transfer service that sends one fragment and then fails</summary>
    Private Class BrokenTransfer
        Implements BatchXpert_SyncService.IFileTransferService
        Public Function BeginFileDownload(name As String) As BatchXpert_SyncService.FileFragment Implements BatchXpert_SyncService.IFileTransferService.BeginFileDownload
            Return New BatchXpert_SyncService.FileFragment With {.DataBase64 = "AAAA", .MoreData = True}
        End Function
        Public Function DownloadFragment(token As Guid) As BatchXpert_SyncService.FileFragment Implements BatchXpert_SyncService.IFileTransferService.DownloadFragment
            Throw New ServiceModel.CommunicationException("the peer went away")
        End Function
        Public Function ResumeFileDownload(name As String, offset As Integer) As BatchXpert_SyncService.FileFragment Implements BatchXpert_SyncService.IFileTransferService.ResumeFileDownload
            Throw New NotSupportedException()
        End Function
        Public Function GetFileNames(folder As String) As String() Implements BatchXpert_SyncService.IFileTransferService.GetFileNames
            Throw New NotSupportedException()
        End Function
        Public Function GetDirectoryNames(folder As String) As String() Implements BatchXpert_SyncService.IFileTransferService.GetDirectoryNames
            Throw New NotSupportedException()
        End Function
    End Class

    <Fact>
    Public Sub SecondStartWithShutdownEndsTheRunningNode()
        ' A node of its own (on C's SQL Server stand-in), ended the way the launcher ends it.
        Dim d As SyncFixture.Node = F.NewNode("D", "P-2", F.C.SqlPort)
        Dim node = F.StartNode(d)
        Assert.False(node.WaitForExit(8000), "the node did not run")
        Dim second = F.StartNode(d, "-shutdown")
        Assert.True(second.WaitForExit(20000), "the second start did not hand over")
        Assert.True(node.WaitForExit(20000), "the running node did not end")
    End Sub

    <Fact>
    Public Sub UnreachablePeerOrDatabaseIsTriedAgain()
        ' A peer that is down: the failed connect leaves no open channel behind.
        Dim channel As New BatchXpert_SyncService.SyncServerChannel
        Assert.ThrowsAny(Of Exception)(Function() channel.Connect(New Uri("net.tcp://127.0.0.1:" & SyncFixture.FreePort() & "/BatchXpert/SyncService")))
        Assert.Equal(ServiceModel.CommunicationState.Closed, channel.State)

        ' A database that is down at the start: the tracker is not started, so its next check provisions it.
        Dim tracker As New BatchXpert_SyncService.DatabaseChangeTracker("Data Source=127.0.0.1," & SyncFixture.FreePort() & ";Initial Catalog=BatchConfig;User ID=sa;Password=sa;Connect Timeout=2")
        Dim failed As Boolean
        AddHandler tracker.Failed, Sub(s, e) failed = True
        tracker.Start()
        Assert.True(SyncFixture.WaitFor(Function() failed, 30), "the check did not fail")
        Assert.False(SyncFixture.WaitFor(Function() tracker.Status <> BatchXpert_SyncService.DatabaseChangeTracker.EnumStatus.Starting, 2), "the tracker was started")
        tracker.Stop()
    End Sub
End Class
