' Names a module audit entry as "code - text". It first takes these from the audit details, and
' when an update did not change both columns it reads the row as it stood at the audit date.
' GetName fills the Code and ModText fields and may start the historic load. LoadHistoricData then
' queries the recovery function, overwrites both fields from the row it finds and sets Name.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class CMAuditVM
    Inherits AuditViewModelBase
    Public Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    Private _CM As DataRow
    ''' <summary>
    ''' "??" marks a part not yet found. GetName tests for it to decide whether the database is
    ''' needed, and it stays in the name when nothing supplies that part.
    ''' </summary>
    Private Code As String = "??"
    Private ModText As String = "??"

    Protected Overrides Function GetName() As String

        ' Update and Delete read OldValue so that the name shows the record as it was; New reads
        ' NewValue. Any of TEXT_0, TEXT_1 or TEXT_2 fills ModText, and the last one in the list
        ' wins. Example: an update that changes only [CODE] from "A1" leaves ModText at "??", so
        ' the historic load starts and the name is "A1 - ??" until LoadHistoricData replaces it.
        If AuditAction = AuditActions.Update Then
            For Each AuditDetail As AuditDetail In Me.AuditHeader.AuditDetails
                If AuditDetail.ColumnName = "[TEXT_0]" Then
                    ModText = AuditDetail.OldValue
                End If

                If AuditDetail.ColumnName = "[TEXT_1]" Then
                    ModText = AuditDetail.OldValue
                End If

                If AuditDetail.ColumnName = "[TEXT_2]" Then
                    ModText = AuditDetail.OldValue
                End If

                If AuditDetail.ColumnName = "[CODE]" Then
                    Code = AuditDetail.OldValue
                End If
            Next

            If Code = "??" Or ModText = "??" Then
                BeginLoadHistoricData()
            End If

        ElseIf AuditAction = AuditActions.Delete Then
            For Each AuditDetail As AuditDetail In Me.AuditHeader.AuditDetails
                If AuditDetail.ColumnName = "[TEXT_0]" Then
                    ModText = AuditDetail.OldValue
                End If

                If AuditDetail.ColumnName = "[TEXT_1]" Then
                    ModText = AuditDetail.OldValue
                End If

                If AuditDetail.ColumnName = "[TEXT_2]" Then
                    ModText = AuditDetail.OldValue
                End If

                If AuditDetail.ColumnName = "[CODE]" Then
                    Code = AuditDetail.OldValue
                End If
            Next

        ElseIf AuditAction = AuditActions.New Then
            For Each AuditDetail As AuditDetail In Me.AuditHeader.AuditDetails
                If AuditDetail.ColumnName = "[TEXT_0]" Then
                    ModText = AuditDetail.NewValue
                End If

                If AuditDetail.ColumnName = "[TEXT_1]" Then
                    ModText = AuditDetail.NewValue
                End If

                If AuditDetail.ColumnName = "[TEXT_2]" Then
                    ModText = AuditDetail.NewValue
                End If

                If AuditDetail.ColumnName = "[CODE]" Then
                    Code = AuditDetail.NewValue
                End If
            Next

        End If

        Return Code & " - " & ModText

    End Function

    Private Sub GetHistoricAuditData(ByVal AuditHeader As AuditHeader)

        Dim sql As String

        Dim CM As DataTable

        ' A table name cannot be a parameter, so it is put into the text after the brackets and
        ' every character except letters, digits, underscore and dot are removed. "[dbo].[BC_AIN]"
        ' becomes "dbo.BC_AIN_TableRecoveryRow (@Date,@PLC,@ModNo)".
        sql = "Select * from " & Regex.Replace(AuditHeader.TableName.Replace("[", "").Replace("]", ""), "[^\w.]", "") & "_TableRecoveryRow (@Date,@PLC,@ModNo)"

        Dim sqlCmd As New SqlCommand(sql)
        sqlCmd.CommandTimeout = 5 * sqlCmd.CommandTimeout
        sqlCmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        ' Parameters are matched by name, so PrimaryKey2 reaches @ModNo and PrimaryKey reaches
        ' @PLC whatever the order here. Only the first returned row is kept.
        sqlCmd.Parameters.Add("@ModNo", SqlDbType.[Int]).Value = AuditHeader.PrimaryKey2
        sqlCmd.Parameters.Add("@PLC", SqlDbType.[Int]).Value = AuditHeader.PrimaryKey
        CM = ExecuteHistoricalQuery(sqlCmd)
        If CM.Rows.Count > 0 Then
            _CM = CM.Rows(0)
        End If

    End Sub

    Protected Overrides Sub LoadHistoricData()

        GetHistoricAuditData(Me.AuditHeader)
        ' When no row was found, Code and ModText keep the values GetName gave them.
        If Not _CM Is Nothing Then

            Code = _CM.Item("Code")
            ModText = _CM.Item(BxLanguageConverter.GetLangFiledName)
        End If
        Name = Code & " - " & ModText
    End Sub

End Class
