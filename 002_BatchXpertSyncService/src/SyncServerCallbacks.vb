Imports SeldaRio.BCCommon
Imports SeldaRio.CastingHelper
Imports SeldaRio.Logging
Imports SeldaRio.RemoteControlTypes
Imports System.ServiceModel

''' <summary>
''' The callback endpoint this node offers to a sync server. Multiple concurrency lets the server's
''' callbacks run in parallel; no method here changes state.
''' </summary>
<CallbackBehavior(ConcurrencyMode:=ConcurrencyMode.Multiple),
     DebuggerStepThrough()> _
Class SyncServerCallbacks
    Implements ISyncServerCallback

    Private ReadOnly Log As SeldaRio.Logging.Logger = New Logger(Me.GetType.Name)
    ''' <summary>
    ''' Shared, so every instance returns the same default-constructed node info.
    ''' </summary>
    Private Shared NodeInfo As SyncNodeInfo = New SyncNodeInfo

    ''' <summary>
    ''' Logs the error and turns it into a FaultException that carries only its message.
    ''' </summary>
    Private Sub HandleException(ByRef Exception As Exception)
        Log.Error(Exception)
        Throw New FaultException(Exception.Message)
    End Sub

    Sub New()
    End Sub

    Public Function GetSystemTime() As Date Implements ISyncServerCallback.GetSystemTime
        ' Returns the local clock; the caller compares it against its own time.
        Return Now
    End Function

    Public Function GetInfo() As SyncNodeInfo Implements ISyncServerCallback.GetInfo
        Return NodeInfo
    End Function

    Public Function AnnounceNewMaster() As Boolean Implements ISyncServerCallback.AnnounceNewMaster
        ' Both notifications are answered False and take no action.
        Return False
    End Function

    Public Function DatabaseActualized() As Boolean Implements ISyncServerCallback.DatabaseActualized
        Return False
    End Function
End Class
