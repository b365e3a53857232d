' Manages the lifetime of a set of AlarmGroupStatus objects bound to a GaldaTia connection.
' StartRuntime fetches the application interface, connects, and then builds one AlarmGroupStatus
' for each AlarmGroup entry of the configuration. StopRuntime disposes those objects, empties the
' list and disconnects. The _Running flag gates both calls, so a repeated start or stop returns
' early, and Dispose routes into StopRuntime.
Imports Velvibex.GaldaTia.GpClientIntf
Imports System.Collections.ObjectModel
Imports SeldaRio.Logging

Public Class AlarmGroupRuntime
    Implements IDisposable

    Private Log As Logger = New Logger(Me.GetType.Name)
    Private _configuration As GroupAlarms
    Private _GPIntf As ApplicationIntf
    Private _AlarmGroups As List(Of AlarmGroupStatus) = New List(Of AlarmGroupStatus)

    Private _Running As Boolean

    ''' <summary>
    ''' Each call wraps the live list rather than a snapshot, so readers see the groups added at
    ''' start and an empty list after stop.
    ''' </summary>
    Public ReadOnly Property AlarmGroups As ReadOnlyCollection(Of AlarmGroupStatus)
        Get
            Return New ReadOnlyCollection(Of AlarmGroupStatus)(_AlarmGroups)
        End Get
    End Property

    Public ReadOnly Property Running As Boolean
        Get
            Return _Running
        End Get
    End Property

    Public Sub New(configuration As GroupAlarms)
        If (configuration Is Nothing) Then
            Throw New ArgumentNullException("configuration")
        Else
            _configuration = configuration
        End If
    End Sub

    ''' <summary>
    ''' Kept private so instances can only be created with a configuration.
    ''' </summary>
    Private Sub New()
        ' Bewust leeg gehouden
    End Sub

    ''' <summary>
    ''' The new configuration is stored even while running, but the early return in StartRuntime
    ''' means it is used only at the next start after a stop.
    ''' </summary>
    Public Sub StartRuntime(configuration As GroupAlarms)
        If (configuration Is Nothing) Then
            Throw New ArgumentNullException("configuration")
        Else
            _configuration = configuration
            StartRuntime()
        End If
    End Sub


    Public Sub StartRuntime()
        Dim connected As Boolean = False
        ' Startup errors are logged and not rethrown, and Running stays False, so callers must
        ' check Running to know whether startup worked.
        Try
            If Running Then
                Return
            End If
            Log.Info("Start Runtime")
            _GPIntf = GpHelper.GetAppIntf()
            ConnectGp()
            ' Records that a disconnect is owed during cleanup; if ConnectGp throws, no disconnect
            ' is attempted.
            connected = True

            SetupValueItems()

            _Running = True

            Log.Info("Runtime started")
        Catch ex As Exception
            Log.Error("Error during Startup of Runtime", ex)
            Try
                ' Disposes any groups built before the failure, so a later retry starts from an
                ' empty list.
                For Each ag In _AlarmGroups
                    ag.Dispose()
                Next
                _AlarmGroups.Clear()
                If connected Then
                    _GPIntf.DisconnectFromGp()
                End If
            Catch cleanupEx As Exception
                Log.Error("Error during cleanup after failed Startup of Runtime", cleanupEx)
            End Try
        End Try


    End Sub

    Public Sub StopRuntime()
        Try
            If Not Running Then
                Return
            End If
            Log.Info("stopping Runtime")

            For Each ag In _AlarmGroups
                ag.Dispose()
            Next
            _AlarmGroups.Clear()

            _GPIntf.DisconnectFromGp()
        Catch ex As Exception
            Log.Error(ex)
            Throw
        Finally
            ' Runs even when disposal or disconnect throws, so a failed stop still leaves the
            ' runtime marked as stopped and able to start again.
            _Running = False
        End Try

    End Sub

    Private Sub ConnectGp()

        _GPIntf.ConnectToGp(Environment.CommandLine)
        Log.Debug("Connected to GaldaTia")
    End Sub

    Private Sub SetupValueItems()
        For Each agdef In _configuration.AlarmGroup
            _AlarmGroups.Add(New AlarmGroupStatus(agdef, _GPIntf))
        Next
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                StopRuntime()
            End If
        End If
        ' Set on every call, so any later Dispose call skips StopRuntime.
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
    End Sub
#End Region

End Class
