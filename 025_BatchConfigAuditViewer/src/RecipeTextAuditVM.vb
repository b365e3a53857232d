' Names a recipe text audit entry as "<NO>: <text> - <area>" and replaces the raw STATUS and TYPE
' values in its audit details with enumeration names. The recipe text row is fetched by PrimaryKey
' from the audited table's recovery function at the audit's date. Its BC_AREA_NO then selects the
' area row, and that lookup runs only when the first one returned a row.
Imports SeldaRio.Commons
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.BxLanguageConverter
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class RecipeTextAuditVM
    Inherits AuditViewModelBase

    Public Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    Private Area As DataRow
    Private RecipeText As DataRow

    Private Shared Function IsSafeSqlName(Name As String) As Boolean
        Return Name IsNot Nothing AndAlso Regex.IsMatch(Name, "^[\w.]+$")
    End Function

    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)
        Dim TableName As String = AuditHeader.TableName.Replace("[", "").Replace("]", "")
        ' The table name is spliced into the SQL text, so after the brackets are removed, any
        ' character outside letters, digits, underscores and dots ends the lookup and leaves both
        ' rows as Nothing.
        If Not IsSafeSqlName(TableName) Then Exit Sub
        Dim Command As New SqlCommand("Select * from " & TableName & "_TableRecoveryRow (@Date,@ID) where ID = @ID")
        Command.CommandTimeout = 5 * Command.CommandTimeout
        Command.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Command.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey

        Dim DT = ExecuteHistoricalQuery(Command)
        If DT.Rows.Count > 0 Then
            RecipeText = DT.Rows(0)

            Command = New SqlCommand("Select * from BC_AREAS_TableRecoveryRow (@Date,@No) where NO = @NO")
            Command.CommandTimeout = 5 * Command.CommandTimeout
            Command.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            Command.Parameters.Add("@NO", SqlDbType.Int).Value = RecipeText.Item("BC_AREA_NO")

            DT = ExecuteHistoricalQuery(Command)
            If DT.Rows.Count > 0 Then Area = DT.Rows(0)
        End If

    End Sub

    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(AuditHeader)
        Dim RecipeTextName As String = "??: ??"
        ' Placeholders remain for rows that are not found; no rows at all gives "??: ?? - ??".
        Dim AreaName As String = "??"
        If Not RecipeText Is Nothing Then RecipeTextName = RecipeText.Item("NO") & ": " & RecipeText.Item(GetLangFiledName)
        If Not Area Is Nothing Then AreaName = Area.Item(GetLangFiledName)
        Name = String.Format("{0} - {1}", RecipeTextName, AreaName)
    End Sub

    ''' <summary>
    ''' Runs the base inspection first. It then replaces both the old and new values of the two
    ''' enumeration-backed columns with what ResolveValueAsEnumeration returns for EnumRecipeStatus
    ''' or EnumBatchType. Other columns keep the values the base inspection left.
    ''' </summary>
    Protected Overrides Sub InspectAuditDetail(AuditDetail As AuditDetail)
        MyBase.InspectAuditDetail(AuditDetail)
        If AuditDetail.ColumnName = "[STATUS]" Then
            AuditDetail.NewValue = ResolveValueAsEnumeration(GetType(EnumRecipeStatus), AuditDetail.NewValue)
            AuditDetail.OldValue = ResolveValueAsEnumeration(GetType(EnumRecipeStatus), AuditDetail.OldValue)
        End If
        If AuditDetail.ColumnName = "[TYPE]" Then
            AuditDetail.NewValue = ResolveValueAsEnumeration(GetType(EnumBatchType), AuditDetail.NewValue)
            AuditDetail.OldValue = ResolveValueAsEnumeration(GetType(EnumBatchType), AuditDetail.OldValue)
        End If
    End Sub

End Class
