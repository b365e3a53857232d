''' <summary>
''' Typed data set of the alarm group configuration (AlarmGroupConfig.xml): the groups (AlarmGroup) and the
''' control modules of each group (AlarmGroupItems, AG_ID = the group's ID).
''' </summary>
Public Class GroupAlarms
    Inherits DataSet

    ''' <summary>
    ''' Both tables are created with the data set and are never replaced, so the properties below
    ''' always return these same instances.
    ''' </summary>
    Private ReadOnly _AlarmGroup As New AlarmGroupDataTable
    Private ReadOnly _AlarmGroupItems As New AlarmGroupItemsDataTable

    Public Sub New()
        DataSetName = "GroupAlarms"
        Tables.Add(_AlarmGroup)
        Tables.Add(_AlarmGroupItems)
        ' Adding the relation also creates constraints by default: ID becomes unique, an item's
        ' AG_ID must match an existing group while constraints are enforced, and deleting a group
        ' cascades to its items.
        Relations.Add("AlarmGroup_AlarmGroupItems", _AlarmGroup.Columns("ID"), _AlarmGroupItems.Columns("AG_ID"))
    End Sub

    Public ReadOnly Property AlarmGroup As AlarmGroupDataTable
        Get
            Return _AlarmGroup
        End Get
    End Property

    Public ReadOnly Property AlarmGroupItems As AlarmGroupItemsDataTable
        Get
            Return _AlarmGroupItems
        End Get
    End Property

    Public Class AlarmGroupDataTable
        Inherits TypedTableBase(Of AlarmGroupRow)

        Public Sub New()
            TableName = "AlarmGroup"
            ' All five columns are strings; TEXT_1 and TEXT_2 have no typed property in
            ' AlarmGroupRow and are read through the indexer.
            For Each name In {"ID", "TEXT_0", "TEXT_1", "TEXT_2", "GP_VAR"}
                Columns.Add(name, GetType(String))
            Next
            ' Because ID is the primary key it cannot be null, and adding a second row with the
            ' same ID throws ConstraintException.
            PrimaryKey = {Columns("ID")}
        End Sub

        Public Function AddAlarmGroupRow(ID As String, TEXT_0 As String, TEXT_1 As String, TEXT_2 As String, GP_VAR As String) As AlarmGroupRow
            ' NewRow creates its row through NewRowFromBuilder, so the row really is an
            ' AlarmGroupRow; the values in ItemArray must follow the column order set in the
            ' constructor.
            Dim row As AlarmGroupRow = NewRow()
            row.ItemArray = {ID, TEXT_0, TEXT_1, TEXT_2, GP_VAR}
            Rows.Add(row)
            Return row
        End Function

        ''' <summary>
        ''' Clone and Copy create their table through CreateInstance, so copies keep the typed
        ''' class.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New AlarmGroupDataTable
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New AlarmGroupRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(AlarmGroupRow)
        End Function
    End Class

    Public Class AlarmGroupRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ID As String
            Get
                ' ID needs no null check here because the primary key forbids null.
                Return Me("ID")
            End Get
            Set(value As String)
                Me("ID") = value
            End Set
        End Property

        Public Property TEXT_0 As String
            Get
                ' A null TEXT_0 reads as an empty string, and GP_VAR below does the same.
                Return If(IsNull("TEXT_0"), "", Me("TEXT_0"))
            End Get
            Set(value As String)
                Me("TEXT_0") = value
            End Set
        End Property

        Public Property GP_VAR As String
            Get
                Return If(IsNull("GP_VAR"), "", Me("GP_VAR"))
            End Get
            Set(value As String)
                Me("GP_VAR") = value
            End Set
        End Property

        Public Function GetAlarmGroupItemsRows() As AlarmGroupItemsRow()
            ' The child rows are found through the named relation, so they are the items whose
            ' AG_ID equals this group's ID; a group with no items gives an empty array.
            Return GetChildRows("AlarmGroup_AlarmGroupItems").Cast(Of AlarmGroupItemsRow).ToArray()
        End Function
    End Class

    Public Class AlarmGroupItemsDataTable
        Inherits TypedTableBase(Of AlarmGroupItemsRow)

        Public Sub New()
            TableName = "AlarmGroupItems"
            Columns.Add("AG_ID", GetType(String))
            Columns.Add("PLC", GetType(Integer))
            Columns.Add("MODULE_TYPE", GetType(String))
            Columns.Add("MODULE_NO", GetType(Integer))
        End Sub

        Public Function AddAlarmGroupItemsRow(parentAlarmGroupRowByAlarmGroup_AlarmGroupItems As AlarmGroupRow, PLC As Integer, MODULE_TYPE As String, MODULE_NO As Integer) As AlarmGroupItemsRow
            Dim row As AlarmGroupItemsRow = NewRow()
            ' Only the parent's ID is taken, so the parent must already hold its ID; items have no
            ' key, so the same module can appear twice in a group.
            row.ItemArray = {parentAlarmGroupRowByAlarmGroup_AlarmGroupItems.ID, PLC, MODULE_TYPE, MODULE_NO}
            Rows.Add(row)
            Return row
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            Return New AlarmGroupItemsDataTable
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New AlarmGroupItemsRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(AlarmGroupItemsRow)
        End Function
    End Class

    Public Class AlarmGroupItemsRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property PLC As Integer
            Get
                ' PLC, MODULE_TYPE and MODULE_NO have no null check: a row without a value, for
                ' example one loaded from XML, throws when its property is read, because DBNull
                ' cannot be converted to Integer or String.
                Return Me("PLC")
            End Get
            Set(value As Integer)
                Me("PLC") = value
            End Set
        End Property

        Public Property MODULE_TYPE As String
            Get
                Return Me("MODULE_TYPE")
            End Get
            Set(value As String)
                Me("MODULE_TYPE") = value
            End Set
        End Property

        Public Property MODULE_NO As Integer
            Get
                Return Me("MODULE_NO")
            End Get
            Set(value As Integer)
                Me("MODULE_NO") = value
            End Set
        End Property
    End Class
End Class
