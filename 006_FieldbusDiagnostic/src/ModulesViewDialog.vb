' Shows one fieldbus station's modules in two module views and lists the control modules from the
' station's PLC configuration whose station address matches it. Assigning Station rebuilds
' everything: both views get the station's module list, the title is set, and the list view is
' cleared and refilled. Each control module goes through AddControlModule, which filters by
' station address, finds the slot whose IO range holds its address, and places it in one
' ListViewGroup per slot, kept in a dictionary shared across the fill. The groups are then
' re-ordered by slot number. On load the splitter is sized from the module count.
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Public Class ModulesViewDialog

    Private _Station As FieldBusStation

    ''' <summary>
    ''' Hidden keeps the designer from writing Station into the generated initialization code, so
    ''' the setter runs only when it is assigned at run time.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Station As FieldBusStation
        Get
            Return _Station
        End Get
        Set(value As FieldBusStation)
            ' The setter refreshes at once, so the station must already have its modules and
            ' network with PLC configuration set.
            _Station = value
            RefreshView()
        End Set
    End Property

    Private Sub RefreshView()

        Me.DpModulesView1.Modules = Me.Station.Modules
        Me.DpModulesListView1.Modules = Me.Station.Modules

        Me.LabelStationTitle.Text = String.Format("{0} on {1}", Me.Station.ToString, Me.Station.FieldbusNetwork.ToString)

        Me.ListViewCM.Items.Clear()
        Me.ListViewCM.Groups.Clear()

        Me.RefreshControModulesListView()

    End Sub

    Private Sub AdjustGraphicViewHeight()

        Dim buttonWidth As Integer = 72
        Dim lineHeight As Integer = 280
        Dim AvailableWidth As Integer = Me.DpModulesView1.Width
        ' Example: a view 300 pixels wide gives Floor(300/72) = 4 buttons per line; 9 modules give
        ' Floor(9/4)+1 = 3 lines, so 840 pixels. An exact multiple such as 8 modules still adds a
        ' line.
        Dim buttonsForEachLine As Integer = CInt(Math.Max(1, Math.Floor(AvailableWidth / buttonWidth)))
        Dim linesRequired As Double = Math.Floor(Me.Station.Modules.Count / buttonsForEachLine) + 1
        Dim controlHeightNeeded As Double = linesRequired * lineHeight
        Me.SplitContainer2.SplitterDistance = CInt(controlHeightNeeded)

    End Sub

    Private Sub ModulesViewDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.AdjustGraphicViewHeight()

    End Sub

    Private Sub RefreshControModulesListView()

        Dim otherFieldNameLoader As New BatchXpertFieldbusNameLoader()

        ' One dictionary spans all control module kinds, so a slot gets a single group no matter
        ' which loop reaches it first.
        Dim Groups As New Dictionary(Of FieldbusModule, ListViewGroup)

        For Each Actuator In Me.Station.FieldbusNetwork.PLC.Configuration.GetActuators
            AddControlModule(Actuator, Groups)
            ' Actuators also add their two feedback addresses as inputs, so one actuator can show
            ' up to three rows.
            AddFeedbacks(Actuator, Groups)
        Next

        For Each DigitalInput In Me.Station.FieldbusNetwork.PLC.Configuration.GetDigitalInputs
            AddControlModule(DigitalInput, Groups)
        Next


        For Each AnalogInput In Me.Station.FieldbusNetwork.PLC.Configuration.GetAnalogInputs
            AddControlModule(AnalogInput, Groups)
        Next

        For Each Regulator In Me.Station.FieldbusNetwork.PLC.Configuration.GetRegulators
            AddControlModule(Regulator, Groups)
        Next


        For Each FrequencyConverter In Me.Station.FieldbusNetwork.PLC.Configuration.GetFrequencyConverters
            AddControlModule(FrequencyConverter, Groups)
        Next

        SortListViewGroups()

    End Sub

    Private Sub AddControlModule(CM As ControlModules.DatabaseIOControlModuleBase, Groups As Dictionary(Of FieldbusModule, ListViewGroup))

        ' Only DIn and AIn are matched against input modules; every other type is matched against
        ' output modules.
        Dim isInput As Boolean = TypeOf CM Is ControlModules.DIn Or TypeOf CM Is ControlModules.AIn
        AddControlModule(CM, CM.IOAdress, isInput, Groups)
    End Sub

    Private Sub AddControlModule(CM As ControlModules.DatabaseIOControlModuleBase, IOAddress As String, isInput As Boolean, Groups As Dictionary(Of FieldbusModule, ListViewGroup))

        If String.IsNullOrWhiteSpace(CM.StationAdress) Then Return

        ' The station address text is compared numerically, so it must convert with CDbl.
        If CDbl(CM.StationAdress) <> Me.Station.FieldbusAddress Then Return

        If String.IsNullOrWhiteSpace(IOAddress) Then Return

        Dim lviewItem As New ListViewItem(IOAddress)

        lviewItem.Tag = CM


        lviewItem.SubItems.Add(CM.ModuleType.ToString)
        lviewItem.SubItems.Add(CM.Symbol)
        lviewItem.SubItems.Add(CM.Description)

        Dim slot = FindSlotOfIOAddress(IOAddress, isInput)

        ' Items with no slot are added without a group.
        If slot IsNot Nothing Then

            If Not Groups.ContainsKey(slot) Then
                Dim newGroup As New ListViewGroup("Slot " & slot.Slot)
                newGroup.Tag = slot
                Groups.Add(slot, newGroup)
                Me.ListViewCM.Groups.Add(newGroup)
            End If

            lviewItem.Group = Groups(slot)

        End If

        Me.ListViewCM.Items.Add(lviewItem)

    End Sub

    Private Sub AddFeedbacks(CM As ControlModules.Act, Groups As Dictionary(Of FieldbusModule, ListViewGroup))

        AddControlModule(CM, CM.FBa1, True, Groups)
        AddControlModule(CM, CM.FBa2, True, Groups)
    End Sub

    Private Function FindSlotOfIOAddress(IOAddress As String, isInput As Boolean) As FieldbusModule

        If String.IsNullOrWhiteSpace(IOAddress) Then Return Nothing

        Dim AddressByte As Integer

        ' Only the byte part before the first dot counts, so "12.3" gives 12.
        If Not Integer.TryParse(IOAddress.Split("."c)(0), AddressByte) Then Return Nothing

        Dim modulesInside = From mod1 In Me.Station.Modules
                            Where If(isInput, mod1.DataType = FieldbusModule.DataTypeEnum.Input, mod1.DataType = FieldbusModule.DataTypeEnum.Output) AndAlso mod1.FirstIOAddressByte <= AddressByte

        ' If no module of the right direction starts at or below the byte, the station's first
        ' module is used.
        If modulesInside.Count = 0 Then Return Me.Station.Modules(0)

        ' Keeps the candidate with the highest start byte, the later one on ties. Example: input
        ' modules starting at 0, 8 and 16 with byte 12 leave 0 and 8, so 8 is chosen.
        Return modulesInside.Aggregate(Function(currMin, x) If(currMin Is Nothing OrElse currMin.FirstIOAddressByte <= x.FirstIOAddressByte, x, currMin))

    End Function

    Private Class GroupsComparer
        Implements IComparer

        ''' <summary>
        ''' Relies on each group's Tag holding its FieldbusModule, as set when the group is created.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim lxGroup As ListViewGroup = x
            Dim lyGroup As ListViewGroup = y
            Dim xModule As FieldbusModule = lxGroup.Tag
            Dim yModule As FieldbusModule = lyGroup.Tag

            Return xModule.Slot.CompareTo(yModule.Slot)
        End Function

    End Class

    Private Sub SortListViewGroups()

        ' The groups are copied into an array so they can be sorted and then re-added in slot
        ' order.
        Dim GroupArray(Me.ListViewCM.Groups.Count - 1) As ListViewGroup
        Me.ListViewCM.Groups.CopyTo(GroupArray, 0)

        Dim customSorter As New GroupsComparer

        Array.Sort(GroupArray, customSorter)

        ' Redraw is suspended while the groups are replaced and the columns are sized to their
        ' content.
        Me.ListViewCM.BeginUpdate()

        Me.ListViewCM.Groups.Clear()
        Me.ListViewCM.Groups.AddRange(GroupArray)

        Me.ListViewCM.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

        Me.ListViewCM.EndUpdate()
    End Sub
End Class
