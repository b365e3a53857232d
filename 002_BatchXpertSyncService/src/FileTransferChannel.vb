Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports SeldaRio.Logging

Public Class FileTransferChannel
    Private ReadOnly Log As SeldaRio.Logging.Logger = New Logger(Me.GetType.Name)

    ''' <summary>
    ''' The factory whose State this class reports; it is replaced on each new connection.
    ''' </summary>
    Private _Channel As ChannelFactory(Of IFileTransferService)
    Private _FileTransferServer As IFileTransferService

    Public Event Opened As EventHandler
    Public Event Faulted As EventHandler
    Public Event Closed As EventHandler

    Public ReadOnly Property FileTransferService() As IFileTransferService
        Get
            Return _FileTransferServer
        End Get
    End Property

    Public ReadOnly Property State() As CommunicationState
        Get
            ' Having no factory yet counts as Closed, so the first Connect creates one.
            If _Channel Is Nothing Then Return CommunicationState.Closed
            Return _Channel.State
        End Get
    End Property

    Public Function Connect() As IFileTransferService

        ' Defaults to this machine on port 8893, the same default port as the host-name overload.
        Dim uri As New Uri("net.tcp://" & Environment.MachineName & ":8893/BatchXpert/FileTransferService")
        Return Connect(uri)

    End Function

    Public Function Connect(ByVal HostName As String, Optional ByVal Port As Integer = 8893) As IFileTransferService

        Dim uri As New Uri("net.tcp://" & HostName & ":" & Port & "/BatchXpert/FileTransferService")
        Return Connect(uri)

    End Function

    Public Function Connect(ByVal uri As Uri) As IFileTransferService

        Try
            'Connection tests
            If State <> CommunicationState.Closed AndAlso State <> CommunicationState.Faulted Then
                Return _FileTransferServer
            End If
            ' A faulted factory is aborted before it is replaced, since it cannot be reused.
            If State = CommunicationState.Faulted Then _Channel.Abort()

            ' The binding follows the scheme, and net.tcp runs with security mode None. Any other
            ' scheme throws, and the Catch logs and rethrows it.
            Select Case uri.Scheme
                Case Uri.UriSchemeHttp, Uri.UriSchemeHttps
                    _Channel = New ChannelFactory(Of IFileTransferService)(New WSDualHttpBinding(), New EndpointAddress(uri.ToString))
                Case Uri.UriSchemeNetPipe
                    _Channel = New ChannelFactory(Of IFileTransferService)(New NetNamedPipeBinding(), New EndpointAddress(uri.ToString))
                Case Uri.UriSchemeNetTcp
                    Dim netTcpBinding As New NetTcpBinding
                    netTcpBinding.Security.Mode = SecurityMode.None
                    _Channel = New ChannelFactory(Of IFileTransferService)(netTcpBinding, New EndpointAddress(uri.ToString))
                Case Else
                    Throw New ArgumentException("Connection Type is Invalid or not Supported")
            End Select
            _FileTransferServer = _Channel.CreateChannel()
            ' The factory's events are raised again with this object as sender.
            AddHandler _Channel.Faulted, AddressOf ConnectionFaulted
            AddHandler _Channel.Closed, AddressOf ConnectionClosed
            ' Raised once the proxy exists; no service call has been made yet at this point.
            RaiseEvent Opened(Me, EventArgs.Empty)
            Log.Debug("connected to server: " & uri.Host)
            Return _FileTransferServer
        Catch ex As Exception
            Log.Error("Failed to connect to server: " & uri.Host, ex)
            Throw
        End Try
    End Function

    Public Sub Disconnect()
        If _Channel Is Nothing Then Return
        ' A faulted factory is aborted, because Close would throw in that state.
        If _Channel.State = CommunicationState.Faulted Then
            _Channel.Abort()
        Else
            _Channel.Close()
        End If
    End Sub

    Private Sub ConnectionFaulted(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Faulted(Me, e)
    End Sub

    Private Sub ConnectionClosed(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Closed(Me, e)
    End Sub

End Class
