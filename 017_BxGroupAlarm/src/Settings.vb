''' <summary>Typed data set of the module's settings (Settings.xml): key/value rows, e.g. ShowRuntimeUI.</summary>
Public Class Settings
    Inherits DataSet

    ''' <summary>
    ''' The table is created once with the data set, and SettingItems always returns this same
    ''' instance.
    ''' </summary>
    Private ReadOnly _SettingItems As New SettingItemsDataTable

    Public Sub New()
        DataSetName = "Settings"
        Tables.Add(_SettingItems)
    End Sub

    Public ReadOnly Property SettingItems As SettingItemsDataTable
        Get
            Return _SettingItems
        End Get
    End Property

    Public Class SettingItemsDataTable
        Inherits TypedTableBase(Of SettingItemsRow)

        Public Sub New()
            TableName = "SettingItems"
            ' Key has no primary key or unique constraint, so two rows can share a key, and a
            ' lookup must decide which of them counts.
            Columns.Add("Key", GetType(String))
            Columns.Add("Value", GetType(String))
        End Sub

        Public Function AddSettingItemsRow(Key As String, Value As String) As SettingItemsRow
            Dim row As SettingItemsRow = NewRow()
            row.ItemArray = {Key, Value}
            Rows.Add(row)
            Return row
        End Function

        ''' <summary>
        ''' Clone and Copy create their table through CreateInstance, so copies keep the typed
        ''' class.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New SettingItemsDataTable
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New SettingItemsRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(SettingItemsRow)
        End Function
    End Class

    ''' <summary>
    ''' SettingItemsRow has no typed properties, so Key and Value are read through the indexer by
    ''' column name.
    ''' </summary>
    Public Class SettingItemsRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub
    End Class
End Class
