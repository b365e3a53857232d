Imports System.ComponentModel
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.SQL
Imports System.Reflection
Imports System.Diagnostics

''' <summary>
''' Describes the running node: a fresh random ID per instance, host name, process ID, assembly
''' version and SQL Server version.
''' </summary>
<Serializable()>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class SyncNodeInfo

    Public Property ID As String = Guid.NewGuid.ToString
    Public Property HostName As String = ""
    Public Property ApplicationPID As String = ""
    Public Property Version As String = ""
    Public Property SqlServerVersion As String = ""
    Public Property FileTransferPort As Integer = NodeAddress.FileTransferPort

    ''' <summary>
    ''' Constructing an instance queries the SQL Server version over the batch configuration
    ''' connection, so it contacts the database.
    ''' </summary>
    Public Sub New()
        HostName = NodeAddress.HostName
        ApplicationPID = CStr(Process.GetCurrentProcess.Id)
        Version = Assembly.GetExecutingAssembly.GetName.Version.ToString
        SqlServerVersion = SQLTools.GetVersionFromServer(GeneralBatchXpertSettings.Instance.BatchConfigConnection).ToString
    End Sub

    Public Overrides Function ToString() As String
        Return $"PID {ApplicationPID} on {HostName} with Version {Version}"
    End Function
End Class
