' Labels a tree node for an audit entry on a phase record as "area - class - phase". It resolves
' the phase row, then its class, then that class's area, each as it stood at the date
' GetDateToConsider returns. The constructor shows a placeholder with only the audit's TEXT_0
' filled in and always requests the historic load. LoadHistoricData runs GetHistoricAuditData and
' rebuilds the label from the Phase, Class and Area fields it set. Each level is looked up only if
' the one before it was found, and any level that is missing shows as "??".
Imports System.Data.SqlClient

Public Class PhaseAuditTreeNode
    Inherits AuditTreeNode
    Private Phase As DataRow
    Private Area As DataRow
    Private [Class] As DataRow

    Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
        RefreshData()
    End Sub

    Private Sub RefreshData()
        Me.Text = GetName()
    End Sub

    ''' <summary>
    ''' Uses the old TEXT_0 for a change or delete and the new one for a new entry; area and class
    ''' stay "??" until history is loaded.
    ''' </summary>
    Private Function GetName()
        Dim tmpCode As String = "??"
        If AuditAction = AuditActions.Change Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    tmpCode = detail.OldValue
                End If
            Next
        ElseIf AuditAction = AuditActions.Delete Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    tmpCode = detail.OldValue
                End If
            Next
        ElseIf AuditAction = AuditActions.[New] Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    tmpCode = detail.NewValue
                End If
            Next
        End If
        ' Area and class exist only in history, so the load is requested for every action.
        Me.BeginLoadHistoricData()
        Return "??" & " - " & "??" & " - " & " " & tmpCode
    End Function

    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)
        Dim Con As New SqlClient.SqlConnection("Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\GALDATIA")
        ' This query has no WHERE, unlike the class and area lookups below, and relies on the
        ' function's @ID argument alone to pick the phase.
        Dim Cmd As New SqlCommand("Select * from " & New String(AuditHeader.TableName.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c).ToArray()) & "_TableRecoveryRow (@Date,@ID)", Con)
        ' 150 seconds with SqlCommand's 30-second default.
        Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
        Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Cmd.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        Dim Tbl = New DataTable
        Dim Adp = New SqlClient.SqlDataAdapter(Cmd)
        Adp.Fill(Tbl)
        If Tbl.Rows.Count > 0 Then
            [Phase] = Tbl.Rows.Item(0)

            Cmd = New SqlCommand("Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO", Con)
            Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
            Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            ' The class key is read from the historic phase row, not from the audit, so it is the
            ' phase's class at the date considered.
            Cmd.Parameters.Add("@NO", SqlDbType.Int).Value = [Phase].Item("BC_CLASS_NO")
            Tbl = New DataTable
            Adp = New SqlClient.SqlDataAdapter(Cmd)
            Adp.Fill(Tbl)
            If Tbl.Rows.Count > 0 Then
                [Class] = Tbl.Rows.Item(0)

                Cmd = New SqlCommand("Select * from BC_AREAS_TableRecoveryRow (@Date,@No) where NO = @NO", Con)
                Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
                Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                ' The area key is the class row's BC_AREA_NO, and this query is reached only when
                ' both the phase and the class were found.
                Cmd.Parameters.Add("@NO", SqlDbType.Int).Value = [Class].Item("BC_AREA_NO")
                Tbl = New DataTable
                Adp = New SqlClient.SqlDataAdapter(Cmd)
                Adp.Fill(Tbl)
                If Tbl.Rows.Count > 0 Then
                    Area = Tbl.Rows.Item(0)
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(Me.AuditHeader)

        Dim tmpArea As String = "??"
        Dim tmpClassName As String = "??"
        Dim tmpStepName As String = "??"


        If Area IsNot Nothing Then
            tmpArea = Area.Item("TEXT_0")
        End If

        If [Class] IsNot Nothing Then
            tmpClassName = [Class].Item("TEXT_0")
        End If

        ' Example: if the class row exists but its area does not, the label becomes "?? - <class
        ' text> - <phase text>".
        If [Phase] IsNot Nothing Then
            tmpStepName = [Phase].Item("TEXT_0")
        End If
        Me.SetText(String.Format("{0} - {1} - {2}", tmpArea, tmpClassName, tmpStepName))
    End Sub

End Class
