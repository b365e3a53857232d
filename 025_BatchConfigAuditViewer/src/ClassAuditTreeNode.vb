' Labels a tree node for an audit entry on a class record as "area - class", using the class row
' and the row of its area as both stood at the date GetDateToConsider returns. The constructor
' first shows "?? - name" from the audit's TEXT_0 detail, since the details hold no area, and
' always requests the historic load. LoadHistoricData then runs GetHistoricAuditData's two chained
' queries and replaces the label. The Area and [Class] fields carry the rows between those two
' methods.
Imports System.Data.SqlClient
Public Class ClassAuditTreeNode
    Inherits AuditTreeNode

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
    ''' Takes TEXT_0 from the details: the old value for a change or delete, the new value for a new
    ''' entry; any other action leaves "??".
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
        ' The area name can only come from history, so the load is requested whatever the action
        ' was.
        Me.BeginLoadHistoricData()
        Return "??" & " - " & tmpCode
    End Function

    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)
        Dim Con As New SqlClient.SqlConnection("Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\GALDATIA")
        ' The WHERE repeats the key already passed to the function, so only the row whose NO
        ' equals PrimaryKey is kept.
        Dim Cmd As New SqlCommand("Select * from " & New String(AuditHeader.TableName.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c).ToArray()) & "_TableRecoveryRow (@Date,@No) where NO = @NO", Con)
        ' 150 seconds with SqlCommand's 30-second default.
        Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
        Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Cmd.Parameters.Add("@NO", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        Dim Tbl = New DataTable
        Dim Adp = New SqlClient.SqlDataAdapter(Cmd)
        Adp.Fill(Tbl)
        If Tbl.Rows.Count > 0 Then
            ' The area query runs only when the class row was found, because its key is that row's
            ' BC_AREA_NO.
            [Class] = Tbl.Rows.Item(0)

            Cmd = New SqlCommand("Select * from BC_AREAS_TableRecoveryRow (@Date,@No) where NO = @NO", Con)
            Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
            Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            Cmd.Parameters.Add("@NO", SqlDbType.Int).Value = [Class].Item("BC_AREA_NO")
            Tbl = New DataTable
            Adp = New SqlClient.SqlDataAdapter(Cmd)
            Adp.Fill(Tbl)
            If Tbl.Rows.Count > 0 Then
                Area = Tbl.Rows.Item(0)
            End If
        End If
    End Sub

    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(Me.AuditHeader)
        Dim tmpArea As String = "??"
        Dim tmpClassName As String = "??"
        If Area IsNot Nothing Then
            tmpArea = Area.Item("TEXT_0")
        End If

        If [Class] IsNot Nothing Then
            ' The class name here comes from history and replaces the audit's TEXT_0, so if no
            ' class row was found the label ends as "?? - ??".
            tmpClassName = [Class].Item("TEXT_0")
        End If

        Me.SetText(String.Format("{0} - {1}", tmpArea, tmpClassName))
    End Sub

End Class
