' Labels a tree node for an audit entry with the record's code and text, taking both from the
' audit details. For a change whose details lack either column, it also takes them from the record
' as it stood at the date GetDateToConsider returns. The constructor builds the label from the
' details straight away, and GetModuleName may request the historic load. LoadHistoricData then
' reads the row through GetHistoricAuditData and replaces the label. Code and ModText are shared
' by both paths and keep "??" wherever no value was found.
Imports System.Data.SqlClient
Public Class CMAuditTreeNode
    Inherits AuditTreeNode

    Private _CM As DataRow
    ''' <summary>
    ''' Both start as "??", which GetModuleName also treats as the sign that a value is still
    ''' missing.
    ''' </summary>
    Private Code As String = "??"
    Private ModText As String = "??"


    Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
        RefreshData()
    End Sub

    Private Sub RefreshData()
        Me.Text = GetModuleName()
    End Sub

    Private Function GetModuleName()
        If AuditAction = AuditActions.Change Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    ModText = detail.OldValue
                End If
                If detail.ColumnName = "[CODE]" Then
                    Code = detail.OldValue
                End If
            Next
            ' If the change details held no CODE or no TEXT_0 entry, that value is still "??" and
            ' is looked up from history instead; delete and new audits never reach this call.
            If Code = "??" Or ModText = "??" Then
                BeginLoadHistoricData()
            End If
        ElseIf AuditAction = AuditActions.Delete Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    ModText = detail.OldValue
                End If
                If detail.ColumnName = "[CODE]" Then
                    Code = detail.OldValue
                End If
            Next
        ElseIf AuditAction = AuditActions.[New] Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    ModText = detail.NewValue
                End If
                If detail.ColumnName = "[CODE]" Then
                    Code = detail.NewValue
                End If
            Next
        End If
        Return Code & " - " & ModText
    End Function

    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)
        Dim Con As New SqlClient.SqlConnection("Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\GALDATIA")
        ' The table name keeps only letters, digits, underscores and dots before the suffix is
        ' appended, so "[dbo].[T]" becomes dbo.T_TableRecoveryRow.
        Dim Cmd As New SqlCommand("Select * from " & New String(AuditHeader.TableName.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c).ToArray()) & "_TableRecoveryRow (@Date,@PLC,@ModNo)", Con)
        ' SqlCommand's default timeout is 30 seconds, so this allows 150.
        Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
        Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Cmd.Parameters.Add("@ModNo", SqlDbType.Int).Value = AuditHeader.PrimaryKey2
        ' Parameters bind by name, so their order here does not matter: PrimaryKey goes to @PLC
        ' and PrimaryKey2 to @ModNo.
        Cmd.Parameters.Add("@PLC", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        Dim Tbl = New DataTable
        Dim Adp = New SqlClient.SqlDataAdapter(Cmd)
        Adp.Fill(Tbl)
        ' Only the first returned row is used; with none, _CM stays Nothing and LoadHistoricData
        ' keeps the values taken from the audit.
        If Tbl.Rows.Count > 0 Then
            _CM = Tbl.Rows.Item(0)
        End If
    End Sub

    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(Me.AuditHeader)
        If _CM IsNot Nothing Then
            Code = _CM.Item("Code")
            ModText = _CM.Item("TEXT_0")
        End If
        Me.SetText(Code & " - " & ModText)
    End Sub

End Class
