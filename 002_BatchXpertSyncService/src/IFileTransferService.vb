' Defines a WCF contract for fetching a file as a series of FileFragment replies, which are begun
' by name, continued with a Guid token or resumed at an offset, and for listing a directory's
' files and subdirectories.
Imports System.ServiceModel
<ServiceContract()> _
Public Interface IFileTransferService
	<OperationContract()> _
	Function BeginFileDownload(ByVal FileName As String) As FileFragment
	<OperationContract()> _
	Function DownloadFragment(ByVal token As Guid) As FileFragment
	<OperationContract()> _
	Function ResumeFileDownload(ByVal FileName As String, ByVal offset As Integer) As FileFragment
	<OperationContract()> _
	Function GetFileNames(ByVal Directory As String) As String()
	<OperationContract()> _
	Function GetDirectoryNames(ByVal Directory As String) As String()
End Interface
