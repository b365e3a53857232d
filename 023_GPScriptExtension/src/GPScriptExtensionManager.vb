' Connects to GaldaTia and watches an Execute variable in the "$ScriptExtension" group, running
' each non-empty string written there as an expression. Each run happens on a new STA thread, and
' the variable is then cleared. A one-second timer writes a heartbeat value into the Alive
' variable. start and Close are serialized by one lock: start undoes partial setup and rethrows on
' failure, and Close reverses the setup in turn. BeforeCommandExecuted is raised on the caller's
' thread before each run; CommandExecutionFailed is raised from the worker thread when evaluation
' fails, or from the caller when the run cannot be started.
Imports System.Threading
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types
Imports SeldaRio.ExpressionEvaluation
Imports SeldaRio.Logging

Public Class GPScriptExtensionManager
    Private _Log As New Logger("BatchXpertExtensions")
    Private _GPIntf As ApplicationIntf
    Private _GroupName As String = "$ScriptExtension"
    Private _ExecVarName As String = "Execute"
    Private _AliveVarName As String = "Alive"
    Private _ExecuteValueItem As ValueItem
    Private _AliveValueItem As ValueItem
    Private _Eval As New ExpressionEvaluator()
    ''' <summary>
    ''' Fires every 1000 ms until stopped; without a SynchronizingObject, Elapsed runs on a
    ''' thread-pool thread.
    ''' </summary>
    Private _AliveTimer As New Timers.Timer(1000) With {.AutoReset = True}

    Public Event BeforeCommandExecuted As EventHandler(Of CommandExecuteArg)
    Public Event CommandExecutionFailed As EventHandler(Of CommandExecuteArg)

    Private _Running As Boolean
    Public ReadOnly Property Running As Boolean
        Get
            Return _Running
        End Get
    End Property

    Private _StartupShutdownLock As New Object

    Public Sub start()
        SyncLock _StartupShutdownLock
            ' Records whether ConnectToGp succeeded, so cleanup disconnects only an established
            ' connection.
            Dim Connected As Boolean = False
            Try
                ' A second start while running returns at once; the lock is released when leaving
                ' SyncLock.
                If Running Then Return
                ' Cleared so that the failure path removes only the items created in this attempt.
                _ExecuteValueItem = Nothing
                _AliveValueItem = Nothing
                _Log.Debug("Connecting to GaldaTia")
                _GPIntf = New ApplicationIntf()
                _GPIntf.ConnectToGp(Environment.CommandLine)
                Connected = True
                _Log.Debug("Setting up Evaluation Engine")
                _Eval.AddEnvironmentFunctions(New BatchXpertExtensions(_GPIntf))
                _Eval.AddEnvironmentFunctions(New CommonExtensions(_GPIntf))
                _Log.Debug("Connecting to Execute Variable")
                _ExecuteValueItem = GetOrCreateValueItem(_GPIntf, _GroupName, _ExecVarName)
                ' The handler is attached before the item is switched to Update mode.
                AddHandler _ExecuteValueItem.OnValue, AddressOf onExecVarValueChanged
                _ExecuteValueItem.Mode = ItemMode.Update
                _Log.Debug("Connecting to Alive Variable")
                _AliveValueItem = GetOrCreateValueItem(_GPIntf, _GroupName, _AliveVarName)
                _AliveValueItem.Mode = ItemMode.Update
                AddHandler _AliveTimer.Elapsed, AddressOf OnAliveTimerElapsed
                _AliveTimer.Start()
                _Running = True
            Catch ex As Exception
                _Log.Critical("Failed to initialize Script extension {0}", ex)
                Try
                    _AliveTimer.Stop()
                    ' RemoveHandler does nothing if the handler was never added, so this is
                    ' harmless after an early failure.
                    RemoveHandler _AliveTimer.Elapsed, AddressOf OnAliveTimerElapsed
                    If _ExecuteValueItem IsNot Nothing Then
                        RemoveHandler _ExecuteValueItem.OnValue, AddressOf onExecVarValueChanged
                        RemoveValueItem(_ExecuteValueItem)
                    End If
                    If _AliveValueItem IsNot Nothing Then RemoveValueItem(_AliveValueItem)
                Catch cleanupEx As Exception
                    _Log.Critical("Could not release Script extension items {0}", cleanupEx)
                End Try
                Try
                    If Connected Then _GPIntf.DisconnectFromGp()
                Catch cleanupEx As Exception
                    _Log.Critical("Could not disconnect from GaldaTia {0}", cleanupEx)
                End Try
                ' Rethrows the original exception after cleanup; _Running stays False, so a later
                ' start tries again from scratch.
                Throw
            End Try
        End SyncLock
    End Sub

    Public Sub Close()
        SyncLock _StartupShutdownLock
            If Not Running Then Return
            _AliveTimer.Stop()
            ' Items are taken out of Update mode before their handlers and items are removed, then
            ' the connection is closed last.
            _ExecuteValueItem.Mode = ItemMode.None
            _AliveValueItem.Mode = ItemMode.None
            RemoveHandler _ExecuteValueItem.OnValue, AddressOf onExecVarValueChanged
            RemoveHandler _AliveTimer.Elapsed, AddressOf OnAliveTimerElapsed
            RemoveValueItem(_ExecuteValueItem)
            RemoveValueItem(_AliveValueItem)
            _GPIntf.DisconnectFromGp()
            _Running = False
        End SyncLock
    End Sub

    Private Sub OnAliveTimerElapsed(sender As Object, e As EventArgs)
        Try
            ' Time since 0001-01-01 midnight plus one day: the total equals Now.Ticks / 10000 plus
            ' 86,400,000 ms.
            Dim Elapsed As TimeSpan = Now.Subtract(New DateTime(1, 1, 1, 0, 0, 0)).Add(TimeSpan.FromDays(1))
            _AliveValueItem.Value = Elapsed.TotalMilliseconds
        Catch ex As Exception
            _Log.Critical("Could not write Alive timer value{0}", ex)
        End Try
    End Sub

    Private Sub onExecVarValueChanged(sender As Object, e As EventArgs)
        Try
            Dim Value As Object = _ExecuteValueItem.Value
            ' Under late-bound comparison, Nothing also equals "", so a null value is ignored as
            ' well as the empty string RunCommand writes back.
            If Value = "" Then Return
            RunCommand(CStr(Value))
        Catch ex As Exception
            _Log.Critical("Execute Variable changed, but value could not be obtained! {0}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Also callable directly; it returns as soon as the worker thread has started, not when
    ''' evaluation ends.
    ''' </summary>
    Public Sub RunCommand(Cmd As String)
        Try
            _Log.Debug("Run command: {0}", Cmd)
            RaiseEvent BeforeCommandExecuted(Me, New CommandExecuteArg() With {.Command = Cmd})
            ' One new thread per command; the parsed result is discarded, and exceptions there are
            ' caught inside the thread.
            Dim ExecThread As New Thread(
                Sub()
                    Try
                        Dim Result As Object = _Eval.Parse(Cmd).value
                    Catch ex As Exception
                        ' Only the command text is logged here, not the exception.
                        _Log.Error("Failed to run Requested command: {0}", Cmd)
                        RaiseEvent CommandExecutionFailed(Me, New CommandExecuteArg() With {.Command = Cmd})
                    End Try
                End Sub)
            ' The apartment state has to be set before Start, otherwise SetApartmentState throws.
            ExecThread.SetApartmentState(ApartmentState.STA)
            ExecThread.Start()
            ' Cleared right after the thread starts, so a new command can be written while the
            ' previous one may still be evaluating.
            _ExecuteValueItem.Value = ""
        Catch ex As Exception
            _Log.Error("Failed to run Requested command: {0}; with error {1}", Cmd, ex)
            RaiseEvent CommandExecutionFailed(Me, New CommandExecuteArg() With {.Command = Cmd})
        End Try
    End Sub
End Class
