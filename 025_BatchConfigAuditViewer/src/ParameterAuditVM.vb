' Names a parameter audit entry as "area - class - phase - parameter" from rows recovered at the
' audit date. GetHistoricAuditData walks a chain of four lookups, each keyed by a column of the
' row before it: the parameter by the header key, the phase by BC_PHASE_ID, the class by
' BC_CLASS_NO and the area by BC_AREA_NO. LoadHistoricData then builds the name from the language
' column of each row.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class ParameterAuditVM
    Inherits AuditViewModelBase
    Public Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub
    Private Parameter As DataRow
    Private Phase As DataRow
    Private Area As DataRow
    Private [Class] As DataRow
    Private Shared BR As New BatchConfigReader(New BatchConfig)

    ''' <summary>
    ''' Adds nothing to the base handling and passes each detail straight on.
    ''' </summary>
    Protected Overrides Sub InspectAuditDetail(ByVal AuditDetail As DataBase.AuditDetail)
        MyBase.InspectAuditDetail(AuditDetail)
    End Sub

    Private Sub GetHistoricAuditData(ByVal AuditHeader As AuditHeader)


        Dim sql As String

        Dim CM As DataTable
        ' The table name is cleaned as in the other view models. The header key is both passed to
        ' the recovery function and used in the WHERE filter, and only the first row is kept.
        sql = "Select * from " & Regex.Replace(AuditHeader.TableName.Replace("[", "").Replace("]", ""), "[^\w.]", "") & "_TableRecoveryRow (@Date,@ID) where ID = @ID"

        Dim sqlCmd As New SqlCommand(sql)
        sqlCmd.CommandTimeout = 5 * sqlCmd.CommandTimeout
        sqlCmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        sqlCmd.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey

        CM = ExecuteHistoricalQuery(sqlCmd)
        ' Each further lookup runs only if the one before it found a row. A missing link therefore
        ' leaves itself and every level above it unset; for example, with no phase row, the class
        ' and the area are never queried.
        If CM.Rows.Count > 0 Then

            Parameter = CM.Rows(0)

            sql = "Select * from BC_PHASES_TableRecoveryRow (@Date, @ID) where ID = @ID"

            sqlCmd = New SqlCommand(sql)
            sqlCmd.CommandTimeout = 5 * sqlCmd.CommandTimeout
            ' All four lookups use the same date, so every part of the name describes the
            ' configuration at one moment.
            sqlCmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            sqlCmd.Parameters.Add("@ID", SqlDbType.Int).Value = Parameter("BC_PHASE_ID")
            CM = ExecuteHistoricalQuery(sqlCmd)
            If CM.Rows.Count > 0 Then

                Phase = CM.Rows(0)

                sql = "Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO"

                sqlCmd = New SqlCommand(sql)
                sqlCmd.CommandTimeout = 5 * sqlCmd.CommandTimeout
                sqlCmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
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

        End If

    End Sub

    Protected Overrides Sub LoadHistoricData()

        GetHistoricAuditData(Me.AuditHeader)

        ' Unset rows show as "??". A parameter whose phase could not be recovered is named "?? -
        ' ?? - ?? - " followed by the parameter text.
        Dim AreaName As String = "??"
        Dim ClassName As String = "??"
        Dim PhaseName As String = "??"
        Dim ParamName As String = "??"


        If Not Area Is Nothing Then
            AreaName = Area.Item(BxLanguageConverter.GetLangFiledName())
        End If
        If Not [Class] Is Nothing Then
            ClassName = [Class].Item(BxLanguageConverter.GetLangFiledName())
        End If
        If Not Phase Is Nothing Then
            PhaseName = Phase.Item(BxLanguageConverter.GetLangFiledName())
        End If

        If Not Parameter Is Nothing Then
            ParamName = Parameter.Item(BxLanguageConverter.GetLangFiledName())
        End If

        Name = String.Format("{0} - {1} - {2} - {3}", AreaName, ClassName, PhaseName, ParamName)
    End Sub
End Class
