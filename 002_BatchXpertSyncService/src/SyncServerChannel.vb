''' <summary>
''' Opens and watches a WCF duplex client connection to a sync server. Connect builds a
''' DuplexChannelFactory whose binding follows the endpoint URI scheme, creates the ISyncServer
''' proxy and probes it with GetSystemTime and GetInfo. It then hooks the factory's Faulted and
''' Closed events and starts a periodic check timer. Each tick asks the server for its info and
''' clock: if the clock differs from the local one by more than MaxSystemTimeDifference, it raises
''' ServerRejected and disconnects, and if the call throws, it reports a fault and stops the timer.
''' Server callbacks go to one SyncServerCallbacks instance kept for the object's lifetime.
''' </summary>
Public Class SyncServerChannel

    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, so the check runs concurrently
    ''' with calls from other threads.
    ''' </summary>
    Friend WithEvents _TimerServerCheck As New Timers.Timer

    Public Event Opened As EventHandler
    Public Event Faulted As EventHandler
    Public Event Closed As EventHandler

    Public Event ServerRejected As EventHandler(Of ServerRejectedEventArgs)
    '------------------------------------------------------------------------------------------------------------------------
    Private ReadOnly Log As New SeldaRio.Logging.Logger(Me.GetType.Name)
    ''' <summary>
    ''' Passed to every factory that Connect creates, so server callbacks reach the same handler
    ''' across reconnects.
    ''' </summary>
    Private ReadOnly _CallbackHandler As New SyncServerCallbacks

    ''' <summary>
    ''' Nothing until the first Connect; State reports Closed in that case.
    ''' </summary>
    Private _Channel As ServiceModel.DuplexChannelFactory(Of ISyncServer)

    Private _Settings As New SyncServerChannelSettings
    ''' <summary>
    ''' Held as Object but read by the timer check through CType to TimeSpan, so any value assigned
    ''' must be a TimeSpan; the default is 10 seconds.
    ''' </summary>
    Private _MaxSystemTimeDifference As Object = TimeSpan.FromSeconds(10)

    Public Property Settings As SyncServerChannelSettings
        Get
            Return Me._Settings
        End Get
        Set(value As SyncServerChannelSettings)
            Me._Settings = value
        End Set
    End Property

    Public Property MaxSystemTimeDifference As Object
        Get
            Return Me._MaxSystemTimeDifference
        End Get
        Set(value As Object)
            Me._MaxSystemTimeDifference = value
        End Set
    End Property

    ''' <summary>
    ''' the Communication State of the Channel
    ''' </summary>
    Public ReadOnly Property State As ServiceModel.CommunicationState
        Get
            If _Channel Is Nothing Then
                Return ServiceModel.CommunicationState.Closed
            Else
                Return _Channel.State
            End If
        End Get
    End Property

    ''' <summary>
    ''' Information about the Connected Server
    ''' </summary>
    Public ReadOnly Property NodeInfo As SyncNodeInfo
        Get
            Return _NodeInfo
        End Get
    End Property
#Region "Private Vars"
    Private _NodeInfo As SyncNodeInfo
    Private _SyncServer As ISyncServer
#End Region
    ''' <summary>
    ''' The interface for the Connected Server or Nothing if the server is not yet connected
    ''' </summary>
    Public ReadOnly Property SyncServer As ISyncServer
        Get
            Return _SyncServer
        End Get
    End Property

    ''' <summary>
    ''' Overwrites the endpoint stored in Settings, so later parameterless Connect calls reuse this
    ''' URI.
    ''' </summary>
    Public Function Connect(ByVal uri As Uri) As ISyncServer
        _Settings.EndpointAddress = uri.ToString
        Return Connect()
    End Function

    ''' <summary>
    ''' Reuses a live connection or builds a new one; on any exception the new factory is aborted
    ''' and the original exception is rethrown to the caller.
    ''' </summary>
    Public Function Connect() As ISyncServer
        Try
            If State <> ServiceModel.CommunicationState.Closed Then
                Dim _Proxy = TryCast(_SyncServer, ServiceModel.ICommunicationObject)
                ' CommunicationState runs Created, Opening, Opened, Closing, Closed, Faulted, so
                ' "< Closing" keeps only proxies not yet shutting down; a proxy without
                ' ICommunicationObject is judged by the factory state alone.
                If State <> ServiceModel.CommunicationState.Faulted AndAlso (_Proxy Is Nothing OrElse _Proxy.State < ServiceModel.CommunicationState.Closing) Then
                    Return _SyncServer
                End If
                ' Abort rather than Close, because Close on a faulted factory throws.
                _Channel.Abort()
            End If
            ' Stopped so no tick queries _SyncServer while it is being replaced.
            Me._TimerServerCheck.Stop()

            ' An empty address falls back to the default of a fresh SyncServerChannelSettings
            ' instance.
            If _Settings.EndpointAddress = "" Then
                _Settings.EndpointAddress = New SyncServerChannelSettings().EndpointAddress
            End If
            Dim endpointUri As New Uri(_Settings.EndpointAddress)

            ' The scheme picks the binding: http and https both get WSDualHttpBinding, net.pipe
            ' gets NetNamedPipeBinding, and net.tcp gets NetTcpBinding with security off to match
            ' the host's TCP endpoint; any other scheme throws ArgumentException.
            Select Case endpointUri.Scheme
                Case Uri.UriSchemeHttp
                    _Channel = New ServiceModel.DuplexChannelFactory(Of ISyncServer)(Me._CallbackHandler, New ServiceModel.WSDualHttpBinding, New ServiceModel.EndpointAddress(_Settings.EndpointAddress))
                Case Uri.UriSchemeHttps
                    _Channel = New ServiceModel.DuplexChannelFactory(Of ISyncServer)(Me._CallbackHandler, New ServiceModel.WSDualHttpBinding, New ServiceModel.EndpointAddress(_Settings.EndpointAddress))
                Case Uri.UriSchemeNetPipe
                    _Channel = New ServiceModel.DuplexChannelFactory(Of ISyncServer)(Me._CallbackHandler, New ServiceModel.NetNamedPipeBinding(), New ServiceModel.EndpointAddress(_Settings.EndpointAddress))
                Case Uri.UriSchemeNetTcp
                    Dim _NetTcpBinding As New ServiceModel.NetTcpBinding
                    _NetTcpBinding.Security.Mode = ServiceModel.SecurityMode.None
                    _Channel = New ServiceModel.DuplexChannelFactory(Of ISyncServer)(Me._CallbackHandler, _NetTcpBinding, New ServiceModel.EndpointAddress(_Settings.EndpointAddress))
                Case Else
                    Throw New ArgumentException("Connection Type is Invalid or not Supported")
            End Select

            ' The two calls act as a handshake: the proxy opens on first use, so an unreachable
            ' server throws here before any handler is attached or Opened is raised.
            _SyncServer = _Channel.CreateChannel()
            _SyncServer.GetSystemTime()
            _NodeInfo = _SyncServer.GetInfo
            AddHandler _Channel.Faulted, AddressOf ConnectionFaulted
            AddHandler _Channel.Closed, AddressOf ConnectionClosed

            ' Read from Settings on each connect, so a changed ServerCheckIntervall takes effect
            ' at the next Connect.
            Me._TimerServerCheck.Interval = Me._Settings.ServerCheckIntervall
            Me._TimerServerCheck.Start()

            RaiseEvent Opened(Me, EventArgs.Empty)
            Log.Debug("connected to serverChannel successfully on Host '{0}' with URI '{1}' ", NodeInfo.HostName, Settings.EndpointAddress)
            Return _SyncServer

        Catch ex As Exception
            If _Channel IsNot Nothing Then
                _Channel.Abort()
            End If
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stops the check first so no tick runs against a closing channel; closing the factory raises
    ''' its Closed event, which ConnectionClosed forwards.
    ''' </summary>
    Public Sub Disconnect()
        Me._TimerServerCheck.Stop()
        _Channel.Close()

    End Sub

    Private Sub ConnectionFaulted(sender As Object, e As EventArgs)
        Log.Debug("Connection Faulted: " & NodeInfo.HostName)
        RaiseEvent Faulted(Me, e)
    End Sub

    Private Sub ConnectionClosed(sender As Object, e As EventArgs)
        Log.Debug("Connection Closed: " & NodeInfo.HostName)
        RaiseEvent Closed(Me, e)
    End Sub

    Private Sub _TimerServerCheck_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles _TimerServerCheck.Elapsed
        Try
            ' Nodeinfo kommt vom Server
            Dim _NodeInfo As SyncNodeInfo = Me.SyncServer.GetInfo
            Dim _rVal As DateTime = _SyncServer.GetSystemTime
            Dim _lLocalDateTime = DateAndTime.Now
            ' Example: local 12:00:15 minus server 12:00:00 is 15 s, above the default 10 s, so
            ' the node is rejected; the absolute value rejects a server 15 s ahead the same way.
            Dim _timeDiff = _lLocalDateTime.Subtract(_rVal)
            If TimeSpan.FromSeconds(Math.Abs(_timeDiff.TotalSeconds)) > CType(Me.MaxSystemTimeDifference, TimeSpan) Then
                Me.Log.Warning("Found Node with different System time. The nodes System time was {1}. URI was '{0}'", _NodeInfo.HostName, _rVal)
                RaiseEvent ServerRejected(Me, New ServerRejectedEventArgs With {.HostName = Me.NodeInfo.HostName, .RejectionReason = ServerRejectedEventArgs.EnumRejectionReason.SystemTimeMismatch})
                ' Closing the factory also raises Closed to subscribers after ServerRejected.
                Me.Disconnect()
            End If
        Catch ex As Exception
            ' (TimeOut) Server Disconnected
            Me.ConnectionFaulted(Me, EventArgs.Empty)
            ' With the timer stopped, later ticks cannot report the same fault again; the next
            ' Connect restarts it.
            Me._TimerServerCheck.Stop()
        End Try
    End Sub
End Class
