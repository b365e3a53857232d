Imports System.ServiceModel
''' <summary>
''' WCF calls KnownTypesProvider.GetKnownTypes to learn which extra types may be serialized in
''' these messages.
''' </summary>
<ServiceKnownType("GetKnownTypes", GetType(KnownTypesProvider))> _
<ServiceContract(CallbackContract:=GetType(ISyncServerCallback))> _
Public Interface ISyncServer

	''' <summary>
	''' gets the information about a node
	''' </summary>
	<OperationContract()> _
	Function GetInfo() As SyncNodeInfo

	''' <summary>
	''' Gets the current system date
	''' </summary>
	<OperationContract()> _
	Function GetSystemTime() As Date

	''' <summary>
	''' The procedure called to request the serverNo
	''' </summary>
	<OperationContract()> _
	Function GetMasterNo() As Integer

	''' <summary>
	''' Separate from GetMasterNo. Do not merge the two calls.
	''' </summary>
	<OperationContract()> _
	Function GetActiveMasterNo() As Integer


	''' <summary>
	''' The Project the server is belonging to
	''' </summary>
	<OperationContract()> _
	Function GetProjectID() As String

	''' <summary>
	''' Peers compare this date with their own copy to decide whether to request a backup of the
	''' database.
	''' </summary>
	<OperationContract()> _
	Function GetLastDatabaseChange(ByVal dataBaseName As String) As Date

	<OperationContract()> _
	Function RequestDatabaseBackup(ByVal dataBaseName As String) As BackupedFileName


	<OperationContract()> _
	Function GetLastFileChange(fileName As String) As Date
	<OperationContract()> _
	Function RequestFileBackup(ByVal fileName As String) As BackupedFileName

	<OperationContract()> _
	Function GetLastDirectoryChange(fileName As String) As Date
	<OperationContract()> _
	Function RequestDirectoryBackup(ByVal fileName As String) As BackupedFileName()

End Interface

''' <summary>
''' Implemented by the connecting peer. The server uses it to call back over the same duplex
''' channel.
''' </summary>
<ServiceContract()> _
<ServiceKnownType("GetKnownTypes", GetType(KnownTypesProvider))> _
Public Interface ISyncServerCallback
	''' <summary>
	''' gets the information about a node
	''' </summary>
	' GetInfo and GetSystemTime are sent with actions of their own: under Mono a callback whose action equals one of ISyncServer's
	' is taken for the reply of a call the peer has pending.
	<OperationContract(Action:="http://tempuri.org/ISyncServerCallback/GetInfo", ReplyAction:="http://tempuri.org/ISyncServer/GetInfoResponse")> _
	Function GetInfo() As SyncNodeInfo

	''' <summary>
	''' Gets the current system date
	''' </summary>
	<OperationContract(Action:="http://tempuri.org/ISyncServerCallback/GetSystemTime", ReplyAction:="http://tempuri.org/ISyncServer/GetSystemTimeResponse")> _
	Function GetSystemTime() As Date

	''' <summary>
	''' Returns a Boolean so the caller can see whether the peer handled the call.
	''' </summary>
	<OperationContract()> _
	Function AnnounceNewMaster() As Boolean

	<OperationContract()> _
	Function DatabaseActualized() As Boolean


End Interface
