''' <summary>
''' Holds the settings of one fieldbus attached to a PLC. The bus type is not stored: it is worked
''' out from FieldbusID. ToString builds a display label from that type, the interface port and the
''' ID. The other properties are plain settable values with no validation or cross-checks.
''' </summary>
Public Class FieldbusNetwork

    Enum FieldbusTypeEnum
        ProfiBus
        ProfiNet
    End Enum

    ''' <summary>
    ''' The values are explicit, and X2 is numbered below X1, so code that stores or compares these
    ''' numbers must not assume the names are in order.
    ''' </summary>
    Enum InterfacePortEnum
        [External] = 0
        X2 = 1
        X1 = 2
        IF1 = 3
        IF2 = 4
    End Enum

    Enum DPModeEnum
        S7Compatible = &H0
        DPV1 = &H1
    End Enum

    Public Property PLC As PLC

    ''' <summary>
    ''' Changing this also changes FieldbusType: for example, 99 reads as ProfiBus and 100 as
    ''' ProfiNet.
    ''' </summary>
    Public Property FieldbusID As Integer
    Public ReadOnly Property FieldbusType As FieldbusTypeEnum
        Get
            ' IDs of 100 or more are ProfiNet; every lower ID, including zero and negatives, is
            ' Profibus.
            If Me.FieldbusID >= 100 Then Return FieldbusTypeEnum.ProfiNet Else Return FieldbusTypeEnum.ProfiBus
        End Get
    End Property
    Public Property Rack As Integer
    Public Property Slot As Integer

    Public Property InterfacePort As InterfacePortEnum

    Public Property LogicalAddress As Integer


    Public Property DPMode As DPModeEnum

    Public Property ConstantBusCycle As Boolean
    Public Property ExternalIOController As Boolean

    Public Property FieldBusAddressOfIoController As Integer

    Public Property InterruptOBNumber As Integer

    Public Property BaudRate As Integer
    Public Property ConstantBusCycleTime As Integer

    Public Property FieldbusStations As IEnumerable(Of FieldBusStation)

    Public Overrides Function ToString() As String
        Dim result As String = ""
        If Me.ExternalIOController Then result &= "External CP "
        If Me.FieldbusType = FieldbusTypeEnum.ProfiNet Then
            ' The port comes first and the ID in brackets, e.g. "ProfiNet on X1 (101)".
            ' ExternalIOController prefixes "External CP ".
            result &= String.Format("ProfiNet on {1} ({0})", Me.FieldbusID, Me.InterfacePort.ToString)
        Else
            ' For example, an external master on IF1 with ID 2 shows as "External CP Profibus on
            ' IF1 (2)".
            result &= String.Format("Profibus on {1} ({0})", Me.FieldbusID, Me.InterfacePort.ToString)
        End If
        Return result
    End Function
End Class
