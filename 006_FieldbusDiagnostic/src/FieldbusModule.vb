''' <summary>
''' Holds the status of one module (slot) of a field bus station, as filled in from a diagnostic
''' dataset: addresses, expected and current type codes, status flags and data layout, with a back
''' link to its station. The nested enums name the raw codes cast into DataType, ExpectedType,
''' DataArea and CurrentType; a code with no named member is still stored as its number.
''' </summary>
Public Class FieldbusModule

#Region "FieldbusModule"

	Public Property FieldbusNetworkID() As Integer
	Public Property Slot() As Integer
	Public Property FirstIOAddressByte() As Integer
	Public Property ExpectedType() As ExpectedTypeEnum
	Public Property CurrentType() As CurrentTypeEnum
	Public Property ModuleErorr() As Boolean
	Public Property ModuleExist() As Boolean
	Public Property ModuleNotAvailable() As Boolean
	Public Property ModuleDisabled() As Boolean
	Public Property StationError() As Boolean
	Public Property CIREventIsRunning() As Boolean
	Public Property LocalBusSegement() As Boolean
	Public Property DataType() As DataTypeEnum
	Public Property ModuleWith() As Integer
	Public Property DataArea() As DataAreaEnum
	Public Property FieldbusStation() As FieldBusStation

	Overrides Function ToString() As String
		Return String.Format("Slot {0}: {1} {2}", Slot, DataType.ToString, FirstIOAddressByte.ToString)
	End Function

#End Region

	' Set of Data Interchange Modes 
	Public Enum DataTypeEnum As Integer
		Input = 180
		Output = 181
		IntegratedDPInterface = 254
		ExternalDPInterface = 255
	End Enum

	Public Enum ExpectedTypeEnum As Integer
		NoTypeCheckPossible = 33024
		TypeCheckPossible = 33025
	End Enum

	Public Enum DataAreaEnum As Integer
		S7400 = 0
		S7300 = 1
		ET = 2
		P = 3
		Q = 4
		IM3 = 5
		IM4 = 6
	End Enum

	''' <summary>
	''' ExpectedAndCurrentModuleMatch has the same value, 33025, as
	''' ExpectedTypeEnum.TypeCheckPossible.
	''' </summary>
	Public Enum CurrentTypeEnum As Integer
		'One module with type check (Name=Value)
		ExpectedAndCurrentModuleMatch = 33025
		'One module with type check and wrong type (Name=Value)
		ExpectedAndCurrentModuleNotMatch = 33026
	End Enum

End Class
