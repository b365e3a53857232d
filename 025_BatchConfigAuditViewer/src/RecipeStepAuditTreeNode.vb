' Labels an audited recipe step row as "recipe number: recipe text - class - step number: phase
' name". The constructor first shows the step's own [TEXT_0] value from the audit details and
' starts the historic load. LoadHistoricData fetches the step row as of the date from
' GetDateToConsider, then the step's recipe by BC_RECIPE_ID. From the recipe it reaches the class
' and the recipe text, and from the step it reaches the phase; it then rebuilds the label with
' SetText. Every lookup after the step row needs the recipe row to exist. Among the later lookups,
' only the text depends on another, because it needs the class's area.
Imports BatchConfig_AuditViewer.AuditTreeNode
Imports BatchConfig_AuditViewer.CValueListManager
Imports System.Data.SqlClient

Public Class RecipeStepAuditTreeNode
    Inherits AuditTreeNode

    ''' <summary>
    ''' RecipePhase is the audited step row itself; Phase is the phase definition that the step
    ''' points to through BC_PHASE_ID.
    ''' </summary>
    Private Phase As DataRow
    Private [Class] As DataRow
    Private Recipe As DataRow
    Private RecipeText As DataRow
    Private RecipePhase As DataRow

    Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)

        RefreshData()

    End Sub

    Private Sub RefreshData()
        Me.Text = GetRecipeName()
    End Sub

    Private Function GetRecipeName()

        Return GetParameterName()

    End Function
    ''' <summary>
    ''' Same selection as the other nodes: the last [TEXT_0] detail, using the old value for a
    ''' change or delete and the new value for an insert, otherwise "??".
    ''' </summary>
    Private Function GetParameterName()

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

        Return Name

    End Function


    Private Sub GetHistoricAuditData(ByVal AuditHeader As AuditHeader)

        Dim ConString = "Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\GALDATIA"
        Dim SqlConnection = New SqlClient.SqlConnection(ConString)

        ' For "[dbo].[BC_STEP_PHASES]" this queries "[dbo].[BC_STEP_PHASES_TableRecoveryRow]" with
        ' the date and the audited primary key.
        Dim SqlCommand = New SqlClient.SqlCommand("Select * from [" & AuditHeader.TableName.Replace("[", "").Replace("]", "").Replace(".", "].[") & "_TableRecoveryRow] (@Date,@ID) where ID = @ID", SqlConnection)
        SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
        SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        SqlCommand.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey

        Dim DataAdapter As SqlDataAdapter
        Dim DataTable As DataTable

        DataTable = New DataTable
        DataAdapter = New SqlDataAdapter(SqlCommand)

        DataAdapter.Fill(DataTable)

        If DataTable.Rows.Count > 0 Then

            Me.RecipePhase = DataTable.Rows(0)

            ' Recipes are looked up by ID using the step's BC_RECIPE_ID; if no recipe is found,
            ' the class, phase and text all stay Nothing.
            SqlCommand = New SqlClient.SqlCommand("Select * from BC_RECIPES_TableRecoveryRow (@Date,@ID) where ID = @ID", SqlConnection)
            SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
            SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            SqlCommand.Parameters.Add("@ID", SqlDbType.Int).Value = Me.RecipePhase("BC_RECIPE_ID")

            DataTable = New DataTable
            DataAdapter = New SqlDataAdapter(SqlCommand)

            DataAdapter.Fill(DataTable)

            If DataTable.Rows.Count > 0 Then

                Me.Recipe = DataTable.Rows(0)

                SqlCommand = New SqlClient.SqlCommand("Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO", SqlConnection)
                SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
                SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                SqlCommand.Parameters.Add("@NO", SqlDbType.Int).Value = Me.Recipe("BC_CLASS_NO")

                DataTable = New DataTable
                DataAdapter = New SqlDataAdapter(SqlCommand)

                DataAdapter.Fill(DataTable)

                If DataTable.Rows.Count > 0 Then

                    Me.[Class] = DataTable.Rows(0)

                End If


                ' The phase key comes from the step row, not the recipe, yet this lookup sits
                ' inside the recipe branch, so a step whose recipe is missing also shows no phase
                ' name.
                SqlCommand = New SqlClient.SqlCommand("Select * from BC_PHASES_TableRecoveryRow (@Date,@ID) where ID = @ID", SqlConnection)
                SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
                SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                SqlCommand.Parameters.Add("@ID", SqlDbType.Int).Value = Me.RecipePhase("BC_PHASE_ID")

                DataTable = New DataTable
                DataAdapter = New SqlDataAdapter(SqlCommand)

                DataAdapter.Fill(DataTable)

                If DataTable.Rows.Count > 0 Then

                    Me.Phase = DataTable.Rows(0)

                End If


                SqlCommand = New SqlClient.SqlCommand("Select * from BC_RECIPE_TEXT_TableRecovery (@Date) where NO=@NO AND BC_AREA_NO=@AREA", SqlConnection)
                SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
                SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                SqlCommand.Parameters.Add("@NO", SqlDbType.Int).Value = Me.Recipe("BC_RECIPE_NO")
                ' A missing class sends DBNull for @AREA, which under the default ANSI_NULLS
                ' setting matches no row and leaves RecipeText Nothing.
                SqlCommand.Parameters.Add("@AREA", SqlDbType.Int).Value = If(Me.[Class] Is Nothing, DBNull.Value, Me.[Class]("BC_AREA_NO"))

                DataTable = New DataTable
                DataAdapter = New SqlDataAdapter(SqlCommand)

                DataAdapter.Fill(DataTable)

                If DataTable.Rows.Count > 0 Then
                    Me.RecipeText = DataTable.Rows(0)
                End If


            End If

        End If

    End Sub

    Protected Overrides Sub LoadHistoricData()

        GetHistoricAuditData(Me.AuditHeader)

        Dim RecipeName = "??: ??"
        Dim ClassName = "??"
        Dim PhaseNo = "??"
        Dim PhaseName = "??"

        If Not Me.RecipeText Is Nothing Then RecipeName = Me.RecipeText("NO") & ": " & Me.RecipeText("TEXT_0")
        If Not Me.[Class] Is Nothing Then ClassName = Me.[Class]("TEXT_0")
        ' The step number comes from the step row, so it is shown whenever the first lookup
        ' succeeded, even if the rest failed. A full result reads like "12: Mixing - Reactor - 3:
        ' Heat", and a step found with no recipe gives "??: ?? - ?? - 3: ??".
        If Not Me.RecipePhase Is Nothing Then PhaseNo = Me.RecipePhase("NO")
        If Not Me.Phase Is Nothing Then PhaseName = Me.Phase("TEXT_0")

        Me.SetText(String.Format("{0} - {1} - {2}: {3}", RecipeName, ClassName, PhaseNo, PhaseName))

    End Sub


End Class
