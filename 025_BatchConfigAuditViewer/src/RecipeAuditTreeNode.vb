' Labels an audited recipe row as "recipe number: recipe text - class". The constructor shows the
' recipe's own [TEXT_0] value from the audit details and starts the historic load.
' LoadHistoricData then fetches the recipe row as of the date from GetDateToConsider, its class by
' BC_CLASS_NO, and the recipe text matching the recipe number and the class's area. It then
' rebuilds the label with SetText. The class and text lookups run only when the recipe row was
' found, and the text lookup still runs when the class was not found.
Imports BatchConfig_AuditViewer.AuditTreeNode
Imports BatchConfig_AuditViewer.CValueListManager
Imports System.Data.SqlClient

Public Class RecipeAuditTreeNode
    Inherits AuditTreeNode

    Private [Class] As DataRow
    Private Recipe As DataRow
    Private RecipeText As DataRow

    Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)

        RefreshData()

    End Sub

    Private Sub RefreshData()
        Me.Text = GetRecipeName()
    End Sub

    ''' <summary>
    ''' GetRecipeName only forwards to GetParameterName, which does the work.
    ''' </summary>
    Private Function GetRecipeName()

        Return GetParameterName()

    End Function
    ''' <summary>
    ''' Takes the [TEXT_0] detail: the old value for a change or delete, the new value for an
    ''' insert, with the last match winning, and "??" otherwise; unlike the parameter node, it
    ''' returns the bare name with no placeholder prefix.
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

        ' Same name mapping as the other nodes: "[dbo].[BC_RECIPES]" becomes
        ' "[dbo].[BC_RECIPES_TableRecoveryRow]", queried by the audited primary key.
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

            Me.Recipe = DataTable.Rows(0)

            ' Classes are keyed by NO, so the recipe's BC_CLASS_NO is matched against that column.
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


            ' The recipe text is picked by two keys, the recipe's BC_RECIPE_NO and the class's
            ' BC_AREA_NO, so the class row has to be fetched first.
            SqlCommand = New SqlClient.SqlCommand("Select * from BC_RECIPE_TEXT_TableRecovery (@Date) where NO=@NO AND BC_AREA_NO=@AREA", SqlConnection)
            SqlCommand.CommandTimeout = 5 * SqlCommand.CommandTimeout
            SqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
            SqlCommand.Parameters.Add("@NO", SqlDbType.Int).Value = Me.Recipe("BC_RECIPE_NO")
            ' Without a class, @AREA is sent as DBNull; under SQL Server's default ANSI_NULLS
            ' setting, BC_AREA_NO = NULL matches no row, so RecipeText stays Nothing.
            SqlCommand.Parameters.Add("@AREA", SqlDbType.Int).Value = If(Me.[Class] Is Nothing, CObj(DBNull.Value), Me.[Class]("BC_AREA_NO"))

            DataTable = New DataTable
            DataAdapter = New SqlDataAdapter(SqlCommand)

            DataAdapter.Fill(DataTable)

            If DataTable.Rows.Count > 0 Then
                Me.RecipeText = DataTable.Rows(0)
            End If

        End If

    End Sub

    Protected Overrides Sub LoadHistoricData()

        GetHistoricAuditData(Me.AuditHeader)

        Dim RecipeName = "??: ??"
        Dim ClassName = "??"

        ' The recipe text's NO equals BC_RECIPE_NO through the filter; recipe 12 with text Mixing
        ' in class Reactor gives "12: Mixing - Reactor", and a missing text gives "??: ?? -
        ' Reactor".
        If Not Me.RecipeText Is Nothing Then RecipeName = Me.RecipeText("NO") & ": " & Me.RecipeText("TEXT_0")
        If Not Me.[Class] Is Nothing Then ClassName = Me.[Class]("TEXT_0")

        Me.SetText(String.Format("{0} - {1}", RecipeName, ClassName))

    End Sub

End Class
