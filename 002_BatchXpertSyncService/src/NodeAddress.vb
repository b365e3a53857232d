Imports System.Configuration

''' <summary>
''' The address this node listens on and tells its peers, so that several nodes can run on one machine: the host name
''' (setting "SyncHostName" or variable BX_SYNC_HOST, by default the machine name), the port of the sync service
''' ("SyncServerPort" or BX_SYNC_PORT, 8883) and the port of the file transfer service ("FileTransferPort" or
''' BX_FILETRANSFER_PORT, 8893). A setting is read from the appSettings of the program's .config, else from the variable.
''' </summary>
Friend Module NodeAddress
    Friend ReadOnly HostName As String = Setting("SyncHostName", "BX_SYNC_HOST", System.Environment.MachineName)
    Friend ReadOnly SyncPort As Integer = CInt(Setting("SyncServerPort", "BX_SYNC_PORT", "8883"))
    Friend ReadOnly FileTransferPort As Integer = CInt(Setting("FileTransferPort", "BX_FILETRANSFER_PORT", "8893"))

    Private Function Setting(key As String, variable As String, defaultValue As String) As String
        Dim value As String = ConfigurationManager.AppSettings(key)
        If String.IsNullOrEmpty(value) Then value = System.Environment.GetEnvironmentVariable(variable)
        Return If(String.IsNullOrEmpty(value), defaultValue, value)
    End Function
End Module
