' Defines the tokens found in report templates and how each one is turned into text. A token keeps
' the position of its match, and ResolveToken strips the braces and the <% %> delimiters before
' handing the remaining expression to the subclass. The subclass evaluates it with the
' ExpressionEvaluator. Failures do not propagate: they are recorded in Exceptions and replaced by
' text chosen by the failure behaviour. SimpleExpressionToken formats a single value, while
' IfExpressionToken spans from its if match to its end match and records whether the condition
' held.
Imports System.Text.RegularExpressions
Imports SeldaRio.ExpressionEvaluation

Namespace SeldaRio.BatchXpert.Reporting.Core
Public MustInherit Class ReportToken
	Protected MustOverride Function ResloveTokenConent(ByVal TokenContent As String, ByVal TokenParser As ExpressionEvaluator, ByVal TokenFailureBehaviour As ReportBase.EnumTokenFailureBehaviour) As String
	Public Shared Readonly TokenBegin As String = "<%"
	Public Shared Readonly TokenEnd As String = "%>"

	Public ReadOnly Property Index As Integer
		Get
			Return StartMatch.Index
		End Get
	End Property

	Public Overridable ReadOnly Property length As Integer
		Get
			Return StartMatch.Length
		End Get
	End Property

	Public ReadOnly Property Success As Boolean
		Get
			Return StartMatch.Success
		End Get
	End Property

	''' <summary>
	''' Collects errors caught in ResolveToken so callers can read them after rendering instead of
	''' rendering being aborted.
	''' </summary>
	Public ReadOnly Property Exceptions As New List(Of Exception)

	Public Property StartMatch As ReportBase.TokenPosition
	Private _UnresolvedText As String = Nothing
	''' <summary>
	''' An explicitly set value wins. Otherwise the matched text is trimmed and passed through
	''' EnsureStartsWith("{") and EnsureEndsWith("}"), so ResolveToken can strip the braces
	''' uniformly.
	''' </summary>
	Public Property UnresolvedText As String
		Get
			If _UnresolvedText IsNot Nothing Then Return _UnresolvedText
			Return StartMatch.Value.Trim.EnsureStartsWith("{").EnsureEndsWith("}")
		End Get
		Set(value As String)
			_UnresolvedText = value
		End Set
	End Property

	''' <summary>
	''' Empty until ResolveToken runs, and each call overwrites it.
	''' </summary>
	Public ReadOnly Property ResolvedText As String = ""

	Public Sub New(ByVal Match As ReportBase.TokenPosition)
		Me.StartMatch = Match
	End Sub

	Friend Function ResolveToken(ByVal TokenParser As ExpressionEvaluator, ByVal TokenFailureBehaviour As ReportBase.EnumTokenFailureBehaviour) As String
		' For example, "{<% Batch.BatchNo %>}" loses its braces, then "<%" and "%>", and is
		' trimmed to "Batch.BatchNo". TrimStart and TrimEnd remove every leading and trailing
		' brace, not just one.
		Dim TokenContent As String = UnresolvedText.TrimStart("{"c).TrimEnd("}"c)

		Try
			If TokenContent.StartsWith(ReportToken.TokenBegin) Then
				TokenContent = TokenContent.Substring(ReportToken.TokenBegin.Length)
			End If

			If TokenContent.EndsWith(ReportToken.TokenEnd) Then
				TokenContent = TokenContent.Substring(0, TokenContent.Length - ReportToken.TokenEnd.Length)
			End If

			TokenContent = TokenContent.Trim

			Me._ResolvedText = ResloveTokenConent(TokenContent, TokenParser, TokenFailureBehaviour)
		Catch ex As Exception
			' Reflection-based invocation wraps errors in TargetInvocationException, so the inner
			' exception is unwrapped to keep the real message.
			If TypeOf ex Is Reflection.TargetInvocationException And ex.InnerException IsNot Nothing Then ex = ex.InnerException
			Me.Exceptions.Add(New InvalidExpressionException("Error while Processing Token '" & TokenContent & "'; " & ex.Message, ex))
			' TokenContent here holds whatever the stripping had reached when the error occurred.
			' IgnoreToken and any unlisted behaviour both print that partly stripped expression.
			With TokenFailureBehaviour
				Select Case TokenFailureBehaviour
					Case ReportBase.EnumTokenFailureBehaviour.DeleteToken
						Me._ResolvedText = ""
					Case ReportBase.EnumTokenFailureBehaviour.IgnoreToken
						Me._ResolvedText = TokenContent
					Case ReportBase.EnumTokenFailureBehaviour.PrintError
						Me._ResolvedText = "Error: " & ex.GetType.Name
					Case ReportBase.EnumTokenFailureBehaviour.DebugMessage
						Me._ResolvedText = ex.Message
					Case ReportBase.EnumTokenFailureBehaviour.LongDebugMessage
						Me._ResolvedText = ex.ToString
					Case Else
						Me._ResolvedText = TokenContent
				End Select
			End With
		End Try

		Return ResolvedText
	End Function

	Public Overrides Function ToString() As String
		Return String.Format("{0}: {1}", Me.GetType.Name, UnresolvedText)
	End Function
End Class

Public Class SimpleExpressionToken
	Inherits ReportToken

	Public Sub New(ByVal Match As ReportBase.TokenPosition)
		MyBase.New(Match)
	End Sub

	Protected Overrides Function ResloveTokenConent(ByVal TokenContent As String, ByVal TokenParser As ExpressionEvaluator, ByVal TokenFailureBehaviour As ReportBase.EnumTokenFailureBehaviour) As String
		' Double and Single values print with at most two decimals and no trailing zeros, e.g.
		' 3.14159 gives "3.14" and 2.0 gives "2"; the decimal separator follows the current
		' culture. Other types use their own ToString.
		Dim Result = TokenParser.Parse(TokenContent).value

		If TypeOf Result Is Double Then
			Dim asDouble = CDbl(Result)
			Return asDouble.ToString("0.##")
		ElseIf TypeOf Result Is Single Then
			Dim asFloat = CSng(Result)
			Return asFloat.ToString("0.##")
		Else
			Return Result.ToString
		End If
	End Function
End Class


Public Class IfExpressionToken
	Inherits ReportToken

	Public Property EndMatch As ReportBase.TokenPosition
	Public ReadOnly Property IfValue As Boolean = False

	''' <summary>
	''' Covers the whole block from the start of the if match to the end of the end match, e.g.
	''' start 10 and an end match at 50 with length 9 give 49.
	''' </summary>
	Public Overrides ReadOnly Property length As Integer
		Get
			Return EndMatch.Index - StartMatch.Index + EndMatch.Length
		End Get
	End Property

	Public Sub New(ByVal IfMatch As ReportBase.TokenPosition, ByVal EndIfMatch As ReportBase.TokenPosition)
		MyBase.New(IfMatch)
		Me.EndMatch = EndIfMatch
	End Sub

	Protected Overrides Function ResloveTokenConent(TokenContent As String, TokenParser As ExpressionEvaluator, TokenFailureBehaviour As ReportBase.EnumTokenFailureBehaviour) As String
		' Throwing here, rather than returning, makes ResolveToken apply the failure behaviour to
		' an if without an end match.
		If Me.EndMatch Is Nothing Then Throw New InvalidOperationException("The If Statement is Unbalanced")

		' Removes a leading "if" keyword regardless of case, so "If x > 3" is evaluated as " x >
		' 3".
		If TokenContent.ToLower.StartsWith("if") Then
			TokenContent = TokenContent.Substring(2)
		End If

		Dim IfResult = TokenParser.Parse(TokenContent).value
		' A non-Boolean result, such as a number, is rejected rather than converted to a truth
		' value.
		If Not TypeOf IfResult Is Boolean Then
			Throw New InvalidOperationException("The If Statement must contain an Boolean expression")
		End If

		Me._IfValue = CBool(IfResult)

		If IfValue Then
			Return TokenContent
		Else
			Return ""
		End If
	End Function
End Class

End Namespace
