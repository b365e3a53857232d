''' <summary>
''' Serves one connected sync node on the host side: SyncServerHost configures one instance per
''' session. Each ISyncServer call is answered by the SyncService taken from a host extension,
''' except GetSystemTime, which returns the local clock, and the master-number queries, which return
''' 0. The constructor runs inside the first operation's context, fetches host and service from the
''' extensions and the client's callback channel and node info, and then registers itself with
''' SyncServerHost. The session channel's Closed and Faulted events unregister it again.
''' </summary>
Public Class SyncServerClient
    Implements ISyncServer

    Private ReadOnly _SyncServerHost As SyncServerHost
    Private ReadOnly _SyncService As SyncService
    Private ReadOnly Log As New SeldaRio.Logging.Logger(Me.GetType.Name)
    '------------------------------------------------------------------------------------------------------------------------
    Private _EndpointAddress As String
    Private _ClientNodeInfo As SyncNodeInfo
    '------------------------------------------------------------------------------------------------------------------------
    Private ReadOnly _CallBack As ISyncServerCallback
    Public ReadOnly Property EndpointAddress As String
        Get
            Return _EndpointAddress
        End Get
    End Property
    Public ReadOnly Property ClientNodeInfo As SyncNodeInfo
        Get
            Return _ClientNodeInfo
        End Get
    End Property

    ''' <summary>
    ''' Reports this server's own node, not the client's; the client's is ClientNodeInfo.
    ''' </summary>
    Public ReadOnly Property NodeInfo As SyncNodeInfo
        Get
            Return GetInfo()
        End Get
    End Property

    Public ReadOnly Property CallBack As ISyncServerCallback
        Get
            Return _CallBack
        End Get
    End Property

    '------------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        ' Depends on OperationContext.Current, so it only works while WCF dispatches a call; if
        ' the host lacks either extension, Find returns Nothing and the next member access throws.
        MyBase.New()
        Dim HostExt As Behavior.SyncServerHostExtension = ServiceModel.OperationContext.Current.Host.Extensions.Find(Of Behavior.SyncServerHostExtension)()
        Me._SyncServerHost = HostExt.SyncServerHost

        Dim SyncServerExt As Behavior.SyncServiceExtension = ServiceModel.OperationContext.Current.Host.Extensions.Find(Of Behavior.SyncServiceExtension)()
        Me._SyncService = SyncServerExt.SyncService

        ' Binds registration to the session's lifetime; both events lead to
        ' NotifyClientDisconnected.
        AddHandler ServiceModel.OperationContext.Current.Channel.Closed, AddressOf ConnectionClosed
        AddHandler ServiceModel.OperationContext.Current.Channel.Faulted, AddressOf ConnectionFaulted

        Me._CallBack = ServiceModel.OperationContext.Current.GetCallbackChannel(Of ISyncServerCallback)
        ' Calls back to the client during construction, so a client that does not answer GetInfo
        ' fails before it is registered.
        Me._ClientNodeInfo = Me._CallBack.GetInfo
        Me.GetClientEndpointdress()

        ' Registration comes last, so the host's Clients list only holds instances whose callback
        ' and node info are set.
        _SyncServerHost.NotifyClientConnected(Me)
        Log.Debug("Client connected: " & Me._ClientNodeInfo.HostName)
    End Sub

    Private Sub GetClientEndpointdress()
        Dim LinkProp = CType(ServiceModel.OperationContext.Current.IncomingMessageProperties(ServiceModel.Channels.RemoteEndpointMessageProperty.Name), ServiceModel.Channels.RemoteEndpointMessageProperty)
        ' Mono's net.tcp transport does not give the client's remote endpoint; the address then stays empty.
        If LinkProp Is Nothing Then Return
        Me._EndpointAddress = String.Format("net.tcp://{0}:{1}/BatchXpert/SyncService", LinkProp.Address, LinkProp.Port)
    End Sub

    Private Sub ConnectionFaulted(sender As Object, e As EventArgs)
        ' If both events fire for one session, the second Remove finds nothing and returns False,
        ' but ClientDisconnected is raised again.
        _SyncServerHost.NotifyClientDisconnected(Me)
        Log.Debug("Client faulted: " & Me._ClientNodeInfo.HostName)
    End Sub

    Private Sub ConnectionClosed(sender As Object, e As EventArgs)
        _SyncServerHost.NotifyClientDisconnected(Me)
        Log.Debug("Client closed: " & Me._ClientNodeInfo.HostName)
    End Sub

    Public Function GetInfo() As SyncNodeInfo Implements ISyncServer.GetInfo
        Return _SyncService.NodeInfo
    End Function

    Public Function GetSystemTime() As DateTime Implements ISyncServer.GetSystemTime
        ' Server-local clock; SyncServerChannel compares it with its own Now to reject nodes whose
        ' clocks drift.
        Return DateAndTime.Now
    End Function

    Public Function GetMasterNo() As Integer Implements ISyncServer.GetMasterNo
        ' Fixed 0 for both master-number queries.
        Return 0
    End Function

    Public Function GetActiveMasterNo() As Integer Implements ISyncServer.GetActiveMasterNo
        Return 0
    End Function

    Public Function GetLastDatabaseChange(dataBaseName As String) As Date Implements ISyncServer.GetLastDatabaseChange
        ' The remaining operations pass their argument straight to the one shared SyncService, so
        ' calls from all sessions reach the same instance, concurrently under
        ' ConcurrencyMode.Multiple.
        Return _SyncService.GetLastDatabaseChange(dataBaseName)
    End Function

    Public Function RequestDatabaseBackup(dataBaseName As String) As BackupedFileName Implements ISyncServer.RequestDatabaseBackup
        Return _SyncService.RequestDatabaseBackup(dataBaseName)
    End Function

    Public Function GetProjectID() As String Implements ISyncServer.GetProjectID
        Return _SyncService.ProjectID
    End Function

    Public Function GetLastFileChange(fileName As String) As Date Implements ISyncServer.GetLastFileChange
        Return _SyncService.GetLastFileChange(fileName)
    End Function

    Public Function RequestFileBackup(fileName As String) As BackupedFileName Implements ISyncServer.RequestFileBackup
        Return _SyncService.RequestFileBackup(fileName)
    End Function

    Public Function GetLastDirectoryChange(fileName As String) As Date Implements ISyncServer.GetLastDirectoryChange
        Return _SyncService.GetLastDirectoryChange(fileName)
    End Function

    ''' <summary>
    ''' Passes the argument as the directory to back up and returns an array of names rather than
    ''' one.
    ''' </summary>
    Public Function RequestDirectoryBackup(fileName As String) As BackupedFileName() Implements ISyncServer.RequestDirectoryBackup
        Return _SyncService.RequestDirectoryBackup(fileName)
    End Function


End Class
