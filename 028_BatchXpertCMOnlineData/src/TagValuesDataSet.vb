''' <summary>
''' The tag values of control modules, one row a tag, laid out as table BC_CM_TAG_VALUES of the BatchConfig
''' database: filled and saved by its table adapter, written as XML and CSV by the exporters.
''' </summary>
<System.ComponentModel.DesignerCategory("code")>
Public Class TagValuesDataSet
    Inherits DataSet

    Private ReadOnly _BC_CM_TAG_VALUES As New BC_CM_TAG_VALUESDataTable

    Public Sub New()
        DataSetName = "TagValuesDataSet"
        Tables.Add(_BC_CM_TAG_VALUES)
    End Sub

    Public ReadOnly Property BC_CM_TAG_VALUES As BC_CM_TAG_VALUESDataTable
        Get
            Return _BC_CM_TAG_VALUES
        End Get
    End Property

    Public Class BC_CM_TAG_VALUESDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("BC_CM_TAG_VALUES")
            Columns.Add("CM_TYPE", GetType(String))
            Columns.Add("CM_NO", GetType(Integer))
            Columns.Add("CM_PLC_NO", GetType(Integer))
            Columns.Add("TAG_NAME", GetType(String))
            Columns.Add("TAG_VALUE", GetType(String))
            Columns.Add("TAG_DATE", GetType(String))
        End Sub

        Public Function AddBC_CM_TAG_VALUESRow(CM_TYPE As String, CM_NO As Integer, CM_PLC_NO As Integer, TAG_NAME As String, TAG_VALUE As String, TAG_DATE As String) As DataRow
            Return Rows.Add(CM_TYPE, CM_NO, CM_PLC_NO, TAG_NAME, TAG_VALUE, TAG_DATE)
        End Function
    End Class
End Class
