' Writes each dispatched operation call to a SeldaRio logger at Debug level. BeforeCall logs the
' session ID, the operation name and the inputs, and AfterCall logs the return value. The logger
' is created on the first call and named after that call's endpoint path.
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel
Imports SeldaRio.Logging

Namespace Behavior
	Friend NotInheritable Class LoggingParameterInspector
		Implements IParameterInspector

		''' <summary>
		''' Shared by all operations this inspector is attached to, so calls on other endpoints
		''' still log under the first endpoint's name.
		''' </summary>
		Private _Log As SeldaRio.Logging.Logger
		Private ReadOnly Property Log As SeldaRio.Logging.Logger
			Get
				Return _Log
			End Get
		End Property
		Public Sub AfterCall(operationName As String, outputs() As Object, returnValue As Object, correlationState As Object) Implements IParameterInspector.AfterCall
			Dim LoggingString As String = GetSessionID() & ": " & operationName & " Return Value: "
			If Not returnValue Is Nothing Then
				LoggingString &= returnValue.ToString
			Else
				LoggingString &= "Nothing"
			End If
            SetupLogger()
			Log.Debug(LoggingString)
		End Sub

		Public Function BeforeCall(operationName As String, inputs() As Object) As Object Implements IParameterInspector.BeforeCall
			Dim LoggingString As String = GetSessionID() & ": " & operationName & " with Parameters "
			' Each input is prefixed with ", " and a null input is written as Nothing, so the
			' inputs 5 and Nothing give "with Parameters , 5, Nothing".
			For Each i In inputs
				If Not i Is Nothing Then
					LoggingString &= ", " & i.ToString
				Else
					LoggingString &= ", Nothing"
				End If
			Next
            SetupLogger()
			Log.Debug(LoggingString)
			Return Nothing
		End Function

		Private Function GetSessionID() As String
			If OperationContext.Current.SessionId IsNot Nothing Then
				If OperationContext.Current.SessionId.Contains(";") Then
					Return Split(OperationContext.Current.SessionId, ";")(1)
				Else
					Return OperationContext.Current.SessionId
				End If
			Else
				Return "Unknown Session ID"
			End If
		End Function

		Private Sub SetupLogger()
			If Log Is Nothing Then
				_Log = New SeldaRio.Logging.Logger(OperationContext.Current.EndpointDispatcher.EndpointAddress.Uri.AbsolutePath)
			End If
		End Sub
	End Class
End Namespace
