' Reads field bus diagnostics from a PLC over one PLCConnection and builds network, station and
' module objects from the returned SZL datasets. Each public method locks the connection,
' connects, calls private backend readers that expect an open connection, and disconnects in
' Finally even when a read throws. Networks come from one SZL list, a network's stations from four
' bitmask lists, and a station's modules from a list queried with an ID built from network ID and
' station address.
Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports DotNetSiemensPLCToolBoxLibrary.Communication.S7_xxx

Public Class FieldbusStatusLoader

#Region "PLC"

	Private Property PLC() As PLCConnection

#End Region

	Public Sub New(ByVal Config As PLCConnectionConfiguration)
		PLC = New PLCConnection(Config)
	End Sub

#Region "Get Field Bus Infos"

	''' <summary>
	''' Gets all available field bus informations
	''' </summary>
	Function GetAllFieldbusInfo(ByVal FieldbusNetwork As FieldbusNetwork) As FieldbusNetwork
		' Locking on the shared connection keeps two callers from interleaving Connect, reads and
		' Disconnect on it.
		SyncLock PLC
			Try
				'Open Connection
				PLC.Connect()
				'Get Stations
				FieldbusNetwork.FieldbusStations = GetFieldBusStationsInt(FieldbusNetwork)
				'Get Modules
				For Each Station In FieldbusNetwork.FieldbusStations
					' Assigning through the Modules setter sets the station's ModuleError or
					' ModuleMaintenance to True when any module reports the matching flag; it
					' never clears values already taken from the station bitmasks.
					Station.Modules = GetFieldModulesInt(Station)
				Next

				Return FieldbusNetwork
			Catch ex As Exception
				' Rethrows the original exception with its stack; the Finally block still
				' disconnects.
				Throw
			Finally
				'Close Connection
				PLC.Disconnect()
			End Try
		End SyncLock
	End Function

	''' <summary>
	''' Gets all available field bus informations
	''' </summary>
	Function GetAllFieldbusInfo() As IEnumerable(Of FieldbusNetwork)
		SyncLock PLC
			Try
				'Open Connection
				PLC.Connect()
				'Get Network
				Dim Networks = GetFieldBusNetworksInt()
				For Each Network In Networks
					'Get Stations
					Network.FieldbusStations = GetFieldBusStationsInt(Network)
					For Each Station In Network.FieldbusStations
						'Get Modules
						Station.Modules = GetFieldModulesInt(Station)
					Next
				Next


				Return Networks
			Catch ex As Exception
				Throw
			Finally
				'Close Connection
				PLC.Disconnect()
			End Try
		End SyncLock
	End Function

	Public Function GetFieldBusStations(ByVal FieldbusNetwork As FieldbusNetwork) As IEnumerable(Of FieldBusStation)
		SyncLock PLC
			Try
				'Open Connection
				PLC.Connect()
				' The return value is computed before Finally runs Disconnect, so the read
				' completes while connected.
				Return GetFieldBusStationsInt(FieldbusNetwork)
			Catch ex As Exception
				Throw
			Finally
				PLC.Disconnect()
			End Try
		End SyncLock
	End Function
	Public Function GetFieldBusNetworks() As IEnumerable(Of FieldbusNetwork)
		SyncLock PLC
			Try
				'Open Connection
				PLC.Connect()
				Return GetFieldBusNetworksInt()
			Catch ex As Exception
				Throw
			Finally
				PLC.Disconnect()
			End Try
		End SyncLock
	End Function

	Public Function GetFieldModules(ByVal FieldbusStation As FieldBusStation) As IEnumerable(Of FieldbusModule)
		SyncLock PLC
			Try
				'Open Connection
				PLC.Connect()
				Return GetFieldModulesInt(FieldbusStation)
			Catch ex As Exception
				Throw
			Finally
				'Close Connection
				PLC.Disconnect()
			End Try
		End SyncLock
	End Function

#End Region

#Region "Backend Functions"

	Private Function GetFieldBusStationsInt(ByVal FieldbusNetwork As FieldbusNetwork) As IEnumerable(Of FieldBusStation)
		' Only the first dataset of each list is used; First throws if a list comes back empty,
		' and DirectCast throws if the dataset is not a DefaultSZLDataset.
		Dim Data_xx94 = DirectCast(PLC.PLCGetSZL(CUShort(148), CUShort(FieldbusNetwork.FieldbusID)).SZLDaten.First(), DefaultSZLDataset)
		Dim Data_x294 = DirectCast(PLC.PLCGetSZL(CUShort(660), CUShort(FieldbusNetwork.FieldbusID)).SZLDaten.First(), DefaultSZLDataset)
		Dim Data_x694 = DirectCast(PLC.PLCGetSZL(CUShort(1684), CUShort(FieldbusNetwork.FieldbusID)).SZLDaten.First(), DefaultSZLDataset)
		Dim Data_x794 = DirectCast(PLC.PLCGetSZL(CUShort(1940), CUShort(FieldbusNetwork.FieldbusID)).SZLDaten.First(), DefaultSZLDataset)

		'Create Bitmasks
		Dim StationAvailable = New BitArray(Data_xx94.Bytes.Skip(2).ToArray())
		Dim StationError = New BitArray(Data_x294.Bytes.Skip(2).ToArray())
		Dim ModuleErrorRouterOaM = New BitArray(Data_x694.Bytes.Skip(2).ToArray())
		Dim ModuleErrorRouterWaH = New BitArray(Data_x794.Bytes.Skip(2).ToArray())

		Dim Stations As New List(Of FieldBusStation)

		' After skipping two bytes, BitArray numbers bits least significant first per byte, so
		' address i is bit i Mod 8 of data byte i \ 8; address 10 is bit 2 of the second data
		' byte. The loop starts at 1, so address 0 is never reported.
		For i As Integer = 1 To StationAvailable.Length - 1
			If StationAvailable(i) Then
				Dim Station As New FieldBusStation
				Station.FieldbusNetwork = FieldbusNetwork
				Station.FieldbusAddress = i
				Station.Available = StationError(i)
				Station.ModuleError = ModuleErrorRouterOaM(i)
				Station.ModuleMaintenance = ModuleErrorRouterWaH(i)
				Stations.Add(Station)
			End If
		Next

		' Also stores the list on the network, so callers need not assign it themselves.
		FieldbusNetwork.FieldbusStations = Stations
		Return Stations
	End Function

	Private Function GetFieldBusNetworksInt() As IEnumerable(Of FieldbusNetwork)
		Dim Data_xx95 = PLC.PLCGetSZL(CShort(149), CShort(0))
		Dim Networks As New List(Of FieldbusNetwork)

		For Each Dataset As DefaultSZLDataset In Data_xx95.SZLDaten
			' Each dataset describes one network: bytes 0 to 3 give ID, rack, slot and interface
			' port, bytes 4 and 5 a big-endian logical address.
			Dim Network As New FieldbusNetwork() With {.FieldbusID = Dataset.Bytes(0), _
													   .Rack = Dataset.Bytes(1), _
													   .Slot = Dataset.Bytes(2), _
													   .InterfacePort = CType(Dataset.Bytes(3), FieldbusNetwork.InterfacePortEnum), _
													   .LogicalAddress = S7IntToInt16(Dataset.Bytes, 4)}

			' | Bit 7 | Bit 1 | Bit 0 |
			' | extern | const bus cycle | DP-Mode |
			Dim Byte10 = New BitArray(New Byte() {Dataset.Bytes(10)})
			' DPMode becomes enum value 1 when bit 0 is set and 0 otherwise.
			Network.DPMode = CType(IIf(Byte10(0), 1, 0), FieldbusNetwork.DPModeEnum)
			Network.ConstantBusCycle = Byte10(1)
			Network.ExternalIOController = Byte10(7)

			Network.FieldBusAddressOfIoController = Dataset.Bytes(11)
			Network.InterruptOBNumber = Dataset.Bytes(14)
			' Baud rate and constant bus cycle time are 32-bit big-endian values at bytes 16 and
			' 20.
			Network.BaudRate = S7IntToInt32(Dataset.Bytes, 16)
			Network.ConstantBusCycleTime = S7IntToInt32(Dataset.Bytes, 20)

			Networks.Add(Network)
		Next

		Return Networks
	End Function

	Private Function GetFieldModulesInt(ByVal FieldbusStation As FieldBusStation) As IEnumerable(Of FieldbusModule)
		Dim IDCode As UShort = 0
		If FieldbusStation.FieldbusNetwork.FieldbusType = FieldbusNetwork.FieldbusTypeEnum.ProfiNet Then
			' ProfiNet IDs put FieldbusID minus 100 from bit 11 up and set the top bit, so ID 100
			' with address 5 gives 0x8005; other buses put the ID in the high byte, so ID 1 with
			' address 3 gives 0x0103. CUShort throws OverflowException when the combined value
			' falls outside 0 to 65535.
			IDCode = CUShort(((FieldbusStation.FieldbusNetwork.FieldbusID - 100) << 11) Or FieldbusStation.FieldbusAddress Or &H8000)
		Else
			IDCode = CUShort((FieldbusStation.FieldbusNetwork.FieldbusID << 8) Or FieldbusStation.FieldbusAddress)
		End If
		Dim Data_xd91 = PLC.PLCGetSZL(CUShort(3473), IDCode)

		Dim Modules As New List(Of FieldbusModule)
		For Each Dataset As DefaultSZLDataset In Data_xd91.SZLDaten

			Dim Module_ As New FieldbusModule

			Module_.FieldbusNetworkID = Me.S7IntToUInt16(Dataset.Bytes, 0)
			If FieldbusStation.FieldbusNetwork.FieldbusType = FieldbusNetwork.FieldbusTypeEnum.ProfiNet Then
				' ProfiNet slots are 16-bit at bytes 2 and 3; other buses read only byte 2.
				Module_.Slot = Me.S7IntToInt16(Dataset.Bytes, 2)
			Else
				Module_.Slot = Dataset.Bytes(2)
			End If

			Module_.FirstIOAddressByte = Me.S7IntToInt16(Dataset.Bytes, 4)
			Module_.ExpectedType = CType(Me.S7IntToUInt16(Dataset.Bytes, 6), FieldbusModule.ExpectedTypeEnum)
			Module_.CurrentType = CType(Me.S7IntToUInt16(Dataset.Bytes, 8), FieldbusModule.CurrentTypeEnum)

			' Status flags come from byte 13, bit 0 first; bit 6 is not read.
			Dim Byte13 = New BitArray(New Byte() {Dataset.Bytes(13)})

			Module_.ModuleErorr = Byte13(0)                                            '0
			Module_.ModuleExist = Byte13(1)                                            '1
			Module_.ModuleNotAvailable = Byte13(2)                                     '2
			Module_.ModuleDisabled = Byte13(3)                                         '3
			Module_.StationError = Byte13(4)                                           '4
			Module_.CIREventIsRunning = Byte13(5)                                      '5
			Module_.LocalBusSegement = Byte13(7)                                       '7
			Module_.DataType = CType(Dataset.Bytes(12), FieldbusModule.DataTypeEnum)              '8..15
			' Byte 15 packs the module width in bits 0 to 2 and the data area in bits 4 to 7, so
			' 0x23 gives width 3 and area ET (2).
			Module_.ModuleWith = Dataset.Bytes(15) And 7                                     '0..2
			Module_.DataArea = CType((Dataset.Bytes(15) >> 4), FieldbusModule.DataAreaEnum)              '4..7
			Module_.FieldbusStation = FieldbusStation

			Modules.Add(Module_)
		Next

		' Setting Modules here runs the station setter, merging module flags into the station; a
		' second assignment of the same list changes nothing further since the setter only sets
		' True.
		FieldbusStation.Modules = Modules

		Return Modules
	End Function

	Public Function GetLedStatus() As IEnumerable(Of CPULedStatus)
		SyncLock PLC
			Try
				'Open Connection
				PLC.Connect()
				Dim LedStatuses As New List(Of CPULedStatus)

				Dim Data_xx74 = Me.PLC.PLCGetSZL(CShort(116), CShort(0))

				For Each Dataset In Data_xx74.SZLDaten
					Dim LedStatus As New CPULedStatus
					Dim Dataset_xx74 = DirectCast(Dataset, xy74Dataset)
					LedStatus.ID = Dataset_xx74.led_kennung
					' TurnedOn is True only when led_on is exactly 1; led_blink is cast to
					' BlinkingEnum without checking that it names a member.
					LedStatus.TurnedOn = Dataset_xx74.led_on = 1
					LedStatus.Blinking = CType(Dataset_xx74.led_blink, CPULedStatus.BlinkingEnum)

					LedStatuses.Add(LedStatus)
				Next

				Return LedStatuses
			Catch ex As Exception
				Throw
			Finally
				'Close Connection
				PLC.Disconnect()
			End Try
		End SyncLock
	End Function

	Private Function S7IntToInt16(ByVal bytes As Byte(), ByVal offset As Integer) As Integer
		' The two bytes are swapped before BitConverter reads them, turning the PLC's big-endian
		' order into little-endian order on a little-endian host: {0x01, 0x02} gives 258.
		Return BitConverter.ToInt16(New Byte() {bytes(offset + 1), bytes(offset)}, 0)
	End Function

	Private Function S7IntToUInt16(ByVal bytes As Byte(), ByVal offset As Integer) As Integer
		Return BitConverter.ToUInt16(New Byte() {bytes(offset + 1), bytes(offset)}, 0)
	End Function

	Private Function S7IntToInt32(ByVal bytes As Byte(), ByVal offset As Integer) As Integer
		' Reverses all four bytes the same way, so {0x00, 0x01, 0x86, 0xA0} gives 100000.
		Return BitConverter.ToInt32(New Byte() {bytes(offset + 3), bytes(offset + 2), bytes(offset + 1), bytes(offset)}, 0)
	End Function


#End Region

End Class
