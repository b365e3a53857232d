' Names a class audit entry as "area - class", using the class row and its area row as they stood
' at the audit date. GetHistoricAuditData looks up the class by the header key, then the area by
' the class's BC_AREA_NO, both at the same date. LoadHistoricData turns the rows it found into the
' name, reading the language column that BxLanguageConverter chooses.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class ClassAuditVM
    Inherits AuditViewModelBase
    Public Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub


    Private Area As DataRow
    Private [Class] As DataRow

    Private Sub GetHistoricAuditData(ByVal AuditHeader As AuditHeader)


        Dim sql As String

        Dim CM As DataTable
        sql = "Select * from " & Regex.Replace(AuditHeader.TableName.Replace("[", "").Replace("]", ""), "[^\w.]", "") & "_TableRecoveryRow (@Date,@No) where NO = @NO"

        Dim sqlCmd As New SqlCommand(sql)
        sqlCmd.CommandTimeout = 5 * sqlCmd.CommandTimeout
        sqlCmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        sqlCmd.Parameters.Add("@NO", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        CM = ExecuteHistoricalQuery(sqlCmd)
        ' The area can only be looked up once the class row exists, because its key comes from
        ' that row's BC_AREA_NO.
        If CM.Rows.Count > 0 Then
            [Class] = CM.Rows(0)

            sql = "Select * from BC_AREAS_TableRecoveryRow (@Date,@No) where NO = @NO"

            sqlCmd = New SqlCommand(sql)
            sqlCmd.CommandTimeout = 5 * sqlCmd.CommandTimeout
            sqlCmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            sqlCmd.Parameters.Add("@NO", SqlDbType.Int).Value = [Class]("BC_AREA_NO")
            CM = ExecuteHistoricalQuery(sqlCmd)
            If CM.Rows.Count > 0 Then
                Area = CM.Rows(0)
            End If
        End If

    End Sub

    Protected Overrides Sub LoadHistoricData()

        GetHistoricAuditData(Me.AuditHeader)

        ' A row not found stays "??". A class with no recoverable area is named "?? - " followed
        ' by the class text, and if the class is missing too the name is "?? - ??".
        Dim AreaName As String = "??"
        Dim ClassName As String = "??"

        If Not Area Is Nothing Then
            AreaName = Area.Item(BxLanguageConverter.GetLangFiledName)
        End If
        If Not [Class] Is Nothing Then
            ClassName = [Class].Item(BxLanguageConverter.GetLangFiledName)
        End If

        Me.Name = AreaName & " - " & ClassName

    End Sub
End Class
