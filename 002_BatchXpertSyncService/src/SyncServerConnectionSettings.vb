' Finds sync servers on the network by UDP discovery for the ISyncServer contract, and holds
' default settings for the sync channel. Find probes for any server, while FindByHost restricts
' the probe by a scope prefix built from a host name. Both hand the response to GetURIs, which
' replaces the shared result list with one URI per responding endpoint. The grouped properties are
' derived from that list on each read, so they follow the latest search.
Imports System.ServiceModel.Discovery
Public Class SyncServerDiscoverer
    ''' <summary>
    ''' Ten seconds by default; used as the probe duration, so each search call blocks for about
    ''' this long.
    ''' </summary>
    Private _TimeOut As New TimeSpan(0, 0, 10)
    ''' <summary>
    ''' Shared by both searches; each completed search clears and refills it, so earlier results are
    ''' lost.
    ''' </summary>
    Private ReadOnly _FoundURIs As New List(Of Uri)

    Public Property Timeout As TimeSpan
        Get
            Return _TimeOut
        End Get
        Set(value As TimeSpan)
            _TimeOut = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list rather than a copy, so a caller holding it sees it change on the next
    ''' search.
    ''' </summary>
    Public ReadOnly Property FoundURIs As List(Of Uri)
        Get
            Return _FoundURIs
        End Get
    End Property

    Public ReadOnly Property FoundURIsByHost As Dictionary(Of String, List(Of Uri))
        Get
            Dim result As New Dictionary(Of String, List(Of Uri))
            For Each uri As Uri In _FoundURIs
                If Not result.ContainsKey(uri.Host) Then
                    Dim listURIs As New List(Of Uri)
                    listURIs.Add(uri)
                    result.Add(uri.Host, listURIs)
                Else
                    result(uri.Host).Add(uri)
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Same grouping keyed by scheme, so those two example URIs fall under "net.tcp" and "http".
    ''' </summary>
    Public ReadOnly Property FoundURIsByScheme As Dictionary(Of String, List(Of Uri))
        Get
            Dim result As New Dictionary(Of String, List(Of Uri))
            For Each uri As Uri In _FoundURIs
                If Not result.ContainsKey(uri.Scheme) Then
                    Dim listURIs As New List(Of Uri)
                    listURIs.Add(uri)
                    result.Add(uri.Scheme, listURIs)
                Else
                    result(uri.Scheme).Add(uri)
                End If
            Next
            Return result
        End Get
    End Property

    Public Sub Find()
        Using discoveryClient As New DiscoveryClient(New UdpDiscoveryEndpoint)
            Dim findCriteria As FindCriteria = New FindCriteria(GetType(ISyncServer))
            findCriteria.Duration = _TimeOut
            Try
                GetURIs(discoveryClient.Find(findCriteria))
            Catch ex As ServiceModel.EndpointNotFoundException
                ' Mono throws when no answer came within the duration, where .NET returns no endpoints.
                _FoundURIs.Clear()
            End Try
            discoveryClient.Close()
        End Using
    End Sub

    Public Sub FindByHost(HostName As String)
        Using discoveryClient As New DiscoveryClient(New UdpDiscoveryEndpoint)

            Dim findCriteria As FindCriteria =
                 New FindCriteria(GetType(ISyncServer))
            findCriteria.Duration = _TimeOut
            findCriteria.ScopeMatchBy = FindCriteria.ScopeMatchByPrefix
            findCriteria.Scopes.Add(New Uri("net.tcp://" & HostName))
            GetURIs(discoveryClient.Find(findCriteria))
            discoveryClient.Close()
        End Using
    End Sub

    Private Sub GetURIs(FindResponse As FindResponse)
        _FoundURIs.Clear()
        For Each endpoint As EndpointDiscoveryMetadata In FindResponse.Endpoints
            ' Only the first listen URI of each endpoint is kept.
            _FoundURIs.Add(endpoint.ListenUris(0))
        Next
    End Sub

End Class


<Serializable>
Public Class SyncServerChannelSettings
    Public Property Timeout As Integer = 3000
    Public Property ServerPort As Integer = 8883
    Public Property LogFuntionCallsToFile As Boolean = False
    Public Property LogFuntionCallsToConsole As Boolean = False
    Public Property ServerCheckIntervall As Integer = 5000
    ''' <summary>
    ''' Evaluated per instance, so the default points at the TCP endpoint of this node's host (its host name and sync port).
    ''' </summary>
    Public Property EndpointAddress As String = "net.tcp://" & NodeAddress.HostName & ":" & NodeAddress.SyncPort & "/" & SyncServerHost.SyncServerName


End Class
