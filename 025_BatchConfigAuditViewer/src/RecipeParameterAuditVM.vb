' Names a recipe-parameter audit entry and, during the background load, rebuilds the recipe path
' it belonged to around the audit time. GetName gives a short interim name and starts the load;
' LoadHistoricData then walks a chain of historic lookups from the audited row to its parameter,
' step phase, recipe, class, phase and recipe text, keeps each row in a field, and replaces Name
' with the full path. The base class then calls InspectAuditDetail, which uses the loaded
' enumeration values to turn numeric values into their texts.
Imports SeldaRio.BatchXpert
Public Class RecipeParameterAuditVM
    Inherits AuditViewModelBase
    ''' <summary>
    ''' Rows filled by GetHistoricAuditData; each stays Nothing when its lookup, or one it depends
    ''' on, finds no row.
    ''' </summary>
    Dim Parameter As DataRow
    Dim Phase As DataRow
    Dim [Class] As DataRow
    Dim Recipe As DataRow
    Dim RecipeText As DataRow
    Dim RecipePhase As DataRow
    Public RecipeParameter As DataRow
    Dim EnumerationValues As DataTable
    Public Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)

    End Sub
    ''' <summary>
    ''' Interim name shown until the load finishes: "[CODE]" 7 and "[TEXT_0]" "Speed" give "7 -
    ''' Speed", with "??" for a missing part; old values serve updates and deletes, new values
    ''' inserts.
    ''' </summary>
    Protected Overrides Function GetName() As String
        Dim RecipeParamNo As String = "??"
        Dim ParameterCode As String = "??"

        If AuditAction = AuditActions.Update Then
            For Each Detail As AuditDetail In AuditHeader.AuditDetails
                If Detail.ColumnName = "[TEXT_0]" Then ParameterCode = Detail.OldValue
                If Detail.ColumnName = "[CODE]" Then RecipeParamNo = Detail.OldValue
            Next
        ElseIf AuditAction = AuditActions.Delete Then
            For Each Detail As AuditDetail In AuditHeader.AuditDetails
                If Detail.ColumnName = "[TEXT_0]" Then ParameterCode = Detail.OldValue
                If Detail.ColumnName = "[CODE]" Then RecipeParamNo = Detail.OldValue
            Next
        ElseIf AuditAction = AuditActions.New Then
            For Each Detail As AuditDetail In AuditHeader.AuditDetails
                If Detail.ColumnName = "[TEXT_0]" Then ParameterCode = Detail.NewValue
                If Detail.ColumnName = "[CODE]" Then RecipeParamNo = Detail.NewValue
            Next
        End If

        BeginLoadHistoricData()

        Return RecipeParamNo & " - " & ParameterCode
    End Function
    ''' <summary>
    ''' Runs after LoadHistoricData; only [VAL] details of a parameter whose BC_PARAM_TYPE is 4 are
    ''' changed, and only when enumeration values were loaded.
    ''' </summary>
    Protected Overrides Sub InspectAuditDetail(ByVal AuditDetail As AuditDetail)
        Call MyBase.InspectAuditDetail(AuditDetail)

        If AuditDetail.ColumnName = "[VAL]" AndAlso Parameter IsNot Nothing AndAlso EnumerationValues IsNot Nothing AndAlso CInt(Parameter("BC_PARAM_TYPE")) = 4 Then 'enumerated parameter
            'if enumerated use the enum text
            If IsNumeric(AuditDetail.NewValue) Then
                Dim s = EnumerationValues.Select(String.Format("VAL = {0}", AuditDetail.NewValue))

                If s.Count > 0 Then
                    AuditDetail.NewValue = CStr(s(0)(BxLanguageConverter.GetLangFiledName()))
                    'all enumeration values MUST have matchig text
                End If
            End If
            If IsNumeric(AuditDetail.OldValue) Then
                Dim s = EnumerationValues.Select(String.Format("VAL = {0}", AuditDetail.OldValue))
                If s.Count > 0 Then
                    AuditDetail.OldValue = CStr(s(0)(BxLanguageConverter.GetLangFiledName()))
                    'all enumeration values MUST have matchig text
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each step needs the row found by the step before it, so a missing row ends the chain there;
    ''' query errors propagate to the base class, which logs them.
    ''' </summary>
    Private Sub GetHistoricAuditData(ByVal AuditHeader As AuditHeader)
        'Load the Parameter from BC_RECIPE_PARAMS and then the parameter from BC_RECIPE_PARAMS and then the phase

        Dim SqlQuery = New System.Data.SqlClient.SqlCommand("Select * from " + AuditHeader.TableName.Replace("[", "").Replace("]", "") + "_TableRecoveryRow (@Date,@ID) where ID = @ID")
        ' Raises the default 30-second command timeout fivefold, to 150 seconds; each query below
        ' does the same.
        SqlQuery.CommandTimeout *= 5
        ' GetDateToConsider depends only on the header, so every query in the chain uses the same
        ' shifted time.
        SqlQuery.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        SqlQuery.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        Dim tbl = ExecuteHistoricalQuery(SqlQuery)

        If tbl.Rows.Count > 0 Then
            RecipeParameter = tbl.Rows(0)

            SqlQuery = New System.Data.SqlClient.SqlCommand("Select * from BC_PARAMS_TableRecoveryRow (@Date,@ID) where ID = @ID")
            SqlQuery.CommandTimeout *= 5
            SqlQuery.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            SqlQuery.Parameters.Add("@ID", SqlDbType.Int).Value = RecipeParameter("BC_PARAM_ID")
            tbl = ExecuteHistoricalQuery(SqlQuery)
            If tbl.Rows.Count > 0 Then Parameter = tbl.Rows(0)
            ' Enumeration values are fetched only for parameter type 4, the type
            ' InspectAuditDetail treats as enumerated.
            If Parameter IsNot Nothing AndAlso CInt(Parameter("BC_PARAM_TYPE")) = 4 Then
                ' Returns every row of the enumeration numbered BC_ENUM_NO, so the whole table is
                ' kept rather than one row.
                SqlQuery = New System.Data.SqlClient.SqlCommand("Select * from BC_ENUM_VALS_TableRecovery (@Date) where BC_ENUM_NO = @ID")
                SqlQuery.CommandTimeout *= 5
                SqlQuery.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                SqlQuery.Parameters.Add("@ID", SqlDbType.Int).Value = Parameter("BC_ENUM_NO")
                EnumerationValues = ExecuteHistoricalQuery(SqlQuery)
            End If

            SqlQuery = New System.Data.SqlClient.SqlCommand("Select * from BC_STEP_PHASES_TableRecoveryRow (@Date,@ID) where ID = @ID")
            SqlQuery.CommandTimeout *= 5
            SqlQuery.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            SqlQuery.Parameters.Add("@ID", SqlDbType.Int).Value = RecipeParameter("BC_STEP_PHASE_ID")
            tbl = ExecuteHistoricalQuery(SqlQuery)
            If tbl.Rows.Count > 0 Then
                RecipePhase = tbl.Rows(0)

                SqlQuery = New System.Data.SqlClient.SqlCommand("Select * from BC_RECIPES_TableRecoveryRow (@Date,@ID) where ID = @ID")
                SqlQuery.CommandTimeout *= 5
                SqlQuery.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                SqlQuery.Parameters.Add("@ID", SqlDbType.Int).Value = RecipePhase("BC_RECIPE_ID")
                tbl = ExecuteHistoricalQuery(SqlQuery)


                If tbl.Rows.Count > 0 Then
                    Recipe = tbl.Rows(0)

                    ' Classes are matched on NO through BC_CLASS_NO rather than on ID.
                    SqlQuery = New System.Data.SqlClient.SqlCommand("Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO")
                    SqlQuery.CommandTimeout *= 5
                    SqlQuery.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                    SqlQuery.Parameters.Add("@NO", SqlDbType.Int).Value = Recipe("BC_CLASS_NO")
                    tbl = ExecuteHistoricalQuery(SqlQuery)
                    If tbl.Rows.Count > 0 Then [Class] = tbl.Rows(0)

                    SqlQuery = New System.Data.SqlClient.SqlCommand("Select * from BC_PHASES_TableRecoveryRow (@Date,@ID) where ID = @ID")
                    SqlQuery.CommandTimeout *= 5
                    SqlQuery.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                    SqlQuery.Parameters.Add("@ID", SqlDbType.Int).Value = RecipePhase("BC_PHASE_ID")
                    tbl = ExecuteHistoricalQuery(SqlQuery)
                    If tbl.Rows.Count > 0 Then Phase = tbl.Rows(0)

                    SqlQuery = New System.Data.SqlClient.SqlCommand("Select * from BC_RECIPE_TEXT_TableRecovery (@Date) where NO=@NO AND BC_AREA_NO=@AREA")
                    SqlQuery.CommandTimeout *= 5
                    SqlQuery.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                    SqlQuery.Parameters.Add("@NO", SqlDbType.Int).Value = Recipe("BC_RECIPE_NO")
                    ' The recipe text is keyed by recipe number and the class's area; when no
                    ' class row was found the area is sent as NULL.
                    SqlQuery.Parameters.Add("@AREA", SqlDbType.Int).Value = If([Class] IsNot Nothing, [Class]("BC_AREA_NO"), DBNull.Value)
                    tbl = ExecuteHistoricalQuery(SqlQuery)
                    If tbl.Rows.Count > 0 Then RecipeText = tbl.Rows(0)

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Name is replaced on the worker thread before the base class raises HistoricDataLoaded.
    ''' </summary>
    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(AuditHeader)

        Dim RecipeName = "??: ??"
        Dim ClassName = "??"
        Dim StepNo = "??"
        Dim PhaseName = "??"
        Dim ParameterName = "??"
        If RecipeText IsNot Nothing Then RecipeName = RecipeText("NO") & ": " & RecipeText(BxLanguageConverter.GetLangFiledName())
        If [Class] IsNot Nothing Then ClassName = [Class](BxLanguageConverter.GetLangFiledName())
        If RecipePhase IsNot Nothing Then StepNo = RecipePhase("NO")
        If Phase IsNot Nothing Then PhaseName = Phase(BxLanguageConverter.GetLangFiledName())
        If Parameter IsNot Nothing Then ParameterName = Parameter(BxLanguageConverter.GetLangFiledName())

        ' Unresolved parts keep "??"; recipe 12 "Batch A", class "Mix", step 3, phase "Dose" and
        ' parameter "Speed" give "12: Batch A - Mix - 3: Dose -Speed".
        Name = $"{RecipeName} - {ClassName} - {StepNo}: {PhaseName} -{ParameterName}"
    End Sub
End Class
