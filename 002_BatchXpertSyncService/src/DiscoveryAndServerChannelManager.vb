Imports System.ServiceModel.Discovery
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Net.NetworkInformation
Imports System.Threading
Imports SeldaRio.RemoteControlTypes
Imports SeldaRio.Logging

Public Class DiscoveryAndServerChannelManager

    ''' <summary>
    ''' Shared by all instances and keyed by URI text. It holds the first failure message for each
    ''' URI, so a failure that repeats on every 10-second pass is logged once, until
    ''' LogConnectionSuccessful removes the entry.
    ''' </summary>
    Private Shared LoggedErrors As Dictionary(Of String, String) = New Dictionary(Of String, String)

    ''' <summary>
    ''' Accepted server channels, keyed by the URI they were reached at. The dictionary is also the
    ''' lock object for every read and write, because the discovery thread adds entries while the
    ''' channel Faulted and Closed handlers remove them.
    ''' </summary>
    Private _Servers As New Dictionary(Of Uri, SyncServerChannel)
    Private _SyncService As SyncService
    Private _Log As New Logger(Me.GetType.Name)
    Private _AllowUnconfiguredServers As Boolean = True

    Private _DiscoveryThread As Thread
    Private _Discovery As New SyncServerDiscoverer
    ''' <summary>
    ''' Starts signalled, so the first Start does not block. The discovery thread resets it on entry
    ''' and sets it when its loop ends, and Start and Close wait for that.
    ''' </summary>
    Private _DiscoveryShutDownWaitHandle As New EventWaitHandle(True, EventResetMode.ManualReset)
    ''' <summary>
    ''' Each Start replaces this with a new source, and Close cancels the current one.
    ''' </summary>
    Private _DiscoveryCTs As CancellationTokenSource = New CancellationTokenSource

    Event ServerRejected As EventHandler(Of ServerRejectedEventArgs)
    ''' <summary>
    ''' Returns a list copied under the lock, so callers can iterate it while channels are added or
    ''' removed.
    ''' </summary>
    Public ReadOnly Property Servers() As IEnumerable(Of SyncServerChannel)
        Get
            SyncLock _Servers
                Return _Servers.Values.ToList
            End SyncLock
        End Get
    End Property

    Sub New(ByVal SyncService As SyncService)
        Me._SyncService = SyncService
    End Sub

    Public Sub Start()
        ' Blocks until any earlier discovery thread has left its loop.
        Me._DiscoveryShutDownWaitHandle.WaitOne()
        Me._DiscoveryThread = New Thread(Sub(ct As CancellationToken) DetectAndConnectServers(ct))
        Me._DiscoveryCTs = New CancellationTokenSource
        Me._DiscoveryThread.Start(Me._DiscoveryCTs.Token)
    End Sub

    Public Sub Close()
        ' Cancelling also wakes the 10-second pause in the loop, so Close waits only for the step
        ' in progress.
        Me._DiscoveryCTs.Cancel()
        Me._DiscoveryShutDownWaitHandle.WaitOne()
        Me._DiscoveryThread = Nothing
    End Sub

    Private Sub DetectAndConnectServers(ct As CancellationToken)
        ' Reset on the worker thread itself, so Close and any later Start wait until this loop
        ' exits.
        Me._DiscoveryShutDownWaitHandle.Reset()
        _Log.Info("Started Detecting Clients...")

        ' Service state and cancellation are checked again between steps, so shutdown is seen
        ' between the slower network calls.
        Do While Me._SyncService.StartingUp Or Me._SyncService.Running

            Try
                If Me._SyncService.ShuttingDown Then
                    Exit Do
                End If

                If ct.IsCancellationRequested Then Exit Do

                If Not Me._SyncService.Running AndAlso Not Me._SyncService.StartingUp Then
                    Exit Do
                End If

                'check all connections
                CheckConnectedClients()
                If ct.IsCancellationRequested Then Exit Do

                'connect to all configured Server Nodes
                ConnectConfiguredNodes()
                If ct.IsCancellationRequested Then Exit Do

                'connect to all clients connected via Sync Service
                'this is required to allow the generic client
                'to work if it is not configured
                ConnectBasedOnConnectedClients()
                If ct.IsCancellationRequested Then Exit Do

                'run discovery to see if other unconfigured servers are present
                DiscoverNewServers()
                If ct.IsCancellationRequested Then Exit Do

                'wait for 10 seconds for repeat
                ct.WaitHandle.WaitOne(TimeSpan.FromSeconds(10))

            Catch ex As Exception
                'This should Never happen
                _Log.Critical("There was an Fatal error while discovering clients with error: {0}", ex)
                ' The handle is set before the restart is requested, so anything waiting on this
                ' loop is released first.
                Me._DiscoveryShutDownWaitHandle.Set()
                Me._SyncService.FailAndScheduleRestart()
                Exit Do
            End Try

        Loop

        _Log.Debug("Client detection stopped")
        ' Reached after every Exit Do, including the one in the Catch, to release waiters in Start
        ' and Close.
        Me._DiscoveryShutDownWaitHandle.Set()

    End Sub

    ''' <summary>
    ''' Called by both channel event handlers; a URI that is not in the dictionary is ignored.
    ''' </summary>
    Private Sub ServerConnectionLost(ByVal uri As Uri)
        SyncLock _Servers
            If Me._Servers.ContainsKey(uri) Then
                Me._Servers.Remove(uri)
            End If
        End SyncLock
    End Sub

    Private Sub CheckConnectedClients()
        ' Under Mono a callback made outside a running operation loses its reply to the service's dispatcher, which
        ' then drops the session; the clients' clocks are checked by their own channels instead.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Return

        ' The check only logs. A client with a differing clock, or whose callback throws, stays in
        ' the service's client list.
        For Each client As SyncServerClient In Me._SyncService.Clients
            Try
                Dim clientTime As DateTime = client.CallBack.GetSystemTime
                ' Duration makes the check two-sided: with a 5-second maximum, a client 8 seconds
                ' ahead or behind is reported, and one 3 seconds off is not.
                If (clientTime.Subtract(Now).Duration() > CType(Me._SyncService.MaxSystemTimeDifference, TimeSpan)) Then
                    _Log.Warning("Client has different system time. Local time was {0} and client time was {1}", Now, clientTime)
                End If
            Catch ex As Exception
                If client.ClientNodeInfo IsNot Nothing Then
                    _Log.Warning("Lost connection to client {0}", client.ClientNodeInfo.HostName)
                Else
                    _Log.Warning("Lost connection to unknown client")
                End If
            End Try
        Next

    End Sub

    Private Sub ConnectConfiguredNodes()
        Try
            ' A station counts as connected when the URI built from either its name or its address
            ' is already in _Servers; otherwise a connection is tried by name only. Any exception,
            ' including the ApplicationException from LoadConfiguredStations, skips the remaining
            ' stations for this pass and is logged only at Debug level.
            For Each Station In LoadConfiguredStations.Rows()
                'try to reach the configured station
                If IsServerConnected(Station("STATION_NAME").ToString.ToLower, Station("STATION_ADRESS").ToString.ToLower) Then
                    Continue For
                End If
                TryConnectServerFromName(Station("STATION_NAME"))
            Next
        Catch ex As Exception
            'this is for database connection errors
            _Log.Debug("Failed to load Configured stations. The database is not available, probably because it is being restored or project is shut down")
            _Log.Debug("the error was {0}", ex)
        End Try
    End Sub

    Private Sub ConnectBasedOnConnectedClients()
        'Connect to all clients wich connect via Sync Serivce.
        'This allows for the generic client to find servers wich are
        'not configured and should not be configured at this point.

        For Each client As SyncServerClient In Me._SyncService.Clients
            Try
                ' A client without ClientNodeInfo fails here with a null reference, which the
                ' handler reports as an unknown client.
                TryConnectServerFromName(client.ClientNodeInfo.HostName)
            Catch ex As Exception
                'Connection error logs error internaly
                If client.ClientNodeInfo IsNot Nothing Then
                    _Log.Warning("Lost connection to client {0}", client.ClientNodeInfo.HostName)
                Else
                    _Log.Warning("Lost connection to unknown client")
                End If
            End Try
        Next

    End Sub

    Private Sub DiscoverNewServers()
        If Me.AllowUnconfiguredServers Then
            ' Each URI found goes to TryConnectServerFromUri, which skips this node, URIs already
            ' known and servers of another project.
            _Discovery.Find()
            Dim foundUris = _Discovery.FoundURIs
            For Each Uri As Uri In foundUris
                'Connection error logs error internaly
                TryConnectServerFromUri(Uri)
            Next
        End If
    End Sub

    Private Sub TryConnectServerFromName(ByVal ServerName As String)
        ' The connected check comes before the ping, so established servers are not pinged on
        ' every pass.
        If IsServerConnected(ServerName) Then
            Return
        End If

        Dim p As New Ping
        Dim Uri = GetUriFromServerName(ServerName)

        Try
            ' Uses a two-second ping timeout. Only a successful reply leads to a connection
            ' attempt, and any failure is logged once per URI.
            Dim pr = p.Send(Uri.Host, TimeSpan.FromSeconds(2).TotalMilliseconds)
            If (pr.Status = System.Net.NetworkInformation.IPStatus.Success) Then
                TryConnectServerFromUri(Uri)
                Return
            Else
                LogErrorOnce(Uri, String.Format("Failed to reach configured server '{0}' with URI '{1}' with error '{2}'", ServerName, Uri.ToString, pr.Status.ToString))
            End If
        Catch ex As Exception
            LogErrorOnce(Uri, String.Format("Failed to reach configured server '{0}' with URI '{1}' with error '{2}'", ServerName, Uri.ToString, ex.Message))
        Finally
            p.Dispose()
        End Try
    End Sub

    Private Sub TryConnectServerFromUri(ByVal uri As Uri)
        'Skip self
        If isLoopBack(uri) Then
            Return
        End If

        Dim channel As SyncServerChannel = Nothing
        Try
            'Connection tests
            SyncLock _Servers
                ' A URI already known is left alone. The lock is released before connecting, so
                ' the network calls below do not hold up readers of Servers.
                If _Servers.ContainsKey(uri) Then
                    Return
                End If
            End SyncLock
            channel = New SyncServerChannel
            channel.Connect(uri)
            channel.MaxSystemTimeDifference = Me._SyncService.MaxSystemTimeDifference

            ' Checks run in this order: project ID, then clock difference, then SQL Server major
            ' version. Every rejection disconnects the channel, but only the last two raise
            ' ServerRejected.
            If Me._SyncService.ProjectID <> channel.SyncServer.GetProjectID() Then
                _Log.Info(
                    "Found host with different Project ID, closing connection. URI was '{0}'; Local Project ID was '{1}' and Remote ID was '{2}'",
                    uri.ToString, Me._SyncService.ProjectID, channel.SyncServer.GetProjectID())
                channel.Disconnect()
                Return
            End If

            'get remote server info
            Dim NodeInfo = channel.SyncServer.GetInfo
            Dim serverTime = channel.SyncServer.GetSystemTime
            ' Example: with a 5-second maximum, a server reading 12:00:07 while local time is
            ' 12:00:00 differs by 7 seconds and is rejected.
            If TimeSpan.FromSeconds(Math.Abs(Now.Subtract(serverTime).TotalSeconds)) > CType(Me._SyncService.MaxSystemTimeDifference, TimeSpan) Then
                channel.Disconnect()
                _Log.Warning("Found Node with different System time. The nodes System time was {1}. URI was '{0}'", NodeInfo.HostName, serverTime)
                RaiseEvent ServerRejected(Me, New ServerRejectedEventArgs With {.HostName = NodeInfo.HostName, .RejectionReason = ServerRejectedEventArgs.EnumRejectionReason.SystemTimeMismatch})
                Return

            ElseIf New Version(Me._SyncService.NodeInfo.SqlServerVersion).Major <> New Version(NodeInfo.SqlServerVersion).Major Then
                _Log.Warning(
                    "Found host with different Installed SQL server versions. The sync Process could not restore the database. closing connection. URI was '{0}'; Local Project ID was '{1}' and Remote ID was '{2}'",
                    NodeInfo.HostName, Me._SyncService.ProjectID, channel.SyncServer.GetProjectID())
                channel.Disconnect()
                RaiseEvent ServerRejected(Me, New ServerRejectedEventArgs With {.HostName = NodeInfo.HostName, .RejectionReason = ServerRejectedEventArgs.EnumRejectionReason.SqlServerVersionMismatch})
                Return
            End If

            SyncLock _Servers
                ' A channel is stored only after every check has passed, so _Servers holds
                ' accepted servers only.
                Me._Servers.Add(uri, channel)
            End SyncLock

            ' Faulted and Closed remove the entry again. The channel's own ServerRejected is
            ' passed on with the channel as sender.
            AddHandler channel.Faulted, AddressOf ConnectionFaulted
            AddHandler channel.Closed, AddressOf ConnectionClosed
            AddHandler channel.ServerRejected, Sub(sender, e) RaiseEvent ServerRejected(sender, e)

            _Log.Info("Found new server with URI: {0}", uri.Host)
            ' Clears any suppressed error for this URI, so a later failure is logged again.
            LogConnectionSuccessful(uri)

            LogServerList()

        Catch ex As Exception
            ' A channel that was already stored is kept even if a later step threw. Only an
            ' unstored channel is torn down, and errors from that disconnect are ignored.
            If channel IsNot Nothing AndAlso Not IsServerConnected(uri) Then
                Try
                    channel.Disconnect()
                Catch
                End Try
            End If
            LogErrorOnce(uri, String.Format("Failed to connect to server '{0}' with error: {1}", uri.Host, ex.Message))
        End Try
    End Sub

    Private Function isLoopBack(ByVal uri As Uri) As Boolean
        ' A node on another port of this machine is a peer, not this node.
        If uri.Scheme = Uri.UriSchemeNetTcp AndAlso uri.Port <> Me._SyncService.SyncServerHost.Settings.ServerPort Then Return False

        If uri.Host.ToLower = Environment.MachineName.ToLower Then
            Return True
        End If

        ' Any named-pipe URI counts as self.
        If uri.Scheme.ToLower = "net.pipe" Then
            Return True
        End If

        For Each networkInterface As NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
            ' Mono reports the loopback interface as Unknown, not Up.
            If networkInterface.OperationalStatus <> OperationalStatus.Down Then
                For Each address As UnicastIPAddressInformation In networkInterface.GetIPProperties.UnicastAddresses
                    If address.Address.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then
                        Continue For
                    End If
                    If uri.Host.ToLower = address.Address.ToString.ToLower Then
                        Return True
                    End If
                Next
            End If
        Next
        Return False
    End Function

    Private Sub ConnectionFaulted(ByVal sender As Object, ByVal e As EventArgs)
        Dim channel As SyncServerChannel = CType(sender, SyncServerChannel)
        ' The entry is found by rebuilding the URI from the channel's endpoint address, so removal
        ' depends on that URI equalling the key used when the channel was added.
        Dim uri As Uri = New Uri(channel.Settings.EndpointAddress)
        ServerConnectionLost(uri)
        _Log.Info("connection faulted for server {0}", uri.Host)
        LogServerList()
    End Sub

    Private Sub ConnectionClosed(ByVal sender As Object, ByVal e As EventArgs)
        Dim channel As SyncServerChannel = CType(sender, SyncServerChannel)
        Dim uri As Uri = New Uri(channel.Settings.EndpointAddress)
        ServerConnectionLost(uri)
        _Log.Info("connection closed gracefully for server {0}", uri.Host)
        LogServerList()
    End Sub

    Private Function GetUriFromServerName(ByVal stationName As String) As Uri
        ' Names are lowercased, so one station written in different case maps to a single
        ' dictionary key.
        Dim ServerUriScheme = "net.tcp://{0}:{1}/BatchXpert/SyncService"
        ' A station given as "name:port" is a node on that port.
        If stationName.Contains(":") Then Return New Uri(String.Format("net.tcp://{0}/BatchXpert/SyncService", stationName.ToLower))
        Return New Uri(String.Format(ServerUriScheme, stationName.ToLower, Me._SyncService.SyncServerHost.Settings.ServerPort))
    End Function

    Private Function IsServerConnected(ByVal ServerUri As Uri) As Boolean
        SyncLock _Servers
            Return _Servers.ContainsKey(ServerUri)
        End SyncLock
    End Function

    Private Function IsServerConnected(ByVal ServerName As String) As Boolean
        SyncLock _Servers
            Dim ServerUri = GetUriFromServerName(ServerName)
            Return _Servers.ContainsKey(ServerUri)
        End SyncLock
    End Function

    ''' <summary>
    ''' The address goes through the same name-to-URI mapping, so a station is found whether it was
    ''' connected under its name or its address.
    ''' </summary>
    Private Function IsServerConnected(ByVal ServerName As String, ServerAddress As String) As Boolean
        SyncLock _Servers
            Dim ServerUri = GetUriFromServerName(ServerName)
            If _Servers.ContainsKey(ServerUri) Then
                Return True
            End If
            ServerUri = GetUriFromServerName(ServerAddress)
            If _Servers.ContainsKey(ServerUri) Then
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Private Function LoadConfiguredStations() As DataTable
        Dim conn = New SqlConnection(Me._SyncService.BatchConfig)
        Try
            Dim LoadStationsQuery As String = "SELECT [ID],[STATION_MASTER_NO],[STATION_NAME],[STATION_ADRESS] FROM [BC_STATIONS]"
            Dim LoadStationsCommand = New SqlCommand(LoadStationsQuery, conn)

            conn.Open()
            Dim LoadStationsDataTable As New DataTable
            Dim LoadStationsDataAdapter As New SqlDataAdapter(LoadStationsCommand)
            LoadStationsDataAdapter.Fill(LoadStationsDataTable)
            Return LoadStationsDataTable
        Catch ex As SqlException
            ' These two SQL error class and number pairs are rethrown as an ApplicationException
            ' with a readable message. Every other error propagates unchanged to
            ' ConnectConfiguredNodes, which logs it, and Finally closes the connection on every
            ' path.
            If ex.Class = 11 And ex.Number = 4060 Then
                Throw New ApplicationException("Project database was not found. No project started")
            ElseIf ex.Class = 20 And ex.Number = 233 Then
                Throw New ApplicationException("Project database was not found. No project started, or SQL-Server is not Running")
            Else
                Throw
            End If
        Catch ex As Exception
            Throw
        Finally
            conn.Close()
        End Try
    End Function

    Private Sub LogErrorOnce(ByVal Uri As Uri, ByVal Message As String)
        Dim UriString As String = Uri.ToString
        ' Later messages for the same URI are dropped, even if their text differs, until
        ' LogConnectionSuccessful removes the entry.
        If Not LoggedErrors.ContainsKey(UriString) Then
            _Log.Error(Message)
            LoggedErrors.Add(UriString, Message)
        End If
    End Sub

    Private Sub LogConnectionSuccessful(ByVal Uri As Uri)
        _Log.Debug("connected to server '{0}' with URI '{1}' ", Uri.Host, Uri.ToString)
        If LoggedErrors.ContainsKey(Uri.ToString) Then
            LoggedErrors.Remove(Uri.ToString)
        End If
    End Sub

    Private Sub LogServerList()
        Dim hostList As String = ""
        ' Lists the service's Servers collection, not this class's _Servers.
        For Each Server In Me._SyncService.Servers
            hostList = hostList + Server.NodeInfo.HostName + "; "
        Next
        _Log.Debug("all currently connected servers are: {0}", hostList.TrimEnd(";"c))
    End Sub

    ''' <summary>
    ''' Defaults to True. DiscoverNewServers reads it on each pass, so a change takes effect at the
    ''' next discovery round.
    ''' </summary>
    Public Property AllowUnconfiguredServers As Boolean
        Set(ByVal value As Boolean)
            _AllowUnconfiguredServers = value
        End Set
        Get
            Return Me._AllowUnconfiguredServers
        End Get
    End Property

End Class
