Public Class FieldBusStation

#Region "Properties"

	''' <summary>
	''' The name of the slave as configured in the field bus configuration
	''' </summary>
	''' <value></value>
	Public Property Name() As String

	''' <summary>
	''' The field bus the slave is connected to
	''' </summary>
	''' <value></value>
	Public Property FieldbusNetwork() As FieldbusNetwork

	''' <summary>
	''' The hardware andress of the slave on the field bus
	''' </summary>
	''' <value></value>
	Public Property FieldbusAddress() As Integer

	''' <summary>
	''' Is this slave available
	''' </summary>
	''' <value></value>
	Public Property Available() As Boolean

	Public Property ModuleError() As Boolean

	Public Property ModuleMaintenance() As Boolean

	''' <summary>
	''' Only the inverse of Available; ModuleError and ModuleMaintenance do not affect it.
	''' </summary>
	Public ReadOnly Property OnError() As Boolean
		Get
			Return Not Available()
		End Get
	End Property

	Public Property Modules() As IEnumerable(Of FieldbusModule)
		Get
			Return _Modules
		End Get
		Set(ByVal value As IEnumerable(Of FieldbusModule))
			' Assigning Nothing throws NullReferenceException in the loop below. The flags are
			' only ever raised, never cleared, so a new list keeps earlier True values.
			_Modules = value
			For Each Module_ In _Modules
				' A missing module raises ModuleError, while a module error flag raises
				' ModuleMaintenance.
				If Module_.ModuleNotAvailable Then ModuleError = True
				If Module_.ModuleErorr Then ModuleMaintenance = True
			Next
		End Set
	End Property
	Private _Modules As IEnumerable(Of FieldbusModule)

#End Region

	Public Overloads Overrides Function ToString() As String
		' In VB, Nothing = "" is True, so a null or empty name both fall back to the address.
		If Name = "" Then
			Return String.Format("Station {0}", FieldbusAddress)
		Else
			Return String.Format("{0} ({1})", Name, FieldbusAddress)
		End If

	End Function
End Class
