''' <summary>
''' Serializable startup options for SyncServerHost: port defaults to NodeAddress.SyncPort, call
''' logging off.
''' </summary>
<Serializable()>
Public Class SyncServerHostSettings
    Public Property Timeout As Integer = 3000
    Public Property ServerPort As Integer = NodeAddress.SyncPort
    Public Property LogFunctionCallsToFile As Boolean = False
    Public Property LogFunctionCallsToConsole As Boolean = False
End Class
