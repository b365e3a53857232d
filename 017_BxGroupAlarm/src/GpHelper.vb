Imports Velvibex.GaldaTia.GpClientIntf

''' <summary>
''' The module's one interface to the GaldaTia runtime, connected with the module's command line on first use
''' (the runtime names the module's configuration folder, ConfigPath).
''' </summary>
Public Class GpHelper

    Private Shared _AppIntf As ApplicationIntf

    Public Shared Function GetAppIntf() As ApplicationIntf
        If _AppIntf Is Nothing Then
            _AppIntf = New ApplicationIntf
            _AppIntf.ConnectToGp(Environment.CommandLine)
        End If
        Return _AppIntf
    End Function
End Class
