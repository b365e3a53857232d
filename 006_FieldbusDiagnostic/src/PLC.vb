Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports SeldaRio.BatchXpert.DataBase

''' <summary>
''' A controller of the batch configuration with what its diagnostic lists tell: its field-bus networks (with
''' their stations and modules) and its CPU LEDs, read through a FieldbusStatusLoader.
''' </summary>
Public Class PLC

    Private ReadOnly _Loader As FieldbusStatusLoader
    Private _Networks As IEnumerable(Of FieldbusNetwork) = New List(Of FieldbusNetwork)

    Public ReadOnly Property Configuration As BatchConfiguration.PLC

    Public Property Leds As IEnumerable(Of CPULedStatus) = New List(Of CPULedStatus)

    ''' <summary>
    ''' The CPU is reached at the controller's address (which may carry ":port"); rack and slot come from its S7
    ''' connection parameters.
    ''' </summary>
    Public Sub New(Configuration As BatchConfiguration.PLC)
        Me.Configuration = Configuration
        Dim connection As New PLCConnectionConfiguration With {.CpuIP = Configuration.Adress}
        Dim s7 = TryCast(Configuration.ConectionParameters, BatchConfiguration.S7PlcConnectionParameters)
        If s7 IsNot Nothing Then
            connection.CpuRack = s7.Rack
            connection.CpuSlot = s7.Slot
        End If
        _Loader = New FieldbusStatusLoader(connection)
    End Sub

    ''' <summary>
    ''' The controllers of the batch configuration that the suite's settings point at.
    ''' </summary>
    Public Shared Function GetPlcs() As IEnumerable(Of PLC)
        Dim reader As New BatchConfigReader(New BatchConfig())
        Return reader.GetPLCs().Select(Function(p) New PLC(p)).ToList()
    End Function

    ''' <summary>
    ''' Reads the networks with their stations and modules, and the LEDs.
    ''' </summary>
    Public Function InitializeData() As IEnumerable(Of FieldbusNetwork)
        Dim networks = _Loader.GetAllFieldbusInfo()
        For Each network In networks
            network.PLC = Me
        Next
        Leds = _Loader.GetLedStatus()
        _Networks = networks
        Return networks
    End Function

    ''' <summary>
    ''' Reads the stations and modules of the known networks again (into the same network objects), and the LEDs.
    ''' </summary>
    Public Sub RefreshData()
        For Each network In _Networks
            _Loader.GetAllFieldbusInfo(network)
        Next
        Leds = _Loader.GetLedStatus()
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("{0}: {1}", Configuration.No, Configuration.Name)
    End Function

End Class
