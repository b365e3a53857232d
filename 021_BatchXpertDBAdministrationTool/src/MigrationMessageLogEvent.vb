Imports SeldaRio.Forms
Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.DataBase
Public Class DBLogEvent
    Inherits SeldaRio.Forms.MessageLogViewEvent

    ''' <summary>
    ''' Source text and the four SQL error fields; they are set only in the constructors and exposed
    ''' read-only.
    ''' </summary>
    Dim _Origen As String
    Dim _ErrorNumber As Int32
    Dim _ErrorLine As Int32
    Dim _ErrorSeverity As Int32
    Dim _ErrorState As Int32

    Public ReadOnly Property Origen() As String
        Get
            Return _Origen
        End Get
    End Property
    Public ReadOnly Property ErrorNumber() As Int32
        Get
            Return _ErrorNumber
        End Get
    End Property
    Public ReadOnly Property ErrorLine() As Int32
        Get
            Return _ErrorLine
        End Get
    End Property
    Public ReadOnly Property ErrorSeverity() As Int32
        Get
            Return _ErrorSeverity
        End Get
    End Property
    Public ReadOnly Property ErrorState() As Int32
        Get
            Return _ErrorState
        End Get
    End Property

    ''' <summary>
    ''' Full form for rows with error details. Origen must not be Nothing, because ToString is
    ''' called on it; Parse passes strings through TextOrEmpty. The four integers are shown through
    ''' implicit Int32-to-String conversion and kept typed in Tag for sorting or lookup.
    ''' </summary>
    Public Sub New(ByVal TimeStamp As DateTime, ByVal Message As String, ByVal EventType As SeldaRio.Forms.MessageLogViewEvent.EnumEventType, ByVal Origen As String, ByVal ErrorNumber As Int32, ByVal ErrorLine As Int32, ByVal ErrorSeverity As Int32, ByVal ErrorState As Int32)
        MyBase.New(Message, EventType, TimeStamp)
        Me._Origen = Origen
        Me._ErrorNumber = ErrorNumber
        Me._ErrorLine = ErrorLine
        Me._ErrorSeverity = ErrorSeverity
        Me._ErrorState = ErrorState

        ' Subitems are appended in a fixed order: Origen, ErrorNumber, ErrorLine, ErrorSeverity,
        ' ErrorState. The other constructor repeats this order so both shapes line up under the
        ' same columns.
        Dim subitem As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem
        subitem.Name = "Origen"
        subitem.Text = _Origen.ToString
        subitem.Tag = _Origen
        Me.SubItems.Add(subitem)


        subitem = New ListViewItem.ListViewSubItem
        subitem.Name = "ErrorNumber"
        subitem.Text = _ErrorNumber
        subitem.Tag = _ErrorNumber
        Me.SubItems.Add(subitem)


        subitem = New ListViewItem.ListViewSubItem
        subitem.Name = "ErrorLine"
        subitem.Text = _ErrorLine
        subitem.Tag = _ErrorLine
        Me.SubItems.Add(subitem)


        subitem = New ListViewItem.ListViewSubItem
        subitem.Name = "ErrorSeverity"
        subitem.Text = _ErrorSeverity
        subitem.Tag = _ErrorSeverity
        Me.SubItems.Add(subitem)


        subitem = New ListViewItem.ListViewSubItem
        subitem.Name = "ErrorState"
        subitem.Text = _ErrorState
        subitem.Tag = _ErrorState
        Me.SubItems.Add(subitem)
    End Sub

    ''' <summary>
    ''' Short form for rows without error details: the four error columns get empty text and a
    ''' Nothing Tag, and the backing fields stay 0.
    ''' </summary>
    Public Sub New(ByVal TimeStamp As DateTime, ByVal Message As String, ByVal EventType As SeldaRio.Forms.MessageLogViewEvent.EnumEventType, ByVal Origen As String)
        MyBase.New(Message, EventType, TimeStamp)
        Me._Origen = Origen

        Dim subitem As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem
        subitem.Name = "Origen"
        subitem.Text = _Origen.ToString
        subitem.Tag = _Origen
        Me.SubItems.Add(subitem)


        subitem = New ListViewItem.ListViewSubItem
        subitem.Name = "ErrorNumber"
        subitem.Text = ""
        subitem.Tag = Nothing
        Me.SubItems.Add(subitem)


        subitem = New ListViewItem.ListViewSubItem
        subitem.Name = "ErrorLine"
        subitem.Text = ""
        subitem.Tag = Nothing
        Me.SubItems.Add(subitem)


        subitem = New ListViewItem.ListViewSubItem
        subitem.Name = "ErrorSeverity"
        subitem.Text = ""
        subitem.Tag = Nothing
        Me.SubItems.Add(subitem)


        subitem = New ListViewItem.ListViewSubItem
        subitem.Name = "ErrorState"
        subitem.Text = ""
        subitem.Tag = Nothing
        Me.SubItems.Add(subitem)
    End Sub


    ''' <summary>
    ''' Only "ERROR" rows try the full constructor. "DEBUG" and "WARNING" map to their own types,
    ''' and any other CATEGORY value, including an unexpected one, becomes Info.
    ''' </summary>
    Public Shared Function Parse(ByVal Data As DataRow) As DBLogEvent
        Dim Event_ As DBLogEvent = Nothing
        Dim EventType As SeldaRio.Forms.MessageLogViewEvent.EnumEventType
        If Data("CATEGORY") = "ERROR" Then
            EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Error
            Try
                ' If any error column fails CInt, for example ERR_LINE holding DBNull, the cast
                ' throws and the catch builds the short form instead. The row still shows as an
                ' Error, only without numbers.
                Event_ = New DBLogEvent(CDate(Data("TIME")), TextOrEmpty(Data("MESSAGE")), EventType, TextOrEmpty(Data("ORIGEN")), CInt(Data("ERR_NUMBER")), CInt(Data("ERR_LINE")), CInt(Data("ERR_SEVERITY")), CInt(Data("ERR_STATE")))
            Catch ex As Exception
                Event_ = New DBLogEvent(CDate(Data("TIME")), TextOrEmpty(Data("MESSAGE")), EventType, TextOrEmpty(Data("ORIGEN")))
            End Try
        ElseIf Data("CATEGORY") = "DEBUG" Then
            EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Debug
            Event_ = New DBLogEvent(CDate(Data("TIME")), TextOrEmpty(Data("MESSAGE")), EventType, TextOrEmpty(Data("ORIGEN")))
        ElseIf Data("CATEGORY") = "WARNING" Then
            EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Warning
            Event_ = New DBLogEvent(CDate(Data("TIME")), TextOrEmpty(Data("MESSAGE")), EventType, TextOrEmpty(Data("ORIGEN")))
        Else
            EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Info
            Event_ = New DBLogEvent(CDate(Data("TIME")), TextOrEmpty(Data("MESSAGE")), EventType, TextOrEmpty(Data("ORIGEN")))
        End If
        Return Event_
    End Function

    ''' <summary>
    ''' Turns a database null into "" so nullable text columns never reach CStr as DBNull.
    ''' </summary>
    Private Shared Function TextOrEmpty(ByVal Value As Object) As String
        If TypeOf Value Is DBNull Then Return ""
        Return CStr(Value)
    End Function

End Class
Public Class DBLogEventProvider
    ''' <summary>
    ''' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards, so this works
    ''' whether or not BDE.SQLConnection is open. The TIME ordering carries straight into the
    ''' returned list.
    ''' </summary>
    Public Shared Function GetLogEvents(ByVal BDE As BDE) As IEnumerable(Of DBLogEvent)
        Dim list As List(Of DBLogEvent) = New List(Of DBLogEvent)

        Dim dt As DataTable = New DataTable
        Dim Command As SqlCommand = New SqlCommand("Select * from BDE_LOG Order by TIME", BDE.SQLConnection)
        Dim Adapter As New SqlDataAdapter(Command)
        Adapter.Fill(dt)

        For Each dr As DataRow In dt.Rows
            list.Add(DBLogEvent.Parse(dr))
        Next

        Return list
    End Function
    ''' <summary>
    ''' Removes every row with no filter. ExecuteNonQuery does not open the connection, so
    ''' BDE.SQLConnection must already be open.
    ''' </summary>
    Public Shared Sub ClearLogEvents(ByVal BDE As BDE)
        Dim Command As SqlCommand = New SqlCommand("Delete from BDE_LOG", BDE.SQLConnection)
        Command.ExecuteNonQuery()
    End Sub

End Class
