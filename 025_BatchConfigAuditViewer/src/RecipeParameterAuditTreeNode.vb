' Labels a tree node for an audit entry on a recipe parameter. It first shows "code - text" from
' the audit details, then, once history is loaded, a line naming the recipe, class, step, phase
' and parameter. GetHistoricAuditData walks from the recipe-parameter row to its parameter and its
' step phase. From the step phase it reaches the recipe and phase, and from the recipe the class
' and then, through the class's area, the recipe text. Each lookup reads the row as it stood at
' the date GetDateToConsider returns. The rows are kept in fields for LoadHistoricData, which
' shows "??" for any that were not found.
Imports System.Data.SqlClient
Public Class RecipeParameterAuditTreeNode
    Inherits AuditTreeNode

    Private Parameter As DataRow
    Private Phase As DataRow
    Private [Class] As DataRow
    Private Recipe As DataRow
    Private RecipeText As DataRow
    Private RecipePhase As DataRow
    ''' <summary>
    ''' Root of the lookup chain; every other row is reached through keys held by it or by rows
    ''' found from it.
    ''' </summary>
    Private RecipeParameter As DataRow

    Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
        RefreshData()
    End Sub

    Private Sub RefreshData()
        Me.Text = GetRecipeName()
    End Sub

    ''' <summary>
    ''' Returns only the parameter label; the recipe part is filled in later by LoadHistoricData.
    ''' </summary>
    Private Function GetRecipeName()
        Return GetParameterName()
    End Function

    Private Function GetParameterName()
        ' CODE goes to tmpPhase and TEXT_0 to tmpCode, so a new entry with CODE 5 and TEXT_0 Speed
        ' is first shown as "5 - Speed".
        Dim tmpPhase As String = "??"
        Dim tmpCode As String = "??"
        If AuditAction = AuditActions.Change Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    tmpCode = detail.OldValue
                End If
                If detail.ColumnName = "[CODE]" Then
                    tmpPhase = detail.OldValue
                End If
            Next
        ElseIf AuditAction = AuditActions.Delete Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    tmpCode = detail.OldValue
                End If
                If detail.ColumnName = "[CODE]" Then
                    tmpPhase = detail.OldValue
                End If
            Next
        ElseIf AuditAction = AuditActions.[New] Then
            For Each detail As AuditDetail In AuditHeader.AuditDetails
                If detail.ColumnName = "[TEXT_0]" Then
                    tmpCode = detail.NewValue
                End If
                If detail.ColumnName = "[CODE]" Then
                    tmpPhase = detail.NewValue
                End If
            Next
        End If
        ' Recipe, class and phase exist only in history, so the load is requested whatever the
        ' action was.
        Me.BeginLoadHistoricData()
        Return tmpPhase & " - " & tmpCode
    End Function

    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)
        Dim Con As New SqlClient.SqlConnection("Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\GALDATIA")
        Dim Cmd As New SqlCommand("Select * from " & New String(AuditHeader.TableName.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c).ToArray()) & "_TableRecoveryRow (@Date,@ID) where ID = @ID", Con)
        Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
        Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Cmd.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        Dim Tbl = New DataTable
        Dim Adp = New SqlClient.SqlDataAdapter(Cmd)
        Adp.Fill(Tbl)
        ' Without the recipe-parameter row nothing else is queried, since every later key comes
        ' from it.
        If Tbl.Rows.Count > 0 Then
            RecipeParameter = Tbl.Rows.Item(0)

            ' This lookup does not gate the rest: if it finds nothing, Parameter stays Nothing and
            ' the step-phase lookup still runs.
            Cmd = New SqlCommand("Select * from BC_PARAMS_TableRecoveryRow (@Date,@ID) where ID = @ID", Con)
            Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
            Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            Cmd.Parameters.Add("@ID", SqlDbType.Int).Value = RecipeParameter.Item("BC_PARAM_ID")
            Tbl = New DataTable
            Adp = New SqlClient.SqlDataAdapter(Cmd)
            Adp.Fill(Tbl)
            If Tbl.Rows.Count > 0 Then
                Parameter = Tbl.Rows.Item(0)
            End If

            Cmd = New SqlCommand("Select * from BC_STEP_PHASES_TableRecoveryRow (@Date,@ID) where ID = @ID", Con)
            Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
            Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            Cmd.Parameters.Add("@ID", SqlDbType.Int).Value = RecipeParameter.Item("BC_STEP_PHASE_ID")
            Tbl = New DataTable
            Adp = New SqlClient.SqlDataAdapter(Cmd)
            Adp.Fill(Tbl)
            ' Recipe, class, phase and recipe text all depend on the step phase, so they are
            ' fetched only when it was found.
            If Tbl.Rows.Count > 0 Then
                RecipePhase = Tbl.Rows.Item(0)

                Cmd = New SqlCommand("Select * from BC_RECIPES_TableRecoveryRow (@Date,@ID) where ID = @ID", Con)
                Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
                Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                Cmd.Parameters.Add("@ID", SqlDbType.Int).Value = RecipePhase.Item("BC_RECIPE_ID")
                Tbl = New DataTable
                Adp = New SqlClient.SqlDataAdapter(Cmd)
                Adp.Fill(Tbl)
                If Tbl.Rows.Count > 0 Then
                    Recipe = Tbl.Rows.Item(0)

                    ' The class is queried before the recipe text because the text query needs the
                    ' class's BC_AREA_NO.
                    Cmd = New SqlCommand("Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO", Con)
                    Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
                    Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                    Cmd.Parameters.Add("@NO", SqlDbType.Int).Value = Recipe.Item("BC_CLASS_NO")
                    Tbl = New DataTable
                    Adp = New SqlClient.SqlDataAdapter(Cmd)
                    Adp.Fill(Tbl)
                    If Tbl.Rows.Count > 0 Then
                        [Class] = Tbl.Rows.Item(0)
                    End If

                    ' The phase key comes from the step-phase row, not from the recipe, and this
                    ' lookup runs even when no class was found.
                    Cmd = New SqlCommand("Select * from BC_PHASES_TableRecoveryRow (@Date,@ID) where ID = @ID", Con)
                    Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
                    Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                    Cmd.Parameters.Add("@ID", SqlDbType.Int).Value = RecipePhase.Item("BC_PHASE_ID")
                    Tbl = New DataTable
                    Adp = New SqlClient.SqlDataAdapter(Cmd)
                    Adp.Fill(Tbl)
                    If Tbl.Rows.Count > 0 Then
                        Phase = Tbl.Rows.Item(0)
                    End If


                    ' This recovery function takes only the date, so the recipe number and area
                    ' are filtered in the WHERE, and only the first matching row is used.
                    Cmd = New SqlCommand("Select * from BC_RECIPE_TEXT_TableRecovery (@Date) where NO=@NO AND BC_AREA_NO=@AREA", Con)
                    Cmd.CommandTimeout = 5 * Cmd.CommandTimeout
                    Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                    Cmd.Parameters.Add("@NO", SqlDbType.Int).Value = Recipe.Item("BC_RECIPE_NO")
                    ' With no class, the area is sent as NULL. Under SQL Server's default
                    ' ANSI_NULLS, "= NULL" matches no row, so RecipeText stays Nothing and the
                    ' recipe part shows "??: ??".
                    Cmd.Parameters.Add("@AREA", SqlDbType.Int).Value = If([Class] IsNot Nothing, [Class].Item("BC_AREA_NO"), DBNull.Value)
                    Tbl = New DataTable
                    Adp = New SqlClient.SqlDataAdapter(Cmd)
                    Adp.Fill(Tbl)
                    If Tbl.Rows.Count > 0 Then
                        RecipeText = Tbl.Rows.Item(0)
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(Me.AuditHeader)
        ' The default already has the "number: text" shape of the recipe part.
        Dim tmpRecipe As String = "??: ??"
        Dim tmpClassName As String = "??"
        Dim tmpStepCode As String = "??"
        Dim tmpStepName As String = "??"
        Dim tmpParameterName As String = "??"
        If RecipeText IsNot Nothing Then
            tmpRecipe = RecipeText.Item("NO") & ": " & RecipeText.Item("TEXT_0")
        End If

        If [Class] IsNot Nothing Then
            tmpClassName = [Class].Item("TEXT_0")
        End If

        If RecipePhase IsNot Nothing Then
            ' The step code is the step-phase row's NO and is shown just before the phase name.
            tmpStepCode = RecipePhase.Item("NO")
        End If

        If [Phase] IsNot Nothing Then
            tmpStepName = [Phase].Item("TEXT_0")
        End If

        If [Parameter] IsNot Nothing Then
            tmpParameterName = [Parameter].Item("TEXT_0")
        End If
        ' Example: recipe text NO 12 and TEXT_0 Mix, class Dryer, step-phase NO 3, phase Heat and
        ' parameter Temp give "12: Mix - Dryer - 3: Heat -Temp".
        Me.SetText(String.Format("{0} - {1} - {2}: {3} -{4}", tmpRecipe, tmpClassName, tmpStepCode, tmpStepName, tmpParameterName))
    End Sub

End Class
