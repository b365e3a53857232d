' Builds the tree label for an audited parameter row as "area - class - phase - parameter". The
' constructor sets a provisional label from the audit details, with "??" in the three leading
' positions, and starts the historic load. LoadHistoricData then walks the database from the
' parameter row up through its phase, class and area as they stood at the date from
' GetDateToConsider. It stores each row in a field and replaces the label through SetText. Each
' step of that walk runs only if the step before it found a row, so a missing link leaves every
' later field Nothing, and those names show as "??".
Imports BatchConfig_AuditViewer.AuditTreeNode
Imports BatchConfig_AuditViewer.CValueListManager
Imports System.Data.SqlClient

Public Class ParameterAuditTreeNode
    Inherits AuditTreeNode

    ''' <summary>
    ''' Each field holds the first row of one lookup, or Nothing when that lookup or an earlier one
    ''' found no row; LoadHistoricData reads them right after GetHistoricAuditData fills them.
    ''' </summary>
    Private Parameter As DataRow
    Private Phase As DataRow
    Private Area As DataRow
    Private [Class] As DataRow

    Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)

        RefreshData()

    End Sub

    Private Sub RefreshData()
        Me.Text = GetName()
    End Sub

    ''' <summary>
    ''' The name comes from the [TEXT_0] column detail: the old value for a change or delete, the
    ''' new value for an insert. If several details match, the last one wins; with no match, or any
    ''' other action, the name stays "??".
    ''' </summary>
    Private Function GetName()

        Dim Name = "??"

        Select Case Me.AuditAction

            Case AuditTreeNode.AuditActions.Change

                'root of name
                For Each CurDetail In Me.AuditHeader.AuditDetails
                    If CurDetail.ColumnName = "[TEXT_0]" Then Name = CurDetail.OldValue
                Next

            Case AuditTreeNode.AuditActions.Delete

                For Each CurDetail In Me.AuditHeader.AuditDetails
                    If CurDetail.ColumnName = "[TEXT_0]" Then Name = CurDetail.OldValue
                Next

            Case AuditTreeNode.AuditActions.[New]

                For Each CurDetail In Me.AuditHeader.AuditDetails
                    If CurDetail.ColumnName = "[TEXT_0]" Then Name = CurDetail.NewValue
                Next
        End Select

        BeginLoadHistoricData()

        ' The three "??" slots hold the place of area, class and phase until LoadHistoricData sets
        ' the full label; for an inserted parameter named Speed the provisional text is "?? - ?? -
        ' ?? -  Speed".
        Return "?? - ?? - ?? -  " & Name

    End Function

    Private Sub GetHistoricAuditData(ByVal AuditHeader As AuditHeader)

        Dim ConString = "Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\GALDATIA"
        Dim SqlConnection = New SqlClient.SqlConnection(ConString)

        ' The audited table name is turned into its recovery function name: "[dbo].[BC_PARAMS]"
        ' loses its brackets to become "dbo.BC_PARAMS", the dot becomes "].[", and the outer
        ' wrapping gives "[dbo].[BC_PARAMS_TableRecoveryRow]", which is called with the date and
        ' the row's primary key.
        Dim SqlCommand = New SqlClient.SqlCommand("Select * from [" & AuditHeader.TableName.Replace("[", "").Replace("]", "").Replace(".", "].[") & "_TableRecoveryRow] (@Date,@ID) where ID = @ID", SqlConnection)
        ' Five times the command's current timeout, which is 150 seconds given the SqlCommand
        ' default of 30.
        SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
        SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        SqlCommand.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey

        Dim DataAdapter As SqlDataAdapter
        Dim DataTable As DataTable

        DataTable = New DataTable
        DataAdapter = New SqlDataAdapter(SqlCommand)

        DataAdapter.Fill(DataTable)

        If DataTable.Rows.Count > 0 Then

            Me.Parameter = DataTable.Rows(0)

            ' Step up the chain by the parameter row's BC_PHASE_ID; the phase function is keyed by
            ' ID, like the parameter function.
            SqlCommand = New SqlClient.SqlCommand("Select * from BC_PHASES_TableRecoveryRow (@Date, @ID) where ID = @ID", SqlConnection)
            SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
            SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            SqlCommand.Parameters.Add("@ID", SqlDbType.Int).Value = Me.Parameter("BC_PHASE_ID")

            DataTable = New DataTable
            DataAdapter = New SqlDataAdapter(SqlCommand)

            DataAdapter.Fill(DataTable)

            If DataTable.Rows.Count > 0 Then

                Me.Phase = DataTable.Rows(0)

                ' Classes and areas are keyed by their NO column rather than ID, so the phase's
                ' BC_CLASS_NO, and later the class's BC_AREA_NO, is passed as @NO.
                SqlCommand = New SqlClient.SqlCommand("Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO", SqlConnection)
                SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
                SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                SqlCommand.Parameters.Add("@NO", SqlDbType.Int).Value = Me.Phase("BC_CLASS_NO")

                DataTable = New DataTable
                DataAdapter = New SqlDataAdapter(SqlCommand)

                DataAdapter.Fill(DataTable)

                If DataTable.Rows.Count > 0 Then

                    Me.[Class] = DataTable.Rows(0)

                    SqlCommand = New SqlClient.SqlCommand("Select * from BC_AREAS_TableRecoveryRow (@Date,@No) where NO = @NO", SqlConnection)
                    SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
                    SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                    SqlCommand.Parameters.Add("@NO", SqlDbType.Int).Value = Me.[Class]("BC_AREA_NO")

                    DataTable = New DataTable
                    DataAdapter = New SqlDataAdapter(SqlCommand)

                    DataAdapter.Fill(DataTable)

                    If DataTable.Rows.Count > 0 Then

                        Me.Area = DataTable.Rows(0)

                    End If
                End If
            End If

        End If

    End Sub

    Protected Overrides Sub LoadHistoricData()

        GetHistoricAuditData(Me.AuditHeader)

        Dim AreaName = "??"
        Dim ClassName = "??"
        Dim PhaseName = "??"
        Dim ParameterName = "??"
        ' If any lookup came up empty, its name and the names of everything above it in the chain
        ' stay "??"; for a parameter whose phase was not found, the label becomes "?? - ?? - ?? -
        ' Speed".
        If Me.Area IsNot Nothing Then AreaName = Me.Area("TEXT_0")
        If Me.[Class] IsNot Nothing Then ClassName = Me.[Class]("TEXT_0")
        If Me.Phase IsNot Nothing Then PhaseName = Me.Phase("TEXT_0")
        If Me.Parameter IsNot Nothing Then ParameterName = Me.Parameter("TEXT_0")
        Me.SetText(String.Format("{0} - {1} - {2} - {3}", AreaName, ClassName, PhaseName, ParameterName))

    End Sub

End Class
