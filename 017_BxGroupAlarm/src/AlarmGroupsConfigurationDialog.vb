Imports Velvibex.GaldaTia.GpClientIntf
Imports SeldaRio.Logging

Public Class AlarmGroupsConfigurationDialog
    Dim Log As New Logger(Me.GetType.Name)
    Dim SelectedAG As GroupAlarms.AlarmGroupRow

    ''' <summary>
    ''' Populates the live data set with the static data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDataSet()
        If Not String.IsNullOrWhiteSpace(GlobalAppStatus.ConfigurationFileName) Then
            Dim ConfigurationFileInfo As New System.IO.FileInfo(GlobalAppStatus.ConfigurationFileName)
            If ConfigurationFileInfo.Exists Then
                ' ReadXml merges into existing rows, so the set is cleared first. A blank or
                ' missing file name leaves the current data untouched.
                GroupAlarmsDataSet.Clear()
                GroupAlarmsDataSet.ReadXml(GlobalAppStatus.ConfigurationFileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports to XML the static data (GlobalAppStatus.Configuration)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveDataSet()
        If Not String.IsNullOrWhiteSpace(GlobalAppStatus.ConfigurationFileName) Then
            GroupAlarmsDataSet.WriteXml(GlobalAppStatus.ConfigurationFileName)
        End If
    End Sub

    Private Sub SetupModuleTypeColumn()
        Dim ModuleTypeList As New DataTable
        ModuleTypeList.Columns.Add("Key")
        ModuleTypeList.Columns.Add("Name")

        ModuleTypeList.Rows.Add("Act", "Actuator")
        ModuleTypeList.Rows.Add("DIn", "Digital Input")
        ModuleTypeList.Rows.Add("AIn", "Analog Input")
        ModuleTypeList.Rows.Add("Cnt", "Counter")
        ModuleTypeList.Rows.Add("PID", "Regulator")
        ModuleTypeList.Rows.Add("Msg", "Message")
        ModuleTypeList.Rows.Add("U", "Unit")

        ' Cells store the Key and show the Name.
        MODULETYPEDataGridViewTextBoxColumn.DataSource = ModuleTypeList
        MODULETYPEDataGridViewTextBoxColumn.DisplayMember = "Name"
        MODULETYPEDataGridViewTextBoxColumn.ValueMember = "Key"
    End Sub

    ''' <summary>
    ''' The designer bound both sources to its own data set instance. Replacing the field does not
    ''' rebind them, so they are pointed at the shared data set below (their DataMembers name the tables).
    ''' </summary>
    Private Sub ConfigureAlarmGroups_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Copies the reference the configuration dataset (it will also be altered there)
        GroupAlarmsDataSet = GlobalAppStatus.Configuration


        ' Connects the binding sources to the data set (the items' first: the groups' source filters it
        ' as soon as it has a current group)
        BindingSourceGroupItems.DataSource = GroupAlarmsDataSet
        BindingSourceAlarmGroups.DataSource = GroupAlarmsDataSet
        ' Mono's binding source reports no change of the current item when it moves from none to the first or is
        ' edited (its ID changed): a new position and an edit in the grid tell it as well.
        AddHandler BindingSourceAlarmGroups.PositionChanged, AddressOf BindingSourceAlarmGroups_CurrentItemChanged
        AddHandler DataGridViewAlarmGroups.CellValueChanged, AddressOf BindingSourceAlarmGroups_CurrentItemChanged

        ' The navigators' images are blank placeholders: their buttons show their texts.
        For Each Button In BindingNavigator1.Items.OfType(Of ToolStripButton).Concat(BindingNavigator2.Items.OfType(Of ToolStripButton))
            Button.DisplayStyle = ToolStripItemDisplayStyle.Text
        Next

        ' Mono's grids add a second row when their new row is entered, and its binding sources take no row that
        ' AddingNew puts into the table: the Add new buttons add rows to the tables themselves.
        DataGridViewAlarmGroups.AllowUserToAddRows = False
        DataGridViewAlarmGroupItems.AllowUserToAddRows = False
        BindingNavigator1.AddNewItem = Nothing
        BindingNavigator2.AddNewItem = Nothing

        ' Prepares the module type table and sets the data source
        SetupModuleTypeColumn()

    End Sub


    Private Sub AlarmGroupsConfigurationDialog_Closed(sender As System.Object, e As System.EventArgs) Handles MyBase.Closed
        ' In order to disconnect
        If GpHelper.GetAppIntf.IsConnected Then
            GpHelper.GetAppIntf.DisconnectFromGp()
        End If

    End Sub

    Private Sub BindingSourceAlarmGroups_CurrentItemChanged(sender As System.Object, e As System.EventArgs) Handles BindingSourceAlarmGroups.CurrentItemChanged
        Dim rowView As System.Data.DataRowView
        rowView = BindingSourceAlarmGroups.Current
        ' Current is Nothing when the group list is empty, and SelectedAG then becomes Nothing.
        SelectedAG = rowView?.Row()

        ' Single quotes are doubled so an ID containing a quote still forms a valid filter
        ' expression. When no group is current, the previous filter stays in place.
        If SelectedAG IsNot Nothing Then
            ' This will filter the selected alarm group
            BindingSourceGroupItems.Filter = $"AG_ID = '{SelectedAG.ID.Replace("'", "''")}'"
        End If
    End Sub


    Private Sub ToolStripButtonRegistration_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonRegistration.Click
        Dim dialog As ModuleRegistryState = New ModuleRegistryState
        dialog.ShowDialog()
    End Sub


    Private Sub ToolStripButtonTestData_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonTestData.Click
        ' Items are cleared before groups because each item row refers to its parent group row.
        GroupAlarmsDataSet.AlarmGroupItems.Clear()
        GroupAlarmsDataSet.AlarmGroup.Clear()

        Dim AG1 As GroupAlarms.AlarmGroupRow
        Dim AG2 As GroupAlarms.AlarmGroupRow
        AG1 = GroupAlarmsDataSet.AlarmGroup.AddAlarmGroupRow("AG1", "Alarm Group 1", "Alarm Group 1", "Alarm Group 1", "AlarmGroups:AG1.St")
        AG2 = GroupAlarmsDataSet.AlarmGroup.AddAlarmGroupRow("AG2", "Alarm Group 2", "Alarm Group 2", "Alarm Group 2", "AlarmGroups:AG2.St")

        GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(AG1, 1, "ACT", 1)
        GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(AG1, 1, "ACT", 2)
        GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(AG1, 1, "ACT", 3)
        GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(AG1, 1, "ACT", 4)
        GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(AG2, 1, "ACT", 5)
        GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(AG2, 1, "ACT", 6)
        GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(AG2, 1, "ACT", 7)
        GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(AG2, 1, "ACT", 8)
    End Sub

    Private Sub ToolStripButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonSave.Click
        SaveDataSet()
    End Sub

    Private Sub ToolStripButtonLoad_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonLoad.Click
        LoadDataSet()
    End Sub

    Private Sub ToolStripButtonRuntime_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonRuntime.Click
        ' Runtime works on this same data set. This form stays hidden until the runtime dialog
        ' closes.
        GlobalAppStatus.Runtime.StartRuntime(GroupAlarmsDataSet)
        Me.Hide()
        Dim Dialog As New AlarmGroupsRuntimeDialog
        Dialog.ShowDialog()
        Me.Show()
    End Sub

    Private Sub BindingNavigatorAddNewItem_Click(sender As System.Object, e As System.EventArgs) Handles BindingNavigatorAddNewItem.Click
        ' A new group gets the first free ID of AG1, AG2, ..., which the user may change in the grid.
        Dim No As Integer = 1
        While GroupAlarmsDataSet.AlarmGroup.Rows.Contains("AG" & No)
            No += 1
        End While
        GroupAlarmsDataSet.AlarmGroup.AddAlarmGroupRow("AG" & No, "", "", "", "")
        BindingSourceAlarmGroups.MoveLast()
    End Sub

    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        If SelectedAG IsNot Nothing Then
            ' The row is added to the table at once with defaults and linked to the selected
            ' group, so it passes the group filter. "Act" matches a Key in the module type list.
            GroupAlarmsDataSet.AlarmGroupItems.AddAlarmGroupItemsRow(SelectedAG, 1, "Act", 1)
        End If

    End Sub

End Class
