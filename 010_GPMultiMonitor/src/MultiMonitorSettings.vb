''' <summary>Typed data set of the program's settings (Settings.xml): one MultiMonitor row.</summary>
Public Class MultiMonitorSettings
    Inherits DataSet

    ''' <summary>
    ''' Created with the data set and added to Tables in the constructor, so reading or writing the
    ''' set includes this table.
    ''' </summary>
    Private ReadOnly _MultiMonitor As New MultiMonitorDataTable

    Public Sub New()
        ' DataSetName becomes the root element name when the set is written as XML.
        DataSetName = "MultiMonitorSettings"
        Tables.Add(_MultiMonitor)
    End Sub

    Public ReadOnly Property MultiMonitor As MultiMonitorDataTable
        Get
            Return _MultiMonitor
        End Get
    End Property

    Public Class MultiMonitorDataTable
        Inherits TypedTableBase(Of MultiMonitorRow)

        Public Sub New()
            TableName = "MultiMonitor"
            ' These column names are the keys the MultiMonitorRow properties index by; renaming
            ' one here means renaming it there too.
            Columns.Add("Syncronize", GetType(Boolean))
            Columns.Add("HandleHMIStartup", GetType(Boolean))
            Columns.Add("PrimMonitor", GetType(String))
            Columns.Add("SecMonitor", GetType(String))
        End Sub

        Public Function NewMultiMonitorRow() As MultiMonitorRow
            ' NewRow builds the row through NewRowFromBuilder, so it is a MultiMonitorRow with the
            ' four columns, not yet added to the table.
            Return NewRow()
        End Function

        Public Sub AddMultiMonitorRow(row As MultiMonitorRow)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Lets copies the table makes of itself, such as through Clone or Copy, be of this typed
        ''' class.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New MultiMonitorDataTable
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New MultiMonitorRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(MultiMonitorRow)
        End Function
    End Class

    Public Class MultiMonitorRow
        Inherits DataRow

        ''' <summary>
        ''' Friend so that rows are only made by the table, which passes in its DataRowBuilder.
        ''' </summary>
        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property Syncronize As Boolean
            Get
                ' A column that was never set holds DBNull, which cannot be converted to Boolean,
                ' so set both flags before reading them.
                Return Me("Syncronize")
            End Get
            Set(value As Boolean)
                Me("Syncronize") = value
            End Set
        End Property

        Public Property HandleHMIStartup As Boolean
            Get
                Return Me("HandleHMIStartup")
            End Get
            Set(value As Boolean)
                Me("HandleHMIStartup") = value
            End Set
        End Property

        Public Property PrimMonitor As String
            Get
                Return Me("PrimMonitor")
            End Get
            Set(value As String)
                Me("PrimMonitor") = value
            End Set
        End Property

        Public Property SecMonitor As String
            Get
                Return Me("SecMonitor")
            End Get
            Set(value As String)
                Me("SecMonitor") = value
            End Set
        End Property
    End Class
End Class
