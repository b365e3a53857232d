' Wraps one audit header as a tree-node view model: it derives a display name and friendly table,
' field and operation texts from resource strings, and loads historic context in the background.
' The constructor computes Name through the overridable GetName, which also queues the load; the
' worker runs the derived LoadHistoricData, then InspectAuditDetail for each detail, then raises
' HistoricDataLoaded. A shared counter guarded by SyncObj tracks running loads across all
' instances and raises AllTreeNodesLoaded when it returns to zero, while historic queries share
' one connection.
Imports System.Resources
Imports System.Threading
Imports SeldaRio.Localization
Imports SeldaRio.Logging
Public MustInherit Class AuditViewModelBase
    Private Log As New Logger(Me.GetType().Name)
    Private Shared RM As New ResourceManager("BatchConfig_AuditViewer.TreeNodes", GetType(AuditTreeNode).Assembly)
    Protected MustOverride Sub LoadHistoricData()
    Public Enum AuditActions
        Update
        [New]
        Delete
        ''' <summary>
        ''' Insert has the same value as New, so both names compare equal and the header code "i"
        ''' yields this member.
        ''' </summary>
        Insert = [New]
    End Enum
    Public Event HistoricDataLoaded As EventHandler
    Public Shared Event AllTreeNodesLoaded As EventHandler
    Public Property Name As String

    ''' <summary>
    ''' Maps the header's operation code: "d" to Delete, "i" to New, and "u" or any other code to
    ''' Update.
    ''' </summary>
    Public ReadOnly Property AuditAction As AuditActions
        Get
            Select Case AuditHeader.Operation
                Case "d"
                    Return AuditActions.Delete
                Case "u"
                    Return AuditActions.Update
                Case "i"
                    Return AuditActions.New
                Case Else
                    Return AuditActions.Update
            End Select
        End Get
    End Property
    ReadOnly Property AuditHeader As AuditHeader
    ''' <summary>
    ''' GetName runs inside the base constructor, so an override executes before the derived
    ''' constructor body and already starts the historic load.
    ''' </summary>
    Sub New(ByVal AuditHeader As AuditHeader)
        _AuditHeader = AuditHeader
        Name = GetName()
    End Sub
    Public Overrides Function ToString() As String
        Return GetFriedndlyTableName()
    End Function
    ''' <summary>
    ''' Updates and deletes read old values and inserts read new ones; among the [TEXT_0], [TEXT_1]
    ''' and [TEXT_2] details the last one in detail order wins, and "??" stays when none is present.
    ''' </summary>
    Protected Overridable Function GetName() As String
        Dim RecipeVer As String = "??"
        If AuditAction = AuditActions.Update Then
            For Each Detail As AuditDetail In AuditHeader.AuditDetails
                If Detail.ColumnName = "[TEXT_0]" Then RecipeVer = Detail.OldValue
                If Detail.ColumnName = "[TEXT_1]" Then RecipeVer = Detail.OldValue
                If Detail.ColumnName = "[TEXT_2]" Then RecipeVer = Detail.OldValue
            Next
        ElseIf AuditAction = AuditActions.Delete Then
            For Each Detail As AuditDetail In AuditHeader.AuditDetails
                If Detail.ColumnName = "[TEXT_0]" Then RecipeVer = Detail.OldValue
                If Detail.ColumnName = "[TEXT_1]" Then RecipeVer = Detail.OldValue
                If Detail.ColumnName = "[TEXT_2]" Then RecipeVer = Detail.OldValue
            Next
        ElseIf AuditAction = AuditActions.New Then
            For Each Detail As AuditDetail In AuditHeader.AuditDetails
                If Detail.ColumnName = "[TEXT_0]" Then RecipeVer = Detail.NewValue
                If Detail.ColumnName = "[TEXT_1]" Then RecipeVer = Detail.NewValue
                If Detail.ColumnName = "[TEXT_2]" Then RecipeVer = Detail.NewValue
            Next
        End If

        BeginLoadHistoricData()

        Return RecipeVer
    End Function


    ''' <summary>
    ''' Resource keys carry a ".Text" suffix; a missing or blank entry falls back to the key itself,
    ''' which callers compare against to detect a miss.
    ''' </summary>
    Private Function GetResourceText(ByVal Key As String) As String
        Dim s = RM.GetString(Key & ".Text")
        If String.IsNullOrWhiteSpace(s) Then Return Key
        Return s
    End Function
    Public Function GetFriedndlyTableName() As String
        Return GetResourceText(AuditHeader.TableName.ToLower)
    End Function

    ''' <summary>
    ''' Tries "table.field", then "field.field", then the raw name: table "[A]" and field "[X]" look
    ''' up "[a].[x].Text", then "field.[x].Text", else return "[X]".
    ''' </summary>
    Public Function GetFriedndlyFieldName(ByVal TableName As String, ByVal FieldName As String) As String
        Dim s As String = TableName.ToLower & "." & FieldName.ToLower
        Dim t = GetResourceText(s)
        If t = s Then
            s = "field." & FieldName.ToLower
            t = GetResourceText(s)
            If t = s Then Return FieldName
            Return t
        Else
            Return t
        End If
    End Function
    Public Function GetFriendlyOperationName() As String
        Return GetResourceText("Operation." & GetAuditHeaderIconName())
    End Function
    Public Function GetAuditHeaderIconName() As String
        Select Case AuditHeader.Operation
            Case "d"
                Return "Delete"
            Case "u"
                Return "Edit"
            Case "i"
                Return "New"
            Case Else
                Return "Edit"
        End Select
    End Function
    Private Sub InspectAuditDetails()
        For Each detail In AuditHeader.AuditDetails
            InspectAuditDetail(detail)
        Next
    End Sub
    Protected Overridable Sub InspectAuditDetail(ByVal AuditDetail As AuditDetail)
    End Sub
    ''' <summary>
    ''' Non-numeric text is returned unchanged, so already resolved values pass through; numeric
    ''' text is parsed as a member of EnumType.
    ''' </summary>
    Protected Function ResolveValueAsEnumeration(ByVal EnumType As Type, ByVal Value As String) As String
        If IsNumeric(Value) = False Then Return Value
        Return CType([Enum].Parse(EnumType, Value), [Enum]).GetDisplayName
    End Function
    Private Shared SyncObj As New Object
    Private Shared LoadCount As Integer
    ReadOnly Property IsAnyTreeNodeLoading
        Get
            SyncLock SyncObj
                Return LoadCount > 0
            End SyncLock
        End Get
    End Property
    ''' <summary>
    ''' Moves the audit time one second back for deletes and one second forward otherwise, then
    ''' drops milliseconds: an audit at 10:00:05.750 gives 10:00:04.000 for a delete and
    ''' 10:00:06.000 for other operations.
    ''' </summary>
    Protected Function GetDateToConsider(ByVal AuditHeader As AuditHeader) As DateTime
        Dim DateToConsider As DateTime
        Select Case AuditHeader.Operation
            Case "d"
                DateToConsider = AuditHeader.AuditDate.Subtract(New TimeSpan(0, 0, 1))
            Case Else
                DateToConsider = AuditHeader.AuditDate.Add(New TimeSpan(0, 0, 1))
        End Select
        DateToConsider = DateToConsider.Subtract(TimeSpan.FromMilliseconds(DateToConsider.Millisecond))

        Return DateToConsider
    End Function
    Private _isLoadingOrLoaded As Boolean = False
    ''' <summary>
    ''' The flag is never cleared, so later calls return without queuing another load.
    ''' </summary>
    Public Sub BeginLoadHistoricData()
        If _isLoadingOrLoaded = True Then Return
        _isLoadingOrLoaded = True
        ThreadPool.QueueUserWorkItem(Sub() InternalLoadHistoricData())
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread; the count rises only once the worker starts, so a queued load
    ''' that has not begun is not yet counted.
    ''' </summary>
    Private Sub InternalLoadHistoricData()
        Try
            SyncLock SyncObj
                LoadCount += 1
            End SyncLock

            ' A failure here is logged and not rethrown, so detail inspection, HistoricDataLoaded
            ' and the count decrement still happen.
            LoadHistoricData()
        Catch ex As Exception
            Log.[Error](ex)
        End Try

        InspectAuditDetails()

        RaiseEvent HistoricDataLoaded(Me, EventArgs.Empty)

        SyncLock SyncObj
            LoadCount -= 1
            ' Handlers of the shared event run while SyncObj is still held.
            If LoadCount = 0 Then RaiseEvent AllTreeNodesLoaded(Me, EventArgs.Empty)
        End SyncLock
    End Sub

    Protected Function ExecuteHistoricalQuery(ByVal Cmd As SqlClient.SqlCommand) As DataTable
        ' Locking the shared connection serializes queries from all loading instances; it is
        ' opened on first use, and errors are logged and rethrown.
        SyncLock Audit.HistoricalDataSql
            Try
                If Audit.HistoricalDataSql.State = ConnectionState.Closed Then
                    Audit.HistoricalDataSql.Open()
                    Log.Info("Connected historical data connection")
                End If
                Cmd.Connection = Audit.HistoricalDataSql
                Dim tbl As New DataTable
                Dim adp As New SqlClient.SqlDataAdapter(Cmd)
                adp.Fill(tbl)
                Return tbl
            Catch ex As Exception
                Log.[Error]("Failed to execute Historical data query {0}", ex)
                Throw
            End Try
        End SyncLock
    End Function
    Public Shared ReadOnly Property IsAllHistoricDataLoaded
        Get
            SyncLock SyncObj
                Return LoadCount = 0
            End SyncLock
        End Get
    End Property
    Public Function GetTreeNode() As AuditTreeNode
        Return New AuditTreeNode(Me)
    End Function
End Class
