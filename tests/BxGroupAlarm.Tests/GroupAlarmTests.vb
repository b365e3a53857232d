Imports System.IO
Imports System.Threading
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types

Public Class GroupAlarmTests
    Implements IClassFixture(Of GaldaTiaStandInFixture)

    Private ReadOnly _GaldaTia As GaldaTiaStandInFixture

    Public Sub New(galdaTia As GaldaTiaStandInFixture)
        _GaldaTia = galdaTia
    End Sub

    ''' <summary>
    ''' Polls every 50 ms for at most 10 seconds and returns the last value either way, so on a
    ''' timeout Assert.Equal shows the actual value.
    ''' </summary>
    Private Shared Function WaitForValue(item As ValueItem, expected As Integer) As Object
        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        ' Object.Equals compares the boxed values, so the item only matches when it holds an
        ' Integer of that value.
        While Not Object.Equals(item.Value, expected) AndAlso DateTime.Now < deadline
            Thread.Sleep(50)
        End While
        Return item.Value
    End Function

    <Fact>
    Public Sub GroupVariableHoldsTheOredStatusOfItsModules()
        Dim configuration As New BxGroupAlarm.GroupAlarms
        ' The group writes its status to AlarmGroups:AG1.St. The test expects that status to
        ' follow the module variables Act0001.St and Act0002.St.
        Dim group = configuration.AlarmGroup.AddAlarmGroupRow("AG1", "Group 1", "", "", "AlarmGroups:AG1.St")
        configuration.AlarmGroupItems.AddAlarmGroupItemsRow(group, 1, "Act", 1)
        configuration.AlarmGroupItems.AddAlarmGroupItemsRow(group, 1, "Act", 2)

        ' The SCADA side: the two modules' status variables and the group's variable.
        Dim scada As New ApplicationIntf
        ' This second client of the runtime writes the module variables and watches the group
        ' variable.
        scada.ConnectToGp("/N=Scada")
        Dim plc As New ItemGroup With {.GroupName = "PLC01"}
        Dim groups As New ItemGroup With {.GroupName = "AlarmGroups"}
        Dim module1 As New ValueItem With {.ItemName = "Act0001.St"}
        Dim module2 As New ValueItem With {.ItemName = "Act0002.St"}
        Dim groupStatus As New ValueItem With {.ItemName = "AG1.St"}
        plc.Items.Add(module1)
        plc.Items.Add(module2)
        groups.Items.Add(groupStatus)
        scada.Groups.Add(plc)
        scada.Groups.Add(groups)
        module1.Mode = ItemMode.Update
        module2.Mode = ItemMode.Update
        groupStatus.Mode = ItemMode.Update

        Using runtime As New BxGroupAlarm.AlarmGroupRuntime(configuration)
            runtime.StartRuntime()
            Assert.True(runtime.Running)
            ' Both modules start at 0, so the group variable is expected at 0.
            Assert.Equal(0, WaitForValue(groupStatus, 0))

            module1.Value = &H1          ' module 1: alarm
            module2.Value = &H8400       ' module 2: simulation, maintenance
            ' 0xC01 is what AG1.St must hold after module 1 = 0x1 and module 2 = 0x8400. Clearing
            ' module 1 below should leave 0xC00, removing only the low bit 0x1.
            Assert.Equal(&HC01, WaitForValue(groupStatus, &HC01))

            module1.Value = 0            ' module 1's alarm goes
            Assert.Equal(&HC00, WaitForValue(groupStatus, &HC00))
        End Using
        ' Disconnects after End Using has already disposed the runtime.
        scada.DisconnectFromGp()
    End Sub

    <Fact>
    Public Sub FailedStartReleasesTheGroupsBuiltSoFar()
        Dim configuration As New BxGroupAlarm.GroupAlarms
        Dim group1 = configuration.AlarmGroup.AddAlarmGroupRow("AG1", "Group 1", "", "", "")
        configuration.AlarmGroupItems.AddAlarmGroupItemsRow(group1, 1, "Act", 1)
        Dim group2 = configuration.AlarmGroup.AddAlarmGroupRow("AG2", "Group 2", "", "", "")
        Dim unnumbered = configuration.AlarmGroupItems.AddAlarmGroupItemsRow(group2, 1, "Act", 2)
        unnumbered("MODULE_NO") = DBNull.Value     ' the second group cannot be built

        Using runtime As New BxGroupAlarm.AlarmGroupRuntime(configuration)
            runtime.StartRuntime()
            Assert.False(runtime.Running)
            ' A failed start leaves Running False and no groups, so AG1, which was already built,
            ' is released again.
            Assert.Empty(runtime.AlarmGroups)

            unnumbered.MODULE_NO = 2
            ' Once the number is set, a second StartRuntime on the same runtime builds both groups
            ' in configuration order.
            runtime.StartRuntime()
            Assert.True(runtime.Running)
            Assert.Equal({"AG1", "AG2"}, runtime.AlarmGroups.Select(Function(g) g.ConigItem.ID))
        End Using
    End Sub

    <Fact>
    Public Sub EditorSavesAndReloadsTheConfiguration()
        Dim editor As New BxGroupAlarm.AlarmGroupsConfigurationDialog
        ' DoEvents lets the shown form handle its pending messages before its controls are used.
        editor.Show()
        Application.DoEvents()
        ' Find with True also searches nested controls. Indexing with (0) throws if no control has
        ' that name.
        Dim tools As ToolStrip = editor.Controls.Find("ToolStrip1", True)(0)
        ' The editor works on this shared configuration, so clearing or loading it is seen by the
        ' editor's grids.
        Dim configuration = BxGroupAlarm.GlobalAppStatus.Configuration

        ' The test data holds two groups, the second with four items. Saving writes the file into
        ' the module's subfolder of the data folder.
        tools.Items("ToolStripButtonTestData").PerformClick()
        tools.Items("ToolStripButtonSave").PerformClick()
        Assert.Equal(Path.Combine(_GaldaTia.DataFolder, "Group Alarm", "AlarmGroupConfig.xml"), BxGroupAlarm.GlobalAppStatus.ConfigurationFileName)
        Dim saved As New BxGroupAlarm.GroupAlarms
        saved.ReadXml(BxGroupAlarm.GlobalAppStatus.ConfigurationFileName)
        Assert.Equal({"AG1", "AG2"}, saved.AlarmGroup.Select(Function(g) g.ID))
        Assert.Equal(4, saved.AlarmGroup(1).GetAlarmGroupItemsRows().Length)

        ' Item rows are cleared before their groups: child rows before parent rows.
        configuration.AlarmGroupItems.Clear()
        configuration.AlarmGroup.Clear()
        ' Loading refills the same shared configuration with 2 groups and 8 items in all.
        tools.Items("ToolStripButtonLoad").PerformClick()
        Assert.Equal(2, configuration.AlarmGroup.Count)
        Assert.Equal(8, configuration.AlarmGroupItems.Count)
        Assert.Equal("AlarmGroups:AG2.St", configuration.AlarmGroup(1).GP_VAR)
        ' The grids show both groups and the first group's four items.
        Dim groups As DataGridView = editor.Controls.Find("DataGridViewAlarmGroups", True)(0)
        Assert.Equal({"AG1", "AG2"}, groups.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
        Assert.Equal(4, CType(editor.Controls.Find("DataGridViewAlarmGroupItems", True)(0), DataGridView).Rows.Count)
        editor.Close()
    End Sub

    <Fact>
    Public Sub EditorAddsGroupsWithTheirItems()
        Dim editor As New BxGroupAlarm.AlarmGroupsConfigurationDialog
        editor.Show()
        Application.DoEvents()
        Dim configuration = BxGroupAlarm.GlobalAppStatus.Configuration
        configuration.AlarmGroupItems.Clear()
        configuration.AlarmGroup.Clear()
        Dim addGroup = CType(editor.Controls.Find("BindingNavigator1", True)(0), BindingNavigator).Items("BindingNavigatorAddNewItem")
        Dim addItem = CType(editor.Controls.Find("BindingNavigator2", True)(0), BindingNavigator).Items("ToolStripButton1")

        ' Each new group becomes current, so the items added after it belong to it: AG1 gets one
        ' item and AG2 gets two.
        addGroup.PerformClick()
        addItem.PerformClick()
        addGroup.PerformClick()
        addItem.PerformClick()
        addItem.PerformClick()
        Assert.Equal({"AG1", "AG2"}, configuration.AlarmGroup.Select(Function(g) g.ID))
        Assert.Equal({1, 2}, configuration.AlarmGroup.Select(Function(g) g.GetAlarmGroupItemsRows().Length))
        Assert.Equal(2, CType(editor.Controls.Find("DataGridViewAlarmGroups", True)(0), DataGridView).Rows.Count)
        editor.Close()
    End Sub
End Class
