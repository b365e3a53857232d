Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Windows
Imports BatchXpert_SyncService.Behavior
Imports System.Runtime.InteropServices
Imports SeldaRio.Logging

''' <summary>
''' Owns the service host for FileTransferService. Start builds a net.tcp endpoint and configures
''' per-session instances, and Close shuts it down. The Settings object is handed to every service
''' instance through the host extensions.
''' </summary>
Public Class FileTransferServiceHost

    <DllImport("kernel32.dll", EntryPoint:="AllocConsole")> _
    Private Shared Function AllocConsole() As [Boolean]
    End Function

    Public Event ClientConnected As EventHandler
    Public Event ClientDisconnected As EventHandler

    Public Const ServiceName As String = "BatchXpert/FileTransferService"

    Private _Running As Boolean = False
    Public ReadOnly Property Running As Boolean
        Get
            Return _Running
        End Get
    End Property

    Private _Settings As New FileTransferServiceSettings
    Public ReadOnly Property Settings As FileTransferServiceSettings
        Get
            Return _Settings
        End Get
    End Property

    Private _Host As ServiceHost
    Private ReadOnly Log As New Logger(Me.GetType.Name)

    Public Sub Start()
        Try
            ' Start on a running host is rejected rather than opening a second host.
            If _Running Then
                Throw New System.InvalidOperationException("Server Already Running")

            End If
            Dim baseAddresses = New Uri() {New Uri("net.tcp://" & NodeAddress.HostName & ":" & NodeAddress.FileTransferPort)}
            _Host = New ServiceHost(GetType(FileTransferService), baseAddresses)

            'Bindings und Endpoints anmelden
            Dim tcpBinding = New NetTcpBinding()
            tcpBinding.TransferMode = TransferMode.Buffered
            tcpBinding.Security.Mode = SecurityMode.None
            _Host.AddServiceEndpoint(GetType(IFileTransferService), tcpBinding, ServiceName)
            Log.Debug("TCP Endpoint Created")

            'Server Konfiguration ändern
            Dim serviceBehaviorAttribute = _Host.Description.Behaviors.Find(Of ServiceBehaviorAttribute)()
            ' Multiple concurrency lets calls within one session run in parallel.
            serviceBehaviorAttribute.ConcurrencyMode = ConcurrencyMode.Multiple
            serviceBehaviorAttribute.AutomaticSessionShutdown = True
            serviceBehaviorAttribute.IncludeExceptionDetailInFaults = True
            ' PerSession gives each client its own instance, its own per-client transfer
            ' dictionary and a Dispose call when the session ends.
            serviceBehaviorAttribute.InstanceContextMode = InstanceContextMode.PerSession

            ' The fragment must fit in one string after Base64's 4/3 growth. With the default
            ' quota of 8192, 8192 × 0.7 gives 5734 bytes, which encode to 7648 characters. This
            ' overrides the 52000 default.
            Settings.FragmentLength = CInt(tcpBinding.ReaderQuotas.MaxStringContentLength * 0.7)

            ' Must happen before Open, because each service instance looks the settings up in its
            ' constructor.
            _Host.Extensions.Add(Settings)
            _Host.Description.Behaviors.Add(New ErrorHandlerBehaviour(New ExToFaultErrorHandler))

            'Server starten
            _Host.Open()
            Log.Info("FileTransferService Started")
            ' Set only after Open succeeds, so a failed Start leaves the host marked as not
            ' running.
            _Running = True
        Catch ex As Exception
            Log.Error(ex)
            Throw
        End Try
    End Sub

    Public Sub Close()
        Try
            ' Calling Close when not running does nothing.
            If Not Running Then Return
            _Running = False
            _Host.Close()
            _Host = Nothing
            Log.Debug("FileTransferService Closed")
        Catch ex As Exception
            Log.Error(ex)
            Throw
        End Try
    End Sub

End Class
