' Names a phase audit entry as "area - class - phase" from rows recovered at the audit date.
' GetHistoricAuditData fetches the phase by the header key, then its class by BC_CLASS_NO and the
' class's area by BC_AREA_NO. Each step runs only when the step before found a row.
' LoadHistoricData builds the name and uses "??" for any row not found.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class PhaseAuditVM
    Inherits AuditViewModelBase
    Public Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    Private Phase As DataRow
    Private Area As DataRow
    Private [Class] As DataRow

    Private Sub GetHistoricAuditData(ByVal AuditHeader As AuditHeader)


        Dim sql As String

        Dim CM As DataTable
        ' This query has no WHERE clause, unlike the class and parameter lookups, so the rows
        ' depend only on what the recovery function returns for @Date and @ID. Only the first row
        ' is used.
        sql = "Select * from " & Regex.Replace(AuditHeader.TableName.Replace("[", "").Replace("]", ""), "[^\w.]", "") & "_TableRecoveryRow (@Date,@ID)"

        Dim sqlCmd As New SqlCommand(sql)
        sqlCmd.CommandTimeout = 5 * sqlCmd.CommandTimeout
        sqlCmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        sqlCmd.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        CM = ExecuteHistoricalQuery(sqlCmd)
        If CM.Rows.Count > 0 Then

            Phase = CM.Rows(0)

            sql = "Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO"

            sqlCmd = New SqlCommand(sql)
            sqlCmd.CommandTimeout = 5 * sqlCmd.CommandTimeout
            sqlCmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            ' The class and the area are read at the same date as the phase, so all three names
            ' come from one moment. A missing class also leaves the area unqueried.
            sqlCmd.Parameters.Add("@NO", SqlDbType.Int).Value = Phase("BC_CLASS_NO")
            CM = ExecuteHistoricalQuery(sqlCmd)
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

        End If

    End Sub

    Protected Overrides Sub LoadHistoricData()

        GetHistoricAuditData(Me.AuditHeader)

        Dim AreaName As String = "??"
        Dim ClassName As String = "??"
        Dim PhaseName As String = "??"

        If Not Area Is Nothing Then
            AreaName = Area.Item(BxLanguageConverter.GetLangFiledName)
        End If
        If Not [Class] Is Nothing Then
            ClassName = [Class].Item(BxLanguageConverter.GetLangFiledName)
        End If
        If Not Phase Is Nothing Then
            PhaseName = Phase.Item(BxLanguageConverter.GetLangFiledName)
        End If

        ' With only the phase found, the name is "?? - ?? - " followed by the phase text.
        Name = String.Format("{0} - {1} - {2}", AreaName, ClassName, PhaseName)
    End Sub
End Class
