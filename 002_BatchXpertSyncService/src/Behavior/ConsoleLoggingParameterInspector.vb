' Prints every dispatched operation call to the console. BeforeCall writes a blank line, then the
' operation name and each input in yellow, and AfterCall writes the return value in green. Both
' prefix the endpoint path and the session ID taken from the current OperationContext.
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel

Namespace Behavior
	Friend NotInheritable Class ConsoleLoggingParameterInspector
		Implements IParameterInspector
		Public Sub AfterCall(operationName As String, outputs() As Object, returnValue As Object, correlationState As Object) Implements IParameterInspector.AfterCall
			Dim ReturnString As String = GetServiceEndpointName() & ": " & GetSessionID() & ": Return: " & operationName & " Return Value: "
			If Not returnValue Is Nothing Then
				ReturnString &= returnValue.ToString
			Else
				ReturnString &= "Nothing"
			End If
			Console.ForegroundColor = ConsoleColor.Green
			Console.WriteLine(ReturnString)
			Console.ResetColor()
		End Sub

		Public Function BeforeCall(operationName As String, inputs() As Object) As Object Implements IParameterInspector.BeforeCall
			Dim LoggingString As String = GetServiceEndpointName() & ": " & GetSessionID() & ": Enter: " & operationName & " with Parameters "
			' Every input, including the first, is preceded by ", ", and a null input prints as
			' Nothing.
			For Each i In inputs
				If Not i Is Nothing Then
					LoggingString &= ", " & i.ToString
				Else
					LoggingString &= ", Nothing"
				End If
			Next
			Console.WriteLine()
			Console.ForegroundColor = ConsoleColor.Yellow
			Console.WriteLine(LoggingString)
			Console.ResetColor()

			' No correlation state is needed, so AfterCall receives Nothing in correlationState.
			Return Nothing
		End Function

		''' <summary>
		''' Keeps the second semicolon-separated part, so "abc;def;ghi" gives "def". An ID without a
		''' semicolon is returned whole.
		''' </summary>
		Private Function GetSessionID() As String
			If OperationContext.Current.SessionId IsNot Nothing Then
				If OperationContext.Current.SessionId.Contains(";") Then
					Return Split(OperationContext.Current.SessionId, ";")(1)
				Else
					Return OperationContext.Current.SessionId
				End If
			Else
				Return "Unknown Session"
			End If
		End Function

		Private Function GetServiceEndpointName() As String
			If OperationContext.Current Is Nothing Then
				Return ""
			End If
			Return OperationContext.Current.EndpointDispatcher.EndpointAddress.Uri.AbsolutePath
		End Function
	End Class
End Namespace
