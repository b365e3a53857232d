Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.IO

''' <summary>
''' Limits and paths shared by the host and all service instances via host extensions. Attach and
''' Detach are empty because the object needs no setup when joining a host.
''' </summary>
Public NotInheritable Class FileTransferServiceSettings
    Implements IExtension(Of ServiceHostBase)

    Public Property ConcurrentFileTransfersTotal As Integer = 100
    Public Property ConcurrentFileTransfersPerClient As Integer = 2
    ''' <summary>
    ''' The host's Start replaces this value with one derived from the binding's string quota.
    ''' </summary>
    Public Property FragmentLength As Integer = 52000
    Public Property FileTransferMaxIdleTime As TimeSpan = TimeSpan.FromMinutes(2)
    ''' <summary>
    ''' Default root for every path a client requests; nothing outside it is served.
    ''' </summary>
    Public Property PublicDir As DirectoryInfo = New DirectoryInfo("C:\Daten\Transfer")

    Public Sub Attach(owner As ServiceHostBase) Implements IExtension(Of ServiceHostBase).Attach

    End Sub

    Public Sub Detach(owner As ServiceHostBase) Implements IExtension(Of ServiceHostBase).Detach

    End Sub
End Class
