' Base class for the tool's views. It holds the three SQL connections a view works with, sends log
' messages both to a logger and to subscribers of LogMessageEvent, and offers helpers for showing
' errors and requesting elevation. Each connection property saves the connection string at
' assignment in a shared dictionary keyed by the connection object. Its getter writes that string
' back whenever the connection reports an empty one. Every LogMessage overload writes to the
' logger first and then raises the event.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports SeldaRio.Logging
Imports SeldaRio.Forms
Imports SeldaRio.Security

Public Class ToolViewBase

    ''' <summary>
    ''' Raised after each LogMessage call, once the logger has been written, so listeners see the
    ''' same messages as the log.
    ''' </summary>
    Public Event LogMessageEvent As EventHandler(Of DBAdminToolLogEventArgs)

    ''' <summary>
    ''' Attached to the event args by the string, type-plus-string and exception overloads; set it
    ''' before logging so those messages carry the right action.
    ''' </summary>
    Private _Action As String = ""

    ' Note: name of logger must be resolvable in logging configuration, it contains the class name
    Private Log As New Logger(Me.GetType.Name)

    Private _SQLBDEConnection As SqlConnection = Nothing
    Private _SQLBatchConfigConnection As SqlConnection = Nothing
    Private _SQLMaterialConfigConnection As SqlConnection = Nothing

    'workaround to save the connectionstring of every connection that was given to this instance
    'is doesn matter if the connection has been inizialized or not
    Private _SavedConnectionStrings As New Dictionary(Of SqlConnection, String)

#Region "Public Properties"

    ''' <summary>
    ''' The tab the host shows for this view; each view returns its own.
    ''' </summary>
    Friend Overridable ReadOnly Property RibbonToolTab As RibbonTab
        Get
            Return Nothing
        End Get
    End Property


    'by overwriting it is possible to open the sql connection properly
    Overridable Property SQLBDEConnection() As SqlConnection
        Get
            ' An empty string is replaced by the one saved when this connection was assigned, so a
            ' cleared connection can be opened again; the lookup relies on the setter having
            ' stored the key.
            If _SQLBDEConnection IsNot Nothing AndAlso _SQLBDEConnection.ConnectionString = "" Then
                _SQLBDEConnection.ConnectionString = Me._SavedConnectionStrings(_SQLBDEConnection)
            End If
            Return _SQLBDEConnection
        End Get
        Set(ByVal value As SqlConnection)
            ' The old connection's entry is dropped before the new one is stored, so the
            ' dictionary holds only assigned connections.
            If Not Me._SQLBDEConnection Is Nothing Then
                Me._SavedConnectionStrings.Remove(Me._SQLBDEConnection)
            End If
            Me._SQLBDEConnection = value
            If (Not Me._SQLBDEConnection Is Nothing) Then
                ' Captures the string as it is at assignment; later changes are not recorded.
                ' Dictionary.Add throws if this object is already a key, e.g. when one
                ' SqlConnection is assigned to both this and SQLBatchConfigConnection.
                Me._SavedConnectionStrings.Add(Me._SQLBDEConnection, Me._SQLBDEConnection.ConnectionString)
            End If
        End Set
    End Property

    'by overwriting it is possible to open the sql connection properly
    Overridable Property SQLBatchConfigConnection() As SqlConnection
        Get
            ' Same restore-on-empty as SQLBDEConnection, using the batch configuration
            ' connection's saved string.
            If _SQLBatchConfigConnection IsNot Nothing AndAlso _SQLBatchConfigConnection.ConnectionString = "" Then
                _SQLBatchConfigConnection.ConnectionString = Me._SavedConnectionStrings(Me._SQLBatchConfigConnection)
            End If
            Return _SQLBatchConfigConnection
        End Get
        Set(ByVal value As SqlConnection)
            If Not Me._SQLBatchConfigConnection Is Nothing Then
                Me._SavedConnectionStrings.Remove(Me._SQLBatchConfigConnection)
            End If
            Me._SQLBatchConfigConnection = value
            If (Not Me._SQLBatchConfigConnection Is Nothing) Then
                Me._SavedConnectionStrings.Add(Me._SQLBatchConfigConnection, Me._SQLBatchConfigConnection.ConnectionString)
            End If
        End Set
    End Property

    'by overwriting it is possible to open the sql connection properly
    Overridable Property SQLMaterialConfigConnection() As SqlConnection
        Get
            ' Same restore-on-empty, using the material configuration connection's saved string.
            If _SQLMaterialConfigConnection IsNot Nothing AndAlso _SQLMaterialConfigConnection.ConnectionString = "" Then
                _SQLMaterialConfigConnection.ConnectionString = Me._SavedConnectionStrings(Me._SQLMaterialConfigConnection)
            End If
            Return _SQLMaterialConfigConnection
        End Get
        Set(ByVal value As SqlConnection)
            If Not Me._SQLMaterialConfigConnection Is Nothing Then
                Me._SavedConnectionStrings.Remove(Me._SQLMaterialConfigConnection)
            End If
            Me._SQLMaterialConfigConnection = value
            If (Not Me._SQLMaterialConfigConnection Is Nothing) Then
                Me._SavedConnectionStrings.Add(Me._SQLMaterialConfigConnection, Me._SQLMaterialConfigConnection.ConnectionString)
            End If
        End Set
    End Property

    'also allows to set the action description
    Public Property Action() As String
        Get
            Return Me._Action
        End Get
        Set(ByVal value As String)
            Me._Action = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Logs the exception as an error, which also raises LogMessageEvent, then shows its message in
    ''' a modal box, so the call returns only after the user dismisses it.
    ''' </summary>
    Protected Sub ErrorHandler(ByVal ex As Exception)
        LogMessage(ex)
        MsgBox(ex.Message)
    End Sub

    ''' <summary>
    ''' Empty hooks that a derived view can override; the base does nothing.
    ''' </summary>
    Friend Overridable Sub Activate()
    End Sub

    Friend Overridable Sub Deactivate()
    End Sub

#Region "Logging"

    Protected Sub LogMessage(ByVal logMessage As MessageLogViewEvent)
        ' Warning and Success are written at Info level, Debug and Error at their own levels; any
        ' other value is not logged, but the event is still raised.
        Select Case logMessage.EventType
            Case MessageLogViewEvent.EnumEventType.Debug
                Log.Debug(logMessage.Message)
            Case MessageLogViewEvent.EnumEventType.Error
                Log.Error(logMessage.Message)
            Case MessageLogViewEvent.EnumEventType.Success
                Log.Info(logMessage.Message)
            Case MessageLogViewEvent.EnumEventType.Info
                Log.Info(logMessage.Message)
            Case MessageLogViewEvent.EnumEventType.Warning
                Log.Info(logMessage.Message)
        End Select
        ' This overload passes the event object on without the current Action.
        RaiseEvent LogMessageEvent(Me, New DBAdminToolLogEventArgs(logMessage))
    End Sub

    Protected Sub LogMessage(ByVal message As String)
        Log.Info(message)
        ' A plain string is always reported as Info.
        RaiseEvent LogMessageEvent(Me, New DBAdminToolLogEventArgs(MessageLogViewEvent.EnumEventType.Info, message, _Action))
    End Sub

    Protected Sub LogMessage(ByVal eventType As MessageLogViewEvent.EnumEventType, ByVal message As String)
        Select Case eventType
            Case MessageLogViewEvent.EnumEventType.Debug
                Log.Debug(message)
            Case MessageLogViewEvent.EnumEventType.Error
                Log.Error(message)
            Case MessageLogViewEvent.EnumEventType.Success
                Log.Info(message)
            Case MessageLogViewEvent.EnumEventType.Info
                Log.Info(message)
            Case MessageLogViewEvent.EnumEventType.Warning
                Log.Info(message)
        End Select
        RaiseEvent LogMessageEvent(Me, New DBAdminToolLogEventArgs(eventType, message, _Action))
    End Sub

    ''' <summary>
    ''' Logs the whole exception, not just its message, and hands it to listeners with the current
    ''' Action.
    ''' </summary>
    Protected Sub LogMessage(ByVal [error] As Exception)
        Log.Error([error])
        RaiseEvent LogMessageEvent(Me, New DBAdminToolLogEventArgs([error], _Action))
    End Sub

#End Region

    Protected Sub CheckAndElevateSQLPriviledgeLevel()
        ' Elevation is requested only when the process is not already elevated.
        If Not IsElevatedSQLPriviledgeLevel() Then
            Log.Info("Elevating Privileges")
            UAC.ElevateCurrentProcess()
        End If
    End Sub

    Protected Function IsElevatedSQLPriviledgeLevel()
        Return UAC.IsElevatedProcess()
    End Function

End Class
