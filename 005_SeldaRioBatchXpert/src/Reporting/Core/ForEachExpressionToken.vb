' Represents a foreach block in a report template. The token spans from the opening foreach match
' through its end match. Resolving its content splits out the loop variable name and the
' collection expression, evaluates that expression and keeps the resulting enumerable in
' ForEachValue.
Namespace SeldaRio.BatchXpert.Reporting.Core
' ReSharper disable once CheckNamespace
Public Class ForEachExpressionToken
    Inherits ReportToken
    Public Property EndMatch As ReportBase.TokenPosition
    Public ReadOnly Property ForEachValue As IEnumerable
    Public Overrides ReadOnly Property length As Integer
        Get
            ' The length covers the whole block including the end marker: with StartMatch.Index
            ' 10, EndMatch.Index 50 and EndMatch.Length 12 it is 50 - 10 + 12 = 52.
            Return EndMatch.Index - StartMatch.Index + EndMatch.Length
        End Get
    End Property
    Public Sub New(ByVal forEachMatch As ReportBase.TokenPosition, ByVal EndForEachMAtch As ReportBase.TokenPosition)
        MyBase.New(forEachMatch)
        Me._EndMatch = EndForEachMAtch
    End Sub

    Protected Overrides Function ResloveTokenConent(ByVal TokenContent As String, ByVal TokenParser As SeldaRio.ExpressionEvaluation.ExpressionEvaluator, ByVal TokenFailureBehaviour As ReportBase.EnumTokenFailureBehaviour) As String
        If EndMatch Is Nothing Then Throw New InvalidOperationException("The for Each Statement is Unbalanced")
        ' The keyword check ignores case, so "ForEach" also matches, and the seven characters of
        ' the keyword are dropped.
        If TokenContent.ToLower.StartsWith("foreach") Then TokenContent = TokenContent.Substring(7)
        ' The search is case-sensitive and needs the surrounding spaces: for "foreach Row in Rows"
        ' the remainder " Row in Rows" gives index 4, the name "Row" and the expression "Rows".
        ' Without " in ", the name stays Item and the whole remainder is parsed.
        Dim InKeyWordIndex As Integer = TokenContent.IndexOf(" in ")
        Dim LoopVariableName As String = "Item"
        If InKeyWordIndex >= 0 Then
            LoopVariableName = TokenContent.Remove(InKeyWordIndex).Trim
            TokenContent = TokenContent.Substring(InKeyWordIndex + 4)
        End If
        Dim op As SeldaRio.ExpressionEvaluation.Core.opCode = TokenParser.Parse(TokenContent)
        If op Is Nothing Then Throw New InvalidOperationException("The for each Statement is invalid")
        Dim Value As Object = op.value
        _ForEachValue = TryCast(Value, IEnumerable)
        If ForEachValue Is Nothing Then Throw New InvalidOperationException("The for each Statement must an list of Objects")
        ' Returns the loop variable name rather than rendered text; the collection is exposed
        ' through ForEachValue.
        Return LoopVariableName
    End Function
End Class
End Namespace
