' Builds log entries for a message log view that carry an extra "Action" sub-item, and an
' EventArgs that passes one such entry. DBAdminToolLogError wraps an exception and
' DBAdminToolLogMessage wraps a typed text message. Each constructor appends a sub-item named
' "Action", and each Action property finds it again by that name. DBAdminToolLogEventArgs builds
' whichever of the two fits its constructor arguments and exposes it through the base
' MessageLogViewEvent type.
Imports SeldaRio.Forms

Public Class DBAdminToolLogError
    Inherits MessageLogViewError

#Region "Action Subitem"
    Public Property Action() As String
        Get
            ' The constructor always adds the sub-item named "Action", so this lookup by key finds
            ' it.
            Return Me.SubItems("Action").Text

        End Get
        Set(ByVal value As String)
            ' Text and Tag are set to the same value, so either one can be read back.
            Me.SubItems("Action").Text = value
            Me.SubItems("Action").Tag = value
        End Set
    End Property
#End Region

#Region "New"

    Public Sub New(ByVal [error] As System.Exception, ByVal action As String)
        MyBase.New([error])
        ' The sub-item is added after the base constructor runs, so it comes after any sub-items
        ' the base class adds.
        Dim oActionSubitem As New ListViewItem.ListViewSubItem
        oActionSubitem.Name = "Action"
        oActionSubitem.Text = action
        oActionSubitem.Tag = action
        Me.SubItems.Add(oActionSubitem)

    End Sub
#End Region
End Class
'General Log Message
Public Class DBAdminToolLogMessage
    Inherits MessageLogViewEvent
#Region " Action Subitem  "
    Public Property Action() As String
        Get
            Return Me.SubItems("Action").Text

        End Get
        Set(ByVal value As String)
            Me.SubItems("Action").Text = value
            Me.SubItems("Action").Tag = value
        End Set
    End Property

#End Region

#Region "New"

    ''' <summary>
    ''' The base constructor takes message and event type in the reverse order of this signature.
    ''' </summary>
    Public Sub New(ByVal eventType As MessageLogViewEvent.EnumEventType, ByVal message As String, ByVal action As String)
        MyBase.New(message, eventType)

        Dim oActionSubitem As New ListViewItem.ListViewSubItem
        oActionSubitem.Name = "Action"
        oActionSubitem.Text = action
        oActionSubitem.Tag = action
        Me.SubItems.Add(oActionSubitem)

    End Sub

#End Region


End Class
Public Class DBAdminToolLogEventArgs
    Inherits EventArgs
#Region "Declarations"
    ''' <summary>
    ''' Holds either log class above, typed as their common base, so a handler can pass it on
    ''' without checking which one it is.
    ''' </summary>
    Private _LogMessage As SeldaRio.Forms.MessageLogViewEvent
#End Region
#Region "Properties"

#Region "LogMessage"
    Public Property LogMessage() As SeldaRio.Forms.MessageLogViewEvent
        Get
            Return _LogMessage


        End Get
        Set(ByVal value As SeldaRio.Forms.MessageLogViewEvent)
            _LogMessage = value
        End Set
    End Property
#End Region

#End Region

#Region "New"
    Public Sub New(ByVal logMessage As SeldaRio.Forms.MessageLogViewEvent)
        _LogMessage = logMessage

    End Sub
    ''' <summary>
    ''' Builds a DBAdminToolLogMessage, so a handler gets a plain message with an action without
    ''' building one itself.
    ''' </summary>
    Public Sub New(ByVal eventType As SeldaRio.Forms.MessageLogViewEvent.EnumEventType, ByVal message As String, ByVal action As String)
        _LogMessage = New DBAdminToolLogMessage(eventType, message, action)

    End Sub
    ''' <summary>
    ''' Builds a DBAdminToolLogError from the exception, so handlers get an error entry with its
    ''' action.
    ''' </summary>
    Public Sub New(ByVal [error] As System.Exception, ByVal action As String)
        _LogMessage = New DBAdminToolLogError([error], action)

    End Sub

#End Region
End Class
