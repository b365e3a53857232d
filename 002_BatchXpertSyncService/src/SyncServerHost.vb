''' <summary>
''' Runs the WCF ServiceHost that exposes ISyncServer to other nodes. Start sets base addresses for
''' net.pipe on the machine name and net.tcp on the node's host name and port. It adds an unsecured
''' TCP endpoint with a discovery scope, tries a UDP discovery endpoint, and configures concurrent
''' per-session instances. Before opening, it hands itself and the SyncService to SyncServerClient
''' through host extensions. Each SyncServerClient then calls NotifyClientConnected and
''' NotifyClientDisconnected, which keep Clients current and raise the matching events, and Close
''' shuts the host and empties Clients.
''' </summary>
Public Class SyncServerHost
    Public Shared ReadOnly SyncServerName As String = "BatchXpert/SyncService"
    Public Event ClientConnected As EventHandler
    Public Event ClientDisconnected As EventHandler
    '------------------------------------------------------------------------------------------------------------------------
    Public Property Settings As New SyncServerHostSettings

    ''' <summary>
    ''' SynchronizedCollection locks each Add and Remove, since sessions connect and disconnect on
    ''' different WCF threads.
    ''' </summary>
    Public ReadOnly Clients As New SynchronizedCollection(Of SyncServerClient)
    '------------------------------------------------------------------------------------------------------------------------
    Private _Running As Boolean = False

    Public ReadOnly Property Running As Boolean
        Get
            Return _Running
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------
    Private _Host As ServiceModel.ServiceHost
    Private ReadOnly Log As New SeldaRio.Logging.Logger(Me.GetType.Name)
    '------------------------------------------------------------------------------------------------------------------------
    Public Sub Start(ByVal SyncService As SyncService)
        Try
            ' One host per instance: a second Start without Close throws, and the Catch logs that
            ' before rethrowing.
            If _Running Then Throw New InvalidOperationException("Server Already Running")

            ' Bound 1 declares two elements, indexes 0 and 1.
            Dim BaseAddresses(1) As Uri
            BaseAddresses(0) = New Uri("net.pipe://" & Environment.MachineName)
            BaseAddresses(1) = New Uri("net.tcp://" & NodeAddress.HostName & ":" & Me._Settings.ServerPort)


            ' Registers the SyncServerClient type, not an instance, so WCF constructs the
            ' instances itself.
            _Host = New ServiceModel.ServiceHost(GetType(SyncServerClient), BaseAddresses)


            ' Add application endpoint to enable service discoverability
            Dim TcpBinding As New ServiceModel.NetTcpBinding
            TcpBinding.Security.Mode = ServiceModel.SecurityMode.None
            ' Security off to match the client-side NetTcpBinding in SyncServerChannel; differing
            ' security modes would make the handshake fail.
            Dim TcpEndpoint = _Host.AddServiceEndpoint(GetType(ISyncServer), TcpBinding, SyncServerName)
            ' The scope that a search by host name (SyncServerDiscoverer.FindByHost) asks for.
            Dim TcpDiscovery As New ServiceModel.Discovery.EndpointDiscoveryBehavior
            TcpDiscovery.Scopes.Add(New Uri("net.tcp://" & NodeAddress.HostName))
            TcpEndpoint.Behaviors.Add(TcpDiscovery)
            Log.Debug("TCPEndpoint Created")

            Try
                _Host.AddServiceEndpoint(New ServiceModel.Discovery.UdpDiscoveryEndpoint())
                Log.Debug("UDPDiscovery Endpoint Created")
            Catch ex As InvalidOperationException
                ' Mono's ServiceHost takes no discovery endpoint; the node is then found through BC_STATIONS only.
                Log.Warning("UDP discovery is not available: {0}", ex.Message)
            End Try

            ' ServiceHost puts a ServiceBehaviorAttribute into the description by default, so Find
            ' returns one to edit.
            Dim serviceBehaviorAttribute As ServiceModel.ServiceBehaviorAttribute = _Host.Description.Behaviors.Find(Of ServiceModel.ServiceBehaviorAttribute)()
            ' Multiple lets calls within one session run in parallel; PerSession gives each
            ' connection its own SyncServerClient, and AutomaticSessionShutdown ends the session
            ' when the client closes its side.
            serviceBehaviorAttribute.ConcurrencyMode = ServiceModel.ConcurrencyMode.Multiple
            serviceBehaviorAttribute.AutomaticSessionShutdown = True
            serviceBehaviorAttribute.IncludeExceptionDetailInFaults = True
            serviceBehaviorAttribute.InstanceContextMode = ServiceModel.InstanceContextMode.PerSession
            ' Must be added before Open, because SyncServerClient's constructor looks both
            ' extensions up through OperationContext.
            _Host.Extensions.Add(New Behavior.SyncServerHostExtension(Me))
            _Host.Extensions.Add(New Behavior.SyncServiceExtension(SyncService))

            ' Publishes the TCP endpoint and its scope to discovery requests arriving on a
            ' discovery endpoint.
            _Host.Description.Behaviors.Add(New ServiceModel.Discovery.ServiceDiscoveryBehavior())

            Dim ehb = New Behavior.ErrorHandlerBehaviour(New Behavior.ExToFaultErrorHandler())
            _Host.Description.Behaviors.Add(ehb)

            ' The two logging inspectors are independent, and each adds its own behavior, so both
            ' can be active.
            If Settings.LogFunctionCallsToFile Then
                Dim LoggerBehavior As New [Behavior].ParameterInspectorBehavior(New [Behavior].LoggingParameterInspector())
                _Host.Description.Behaviors.Add(LoggerBehavior)
            End If
            If Settings.LogFunctionCallsToConsole Then
                Dim LoggerBehavior As New [Behavior].ParameterInspectorBehavior(New [Behavior].ConsoleLoggingParameterInspector())
                _Host.Description.Behaviors.Add(LoggerBehavior)
            End If

            _Host.Open()

            Log.Info("SyncServerHost Started")
            ' Set only after Open succeeds, so a failed Start leaves Running False and Start can
            ' be called again.
            _Running = True
        Catch ex As Exception
            Log.Error(ex)
            Throw
        End Try

    End Sub

    Public Sub Close()
        Try
            ' Close on a host that is not running does nothing.
            If Running = False Then Return
            _Running = False
            _Host.Close()
            ' Cleared directly; session Closed handlers that still call NotifyClientDisconnected
            ' then find nothing to remove.
            Me.Clients.Clear()
            _Host = Nothing
            Log.Debug("SyncServerHost Closed")
        Catch ex As Exception
            Log.Error(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Called from SyncServerClient on WCF threads, so ClientConnected and ClientDisconnected
    ''' subscribers run on those threads.
    ''' </summary>
    Friend Sub NotifyClientConnected(client As SyncServerClient)
        Clients.Add(client)
        RaiseEvent ClientConnected(Me, EventArgs.Empty)
    End Sub

    Friend Sub NotifyClientDisconnected(client As SyncServerClient)
        Clients.Remove(client)
        RaiseEvent ClientDisconnected(Me, EventArgs.Empty)
    End Sub
End Class
