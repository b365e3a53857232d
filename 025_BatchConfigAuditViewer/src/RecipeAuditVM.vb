' Names a recipe audit entry as "<text number>: <text> - <class>" by chaining three historic
' lookups at the audit's date. The recipe row, found by PrimaryKey in the audited table's recovery
' function, supplies BC_CLASS_NO for the class row and BC_RECIPE_NO for the recipe text. The
' recipe text lookup also needs the class's BC_AREA_NO. Each step runs only when the step before
' it returned a row.
Imports SeldaRio.Commons
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.BxLanguageConverter
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class RecipeAuditVM
    Inherits AuditViewModelBase

    Public Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    Private [Class] As DataRow
    Private Recipe As DataRow
    Private RecipeText As DataRow

    Private Shared Function IsSafeSqlName(Name As String) As Boolean
        Return Name IsNot Nothing AndAlso Regex.IsMatch(Name, "^[\w.]+$")
    End Function

    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)
        ' Brackets are stripped before the table name goes into the function name. A name with
        ' characters other than letters, digits, underscores or dots stops all three lookups.
        Dim TableName As String = AuditHeader.TableName.Replace("[", "").Replace("]", "")
        If Not IsSafeSqlName(TableName) Then Exit Sub
        Dim Command As New SqlCommand("Select * from " & TableName & "_TableRecoveryRow (@Date,@ID) where ID = @ID")
        Command.CommandTimeout = 5 * Command.CommandTimeout
        Command.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Command.Parameters.Add("@ID", SqlDbType.Int).Value = AuditHeader.PrimaryKey

        Dim DT = ExecuteHistoricalQuery(Command)
        If DT.Rows.Count > 0 Then
            Recipe = DT.Rows(0)

            Command = New SqlCommand("Select * from BC_CLASSES_TableRecoveryRow (@Date,@No) where NO = @NO")
            Command.CommandTimeout = 5 * Command.CommandTimeout
            Command.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            Command.Parameters.Add("@NO", SqlDbType.Int).Value = Recipe.Item("BC_CLASS_NO")

            DT = ExecuteHistoricalQuery(Command)
            If DT.Rows.Count > 0 Then [Class] = DT.Rows(0)

            If Not [Class] Is Nothing Then
                ' Recipe text is matched by recipe number and area together, so the class row must
                ' be found first; without it, RecipeText stays Nothing.
                Command = New SqlCommand("Select * from BC_RECIPE_TEXT_TableRecovery (@Date) where NO=@NO AND BC_AREA_NO=@AREA")
                Command.CommandTimeout = 5 * Command.CommandTimeout
                Command.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
                Command.Parameters.Add("@NO", SqlDbType.Int).Value = Recipe.Item("BC_RECIPE_NO")
                Command.Parameters.Add("@AREA", SqlDbType.Int).Value = [Class].Item("BC_AREA_NO")

                DT = ExecuteHistoricalQuery(Command)
                If DT.Rows.Count > 0 Then RecipeText = DT.Rows(0)
            End If

        End If
    End Sub

    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(AuditHeader)
        ' Missing rows leave placeholders. For example, a class that is found with no matching
        ' text gives "??: ?? - <class name>".
        Dim RecipeTextName As String = "??: ??"
        Dim ClassName As String = "??"
        If Not RecipeText Is Nothing Then RecipeTextName = RecipeText.Item("NO") & ": " & RecipeText.Item(GetLangFiledName)
        If Not [Class] Is Nothing Then ClassName = [Class].Item(GetLangFiledName)
        Name = String.Format("{0} - {1}", RecipeTextName, ClassName)
    End Sub

End Class
