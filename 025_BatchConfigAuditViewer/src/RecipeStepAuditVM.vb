' Builds a readable name for an audited recipe step from the rows as they stood at the audit's
' date, read through table-recovery functions. LoadHistoricData overrides the base hook: it runs
' the lookup chain in GetHistoricAuditData, then writes the combined text into Name. Each lookup
' uses keys from the row before it, so a missing step row stops the whole chain, and any row not
' found is shown as "??".
Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert

Public Class RecipeStepAuditVM
    Inherits AuditViewModelBase

    ''' <summary>
    ''' Each row is filled by GetHistoricAuditData and stays Nothing when its query returns no row.
    ''' </summary>
    Private Phase As DataRow
    Private [Class] As DataRow
    Private Recipe As DataRow
    Private RecipeText As DataRow
    Private RecipePhase As DataRow

    Public Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    ''' <summary>
    ''' Runs the lookups in order: the step row by the header's primary key, its recipe by
    ''' BC_RECIPE_ID, then the class by the recipe's BC_CLASS_NO, the phase by BC_PHASE_ID, and the
    ''' text by the recipe's BC_RECIPE_NO and the class's area. Brackets are removed from the table
    ''' name before the function suffix is added.
    ''' </summary>
    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)

        'And now get the record from the history....
        Dim cmd As New SqlClient.SqlCommand("Select * from " & AuditHeader.TableName.Replace("[", "").Replace("]", "") & "_TableRecoveryRow (@Date,@ID) where ID = @ID")
        cmd.CommandTimeout = 5 * cmd.CommandTimeout
        cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        cmd.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        Dim dt As DataTable = ExecuteHistoricalQuery(cmd)
        ' Without the step row there is no recipe or phase key, so no other query runs.
        If dt.Rows.Count > 0 Then
            Me.RecipePhase = dt.Rows(0)
            cmd = New SqlClient.SqlCommand("Select * from BC_RECIPES_TableRecoveryRow (@Date,@ID) where ID = @ID")
            cmd.CommandTimeout = 5 * cmd.CommandTimeout
            cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            cmd.Parameters.Add("@ID", SqlDbType.Int).Value = Me.RecipePhase("BC_RECIPE_ID")
            dt = ExecuteHistoricalQuery(cmd)
            If dt.Rows.Count > 0 Then
                Me.Recipe = dt.Rows(0)
                cmd = New SqlClient.SqlCommand("Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO")
                cmd.CommandTimeout = 5 * cmd.CommandTimeout
                cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                cmd.Parameters.Add("@NO", SqlDbType.Int).Value = Me.Recipe("BC_CLASS_NO")
                dt = ExecuteHistoricalQuery(cmd)
                ' A missing class does not stop the phase and text queries below.
                If dt.Rows.Count > 0 Then
                    Me.Class = dt.Rows(0)
                End If

                cmd = New SqlClient.SqlCommand("Select * from BC_PHASES_TableRecoveryRow (@Date,@ID) where ID = @ID")
                cmd.CommandTimeout = 5 * cmd.CommandTimeout
                cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                cmd.Parameters.Add("@ID", SqlDbType.Int).Value = Me.RecipePhase("BC_PHASE_ID")
                dt = ExecuteHistoricalQuery(cmd)
                If dt.Rows.Count > 0 Then
                    Me.Phase = dt.Rows(0)
                End If

                cmd = New SqlClient.SqlCommand("Select * from BC_RECIPE_TEXT_TableRecovery (@Date) where NO=@NO AND BC_AREA_NO=@AREA")
                cmd.CommandTimeout = 5 * cmd.CommandTimeout
                cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                cmd.Parameters.Add("@NO", SqlDbType.Int).Value = Me.Recipe("BC_RECIPE_NO")
                ' With no class row, the area is sent as DBNull instead of reading a column from
                ' Nothing.
                cmd.Parameters.Add("@AREA", SqlDbType.Int).Value = If(Me.Class Is Nothing, DBNull.Value, Me.Class("BC_AREA_NO"))
                dt = ExecuteHistoricalQuery(cmd)
                If dt.Rows.Count > 0 Then
                    Me.RecipeText = dt.Rows(0)
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Fills each display text from the language-dependent column chosen by BxLanguageConverter,
    ''' except the two numbers.
    ''' </summary>
    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(AuditHeader)
        ' If no row is found at all, Name becomes "??: ?? - ?? - ??: ??".
        Dim sRecipeText As String = "??: ??"
        Dim sClass As String = "??"
        Dim sRecipePhase As String = "??"
        Dim sPhase As String = "??"
        If Me.RecipeText IsNot Nothing Then
            sRecipeText = CStr(Me.RecipeText("NO") & ": " & Me.RecipeText(BxLanguageConverter.GetLangFiledName()))
        End If
        If Me.Class IsNot Nothing Then
            sClass = Me.Class(BxLanguageConverter.GetLangFiledName())
        End If
        If Me.RecipePhase IsNot Nothing Then
            sRecipePhase = Me.RecipePhase("NO")
        End If
        If Me.Phase IsNot Nothing Then
            sPhase = Me.Phase(BxLanguageConverter.GetLangFiledName())
        End If
        ' For example, a text row with NO 12 and text "Mix", class "Line", step NO 3 and phase
        ' "Heat" gives "12: Mix - Line - 3: Heat".
        Name = String.Format("{0} - {1} - {2}: {3}", sRecipeText, sClass, sRecipePhase, sPhase)
    End Sub

End Class
