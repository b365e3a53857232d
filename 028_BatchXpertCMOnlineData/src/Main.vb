' Builds a tree of control modules from the configuration database and shows the chosen node's
' modules in a list view, where they can be read online from their PLCs or exported. Each tree
' node's Tag holds a list of list-view items, and every online read, export or selection works
' from that list. Reads and exports run on two background workers. The selected modules are
' grouped by PLC number and passed to one CMReader per PLC, or handed to an exporter, and their
' progress events are turned into a percentage for the ribbon progress bar. BeginAsyncOperation
' and EndAsyncOperation bracket each run. Auto-refresh chains runs: when a read completes, the
' timer restarts, and each tick stops the timer and starts the next read.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.PLC.ControlModules
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.PLC
Imports SeldaRio.Forms
Imports System.IO

Imports SeldaRio.Localization
Imports SeldaRio.Forms.Printing

Public Class Main

    ''' <summary>
    ''' Logger named after the runtime type of the form.
    ''' </summary>
    Private Log As New SeldaRio.Logging.Logger(Me.GetType.Name)

    ''' <summary>
    ''' One reader per PLC, keyed by PLC number and filled in InitTreeView. The load worker looks
    ''' readers up by each module's PlcNo, so every module shown needs a reader for its PLC.
    ''' </summary>
    Private WithEvents CMReaders As New Dictionary(Of Integer, CMReader)

    ''' <summary>
    ''' Created here and placed in the ribbon by the constructor. It is visible only while the
    ''' progress panel is shown.
    ''' </summary>
    Private ProgressBar As New ProgressBar
    ''' <summary>
    ''' When True, RunWorkerCompleted restarts the refresh timer instead of ending the operation. It
    ''' is cleared by the cancel button and by any read error.
    ''' </summary>
    Private AutoRefresh As Boolean = False

#Region "Initialize"
    Public Sub New()
        ' Parses the command line first, so that Load can test the SelectUnit and Online flags.
        CommandLineHandler.ExecuteCommandline()
        ' Upgrade must run before InitializeComponent, because the designer binds the tree, ribbon
        ' and list fonts to My.MySettings.Default and reads them there. It runs once: the flag is
        ' saved at close.
        If My.Settings.UpgradeRequired Then
            My.Settings.Upgrade()
            My.Settings.UpgradeRequired = False
        End If
        InitializeComponent()
        Theme.ColorTable = New RibbonProfesionalRendererColorTableWindows8
        ' The progress panel starts hidden. BeginAsyncOperation shows it and EndAsyncOperation
        ' hides it again.
        RibbonHostProgressOnline.HostedControl = ProgressBar
        RibbonPanelProgressOnline.Visible = False
    End Sub

    ''' <summary>
    ''' The steps run in order. The tree must exist before SelectUnit can find a node by key. A unit
    ''' must be selected before RefreshSelectedData, which reads the selected node. An error in any
    ''' step goes to ErrorHandling, but a bad SelectUnit argument is only logged.
    ''' </summary>
    Private Sub ActOnlineView_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            InitLogging()
            InitTreeView()
            InitToolbar()

            'Check command Line Arguments
            If CommandLineHandler.SelectUnit.wasPresent Then
                Try
                    ' The argument has the form PLC.Unit, for example "2.5" gives PLC 2 and unit
                    ' 5, which matches the node key built in InitTreeView. A value with no dot or
                    ' a non-number throws, and the error is logged below.
                    Dim PLCAndUnitNo As String() = CommandLineHandler.SelectUnit.Value.Split(".")
                    Dim PLCNo As Integer = Integer.Parse(PLCAndUnitNo(0))
                    Dim UnitNo As Integer = Integer.Parse(PLCAndUnitNo(1))

                    ' If no node has that key, the selection stays on the root node chosen in
                    ' InitTreeView.
                    SelectUnit(PLCNo, UnitNo)
                Catch ex As Exception
                    Log.Error("Failed to parse command line argument 'SelectUnit'", ex)
                End Try
            End If

            If CommandLineHandler.Online.wasPresent Then
                ' The flag is set before the first read, so the completion handler keeps
                ' restarting the timer after it.
                AutoRefresh = True
                RefreshSelectedData()
            End If

            'Set view to maximized state if configured
            If My.Settings.Maximized Then
                Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            End If

            ' Keeps the icon size in step when the setting changes in the settings dialog while
            ' the form is open.
            AddHandler My.Settings.PropertyChanged, Sub(settingsSender As Object, args As System.ComponentModel.PropertyChangedEventArgs)
                                                        If args.PropertyName = "TreeViewImageSize" Then
                                                            RefreshIconSize()
                                                        End If
                                                    End Sub
            ' Applies the stored value once at startup.
            RefreshIconSize()

        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Setting 0 selects the small image list and small list icons, and 1 selects the medium ones.
    ''' Any other value leaves both unchanged.
    ''' </summary>
    Private Sub RefreshIconSize()
        If (My.Settings.TreeViewImageSize = 0) Then
            Me.TreeView.ImageList = Me.ImageList
            Me.CmListView.IconSize = CMListView.IconSizeType.Small
        ElseIf (My.Settings.TreeViewImageSize = 1) Then
            Me.TreeView.ImageList = Me.ImageListMedium
            Me.CmListView.IconSize = CMListView.IconSizeType.Medium
        End If
    End Sub

    Private Sub InitLogging()
        ' Sends Trace output to the form's Console message view.
        Trace.Listeners.Add(New SeldaRio.Logging.MessageLogViewTraceListener(Console))
    End Sub
    ''' <summary>
    ''' Each PLC gets a node with one child per module type, plus a units node that has one child
    ''' per unit. The PLC node's list collects the items of all type groups and the unit items, but
    ''' not the modules inside units. Those appear only under their own unit node. The root node's
    ''' list collects every PLC's list. Each item pairs a new PLC-side module object, built from its
    ''' number and its PLC number, with its database record.
    ''' </summary>
    Private Sub InitTreeView()
        Dim BatchConfig As New DataBase.BatchConfig
        Dim BatchConfigReader As New DataBase.BatchConfigReader(BatchConfig)
        Dim PlcNode As TreeNode
        Dim RootNodeItems As New List(Of CMListViewItemBase)

        Dim NodeAllCMs As TreeNode = Me.TreeView.Nodes.Add(ltAll.ToString)
        ' This list stays empty until each PLC's items are appended at the end of the loop.
        NodeAllCMs.Tag = RootNodeItems
        NodeAllCMs.ImageKey = "All"
        NodeAllCMs.SelectedImageKey = NodeAllCMs.ImageKey

        'PLC-Knoten hinzufügen
        For Each plcConfig As DataBase.BatchConfiguration.PLC In BatchConfigReader.GetPLCs
            'Eigenschaften
            Dim plcItems As New List(Of CMListViewItemBase)

            ' Each PLC gets its own connection and reader. ModuleLoaded drives the load progress
            ' bar.
            Dim PlcReaderSocket As PLC.BxPlcConnection = New BxPlcConnection(plcConfig)
            Dim PlcReader As PLC.CMReader = New CMReader(PlcReaderSocket)
            AddHandler PlcReader.ModuleLoaded, AddressOf CMReader_ModuleLoaded

            ' Dictionary.Add throws on a repeated PLC number, and that aborts the tree build
            ' through Load's error handler.
            CMReaders.Add(plcConfig.No, PlcReader)

            'Add the PLCs Node to the treeView
            PlcNode = Me.TreeView.Nodes.Add(plcConfig.Name)
            ' This list is filled group by group through AddRange below, so its items follow the
            ' order of the groups.
            PlcNode.Tag = plcItems
            PlcNode.ImageKey = "PLC"
            PlcNode.SelectedImageKey = PlcNode.ImageKey

            'Add Child Nodes to the PLC Node
            'Beginning with Actuators
            Dim typeNode As TreeNode = PlcNode.Nodes.Add(ltActuator.ToString)
            typeNode.ImageKey = "Act"
            typeNode.SelectedImageKey = typeNode.ImageKey
            Dim childItems As New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each ActFromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetActuators
                ' The group fixes the PLC-side module type here, whatever the record holds.
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxAct(ActFromDB.No, plcConfig.No), ActFromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with Digital inputs
            typeNode = PlcNode.Nodes.Add(ltDigitalInputs.ToString)
            typeNode.ImageKey = "DIn"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each DInFromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetDigitalInputs
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxDIn(DInFromDB.No, plcConfig.No), DInFromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with Aanalog Inputs
            typeNode = PlcNode.Nodes.Add(ltAnalogInputs.ToString)
            typeNode.ImageKey = "AIn"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each AInFromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetAnalogInputs
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxAIn(AInFromDB.No, plcConfig.No), AInFromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with Regulators
            typeNode = PlcNode.Nodes.Add(ltRegulator.ToString)
            typeNode.ImageKey = "PID"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each RegulatorFromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetRegulators
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxPID(RegulatorFromDB.No, plcConfig.No), RegulatorFromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with Counters
            typeNode = PlcNode.Nodes.Add(ltCounters.ToString)
            typeNode.ImageKey = "Counter"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each CounterFromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetCounters
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxCnt(CounterFromDB.No, plcConfig.No), CounterFromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with Material modules
            typeNode = PlcNode.Nodes.Add(ltMaterialModule.ToString)
            typeNode.ImageKey = "MM"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each MfromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetMaterialModules
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxMM(MfromDB.No, plcConfig.No), MfromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with Messages
            typeNode = PlcNode.Nodes.Add(ltMessages.ToString)
            typeNode.ImageKey = "Msg"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each MsgFromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetMessages
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxMsg(MsgFromDB.No, plcConfig.No), MsgFromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with Switches
            typeNode = PlcNode.Nodes.Add(ltSwitches.ToString)
            typeNode.ImageKey = "Switch"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each SwitchFromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetSwitches
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxSwitch(SwitchFromDB.No, plcConfig.No), SwitchFromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with Polygontables
            typeNode = PlcNode.Nodes.Add(ltPolygonTable.ToString)
            typeNode.ImageKey = "PolygonTable"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each Polygon As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetPolygonTables
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxPolygon(Polygon.No, plcConfig.No), Polygon))
            Next
            plcItems.AddRange(childItems)

            '...Continuing with FrequencyConverter
            typeNode = PlcNode.Nodes.Add(ltFreqConv.ToString)
            typeNode.ImageKey = "FrequencyConverter"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each FC As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetFrequencyConverters
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxFC(FC.No, plcConfig.No), FC))
            Next
            plcItems.AddRange(childItems)

            '...Special values
            typeNode = PlcNode.Nodes.Add(ltSpecialValues.ToString)
            typeNode.ImageKey = "Value"
            typeNode.SelectedImageKey = typeNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            typeNode.Tag = childItems

            For Each SpecialValue As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In plcConfig.GetValues
                childItems.Add(New CMListViewItemDefault(New PLC.ControlModules.BxValue(SpecialValue.No, plcConfig.No), SpecialValue))
            Next
            plcItems.AddRange(childItems)

            'Processing units (having their child control modules inside) at last
            '...Collect the Unit itself
            Dim unitsNode As TreeNode = PlcNode.Nodes.Add(ltUnits.ToString)
            unitsNode.ImageKey = "Unit"
            unitsNode.SelectedImageKey = unitsNode.ImageKey
            childItems = New List(Of CMListViewItemBase)
            unitsNode.Tag = childItems

            For Each UnitFromDB As DataBase.BatchConfiguration.Unit In plcConfig.GetUnits
                childItems.Add(New CMListViewItemUnit(New PLC.ControlModules.BxUnit(UnitFromDB.No, plcConfig.No), UnitFromDB))
            Next
            plcItems.AddRange(childItems)

            '...Continue with Each Unit inside the Unit Directory
            For Each UnitFromDB As DataBase.BatchConfiguration.Unit In plcConfig.GetUnits
                ' The node key is "PLC.Unit", for example PLC 1 and unit 3 give "1.3". SelectUnit
                ' searches for this key. The node text is the unit name.
                Dim UnitChildNode As TreeNode = unitsNode.Nodes.Add(String.Format("{0}.{1}", plcConfig.No, UnitFromDB.No), UnitFromDB.Name)
                UnitChildNode.ImageKey = "ControlModules"
                UnitChildNode.SelectedImageKey = UnitChildNode.ImageKey

                childItems = New List(Of CMListViewItemBase)
                UnitChildNode.Tag = childItems

                ' The unit itself comes first in its own list, ahead of its modules. It is a
                ' separate BxUnit object from the one in the units list above.
                childItems.Add(New CMListViewItemUnit(New PLC.ControlModules.BxUnit(UnitFromDB.No, plcConfig.No), UnitFromDB))

                For Each ControlModuleFromDB As DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase In UnitFromDB.GetControlModules
                    ' Unlike the type groups, CreateFromDatabase picks the module type from the
                    ' record.
                    childItems.Add(New CMListViewItemDefault(PLC.ControlModules.CMBase.CreateFromDatabase(ControlModuleFromDB), ControlModuleFromDB))
                Next
            Next
            ' Appended only once the PLC is complete, so the root list runs PLC by PLC in
            ' configuration order.
            RootNodeItems.AddRange(plcItems)
        Next

        ' Setting the selection raises AfterSelect, which fills the list view with every module.
        Me.TreeView.SelectedNode = NodeAllCMs
    End Sub
    Private Sub InitToolbar()
        ' Exactly one of the two panels is visible: the elevation button when the process is not
        ' elevated, and the download panel when it is.
        Me.RibbonPanelAdminPrivs.Visible = Not SeldaRio.Security.UAC.IsElevatedProcess()
        Me.RibbonPanelDownload.Visible = SeldaRio.Security.UAC.IsElevatedProcess()
    End Sub
#End Region

#Region "Logic"
    ''' <summary>
    ''' Searches every tree level by key and selects the first match. When nothing matches, the
    ''' selection does not change.
    ''' </summary>
    Public Sub SelectUnit(ByVal PLCNo As Integer, ByVal UnitNo As Integer)
        Dim Nodes() As TreeNode = Me.TreeView.Nodes.Find(String.Format("{0}.{1}", PLCNo, UnitNo), True)
        If Not Nodes Is Nothing Then
            If Nodes.Length > 0 Then
                Me.TreeView.SelectedNode = Nodes(0)
            End If
        End If
    End Sub
#End Region

#Region "Shutdown"
    ''' <summary>
    ''' Saving here also keeps the UpgradeRequired flag that the constructor cleared.
    ''' </summary>
    Private Sub Main_FormClosed(sender As System.Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        'Save maximized state in this users settings
        My.Settings.Maximized = (Me.WindowState = FormWindowState.Maximized)
        My.Settings.Save()
    End Sub
#End Region

#Region "Error Handling"
    ''' <summary>
    ''' Logs the exception first, then blocks on a modal dialog that shows it.
    ''' </summary>
    Private Sub ErrorHandling(ByVal ex As Exception)
        Log.Error(ex)
        Dim dialog As New ExceptionDialog(ex)
        dialog.ShowDialog()
    End Sub
#End Region

#Region "User I/O"
    ''' <summary>
    ''' Every node built in InitTreeView carries a list in its Tag, so the cast gets the node's
    ''' items and the list view shows them.
    ''' </summary>
    Private Sub TreeView_AfterSelect(sender As System.Object, e As TreeViewEventArgs) Handles TreeView.AfterSelect
        If Not Me.TreeView.SelectedNode Is Nothing Then
            Dim SelectedItems As List(Of CMListViewItemBase) = Me.TreeView.SelectedNode.Tag
            Me.CmListView.SelectedCMList = SelectedItems
        End If
    End Sub

    ''' <summary>
    ''' Resets the bar, replaces the online panel with the progress panel, and disables all four
    ''' export buttons until EndAsyncOperation.
    ''' </summary>
    Private Sub BeginAsyncOperation()
        Me.ProgressBar.Value = 0
        Me.RibbonPanelProgressOnline.Visible = True
        Me.RibbonPanelOnline.Visible = False
        Me.RibbonButtonToCSV.Enabled = False
        Me.RibbonButtonToExcel.Enabled = False
        Me.RibbonButtonToServer.Enabled = False
        Me.RibbonButtonToXml.Enabled = False
    End Sub
    ''' <summary>
    ''' Reverses each change made by BeginAsyncOperation, apart from the bar value.
    ''' </summary>
    Private Sub EndAsyncOperation()
        Me.RibbonPanelProgressOnline.Visible = False
        Me.RibbonPanelOnline.Visible = True
        Me.RibbonButtonToCSV.Enabled = True
        Me.RibbonButtonToExcel.Enabled = True
        Me.RibbonButtonToServer.Enabled = True
        Me.RibbonButtonToXml.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no selected node or no Tag. Otherwise it returns a new list of
    ''' the items' PLC modules in node order, which is empty for a node with no items.
    ''' </summary>
    Private Function GetSelectedModuleList() As List(Of CMBase)
        If Me.TreeView.SelectedNode Is Nothing Then Return Nothing
        If Me.TreeView.SelectedNode.Tag Is Nothing Then Return Nothing

        Dim selecteditems As List(Of CMListViewItemBase) = Me.TreeView.SelectedNode.Tag
        Dim list As New List(Of CMBase)
        For Each Item As CMListViewItemBase In selecteditems
            list.Add(Item.PlcTagData)
        Next

        Return list
    End Function
#End Region

#Region "Load Online"
    ''' <summary>
    ''' Does nothing when no node is selected. BackgroundWorker.RunWorkerAsync throws
    ''' InvalidOperationException if a run is still in progress.
    ''' </summary>
    Private Sub RefreshSelectedData()
        If Not Me.TreeView.SelectedNode Is Nothing Then
            Me.BeginAsyncOperation()

            Dim selectedItems As List(Of CMListViewItemBase) = Me.TreeView.SelectedNode.Tag
            Dim actStation As New List(Of CMBase)
            For Each item As CMListViewItemBase In selectedItems
                actStation.Add(item.PlcTagData)
            Next

            ' The module list reaches DoWork as e.Argument.
            Me.BackgroundWorkerLoadOnline.RunWorkerAsync(actStation)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Modules are grouped by PLC, so modules a, b, c on PLCs 1, 2, 1
    ''' become {1: [a, c], 2: [b]}. Each PLC is then read in turn and its time is logged. An empty
    ''' list returns at once, and RunWorkerCompleted still runs.
    ''' </summary>
    Private Sub BackgroundWorkerLoadOnline_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerLoadOnline.DoWork
        Try
            Dim list As List(Of CMBase) = CType(e.Argument, List(Of CMBase))
            If list.Count = 0 Then Return
            Dim PlcToModules As New Dictionary(Of Integer, List(Of CMBase))

            'CMs into a dictionary ordered by their PLCNo
            For Each CM As CMBase In list
                If Not PlcToModules.ContainsKey(CM.PlcNo) Then PlcToModules.Add(CM.PlcNo, New List(Of CMBase))
                PlcToModules(CM.PlcNo).Add(CM)
            Next

            'Load them
            For Each PlcNo As Integer In PlcToModules.Keys
                Dim swMain As New Stopwatch
                swMain.Start()
                ' The reader raises ModuleLoaded as it works through the list, which feeds the
                ' progress bar.
                Me.CMReaders(PlcNo).ReadModules(PlcToModules(PlcNo))
                LogOnlineStatistics(swMain.Elapsed, PlcToModules(PlcNo).Count)
            Next
        Catch ex As Exception
            ' After a failure, the PLCs left in the loop are not read.
            Log.Error(Me.ltConectionError.ToString, ex)

            'cancel autorefresh
            AutoRefresh = False
            'show exception dialog
            Dim d As Form = New ExceptionDialog(ex, Me.ltConectionError.ToString)
            ' Kept above the main window so the error is not hidden behind it.
            d.TopMost = True
            d.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. With auto-refresh, the progress panel stays visible and the timer
    ''' waits one interval before the next read. Otherwise the ribbon is restored.
    ''' </summary>
    Private Sub BackgroundWorkerLoadOnline_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerLoadOnline.RunWorkerCompleted
        If AutoRefresh Then
            Me.TimerAutoRefresh.Start()
        Else
            Me.EndAsyncOperation()
        End If
    End Sub

    Private Sub CMReader_ModuleLoaded(sender As Object, e As SeldaRio.BatchXpert.PLC.CMReader.ModuleLoadedEventArgs)
        ' Converts the count into a percentage. For example, module 3 of 8 gives 37.5, which CInt
        ' rounds to even, giving 38.
        BackgroundWorkerLoadOnline.ReportProgress(CInt(e.ModuleNo / e.ModuleCount * 100))
    End Sub

    Private Sub BackgroundWorkerLoadOnline_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorkerLoadOnline.ProgressChanged
        ' ProgressChanged is raised on the UI thread, so the bar can be set directly.
        Me.ProgressBar.Value = e.ProgressPercentage
    End Sub

    Private Sub LogOnlineStatistics(ByVal Runtime As TimeSpan, ByVal ModCount As Integer)
        ' Modules per second to two decimals, for example 50 modules in 2.5 s gives 20. Double
        ' division by a zero runtime gives Infinity rather than an exception.
        Log.Debug(String.Format("Loaded {0} modules in {1}: {2} mod/sec", ModCount, Runtime, (ModCount / Runtime.TotalSeconds).ToString("0.##")))
    End Sub
#End Region

#Region "Export"
    ''' <summary>
    ''' RunWorkerAsync takes one argument, so the module list and the exporter travel together.
    ''' </summary>
    Private Class ExportArgs
        Public List As List(Of CMBase)
        Public Exporter As CMExporterBase
    End Class

    ''' <summary>
    ''' Runs on the worker thread. The exporter is declared outside the Try so the Finally block can
    ''' detach the progress handler, and it is Nothing if the argument cast failed. An empty list or
    ''' a missing exporter ends the run, and the completion handler still restores the ribbon.
    ''' </summary>
    Private Sub BackgroundWorkerExport_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerExport.DoWork
        Dim Exporter As CMExporterBase = Nothing
        Try
            Dim args As ExportArgs = CType(e.Argument, ExportArgs)
            Dim list As List(Of CMBase) = args.List
            Exporter = args.Exporter

            If list.Count = 0 Then Return
            If Exporter Is Nothing Then Return

            Dim SwMain As New Stopwatch
            SwMain.Start()
            ' Attached only for this run and detached in Finally, so the exporter does not keep a
            ' link to this form.
            AddHandler Exporter.ModuleExported, AddressOf CMExporter_ModuleExported
            Exporter.ExportModules(list)
            LogExportStatistics(SwMain.Elapsed, list.Count)

        Catch ex As Exception
            Log.Error(ex)
            Dim dialog As New ExceptionDialog(ex)
            dialog.ShowDialog()

        Finally
            If Not Exporter Is Nothing Then RemoveHandler Exporter.ModuleExported, AddressOf CMExporter_ModuleExported
        End Try
    End Sub

    ''' <summary>
    ''' Exports have no auto-refresh, so every completion restores the ribbon.
    ''' </summary>
    Private Sub BackgroundWorkerExport_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerExport.RunWorkerCompleted
        Me.EndAsyncOperation()
    End Sub

    Private Sub CMExporter_ModuleExported(ByVal sender As Object, ByVal e As CMExporterBase.ModuleExportedEventArgs)
        ' Uses the same percentage calculation as the online reader.
        BackgroundWorkerExport.ReportProgress(CInt(e.ModuleNo / e.ModuleCount * 100))
    End Sub

    Private Sub LogExportStatistics(ByVal Runtime As TimeSpan, ByVal ModCount As Integer)
        ' Same calculation as LogOnlineStatistics.
        Log.Debug(String.Format("Exported {0} modules in {1}: {2} mod/sec", ModCount, Runtime, (ModCount / Runtime.TotalSeconds).ToString("0.##")))
    End Sub

#End Region

#Region "CommandBar"
    Private Sub RibbonButtonRefreshData_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonRefreshData.Click
        Try
            RefreshSelectedData()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonFilter_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonFilter.Click
        Try
            ' The dialog edits the list view's filter object, and RefreshData applies it however
            ' the dialog was closed.
            Dim dialog As New FilterOptionsDialog(Me.CmListView.Filter)
            dialog.ShowDialog()
            Me.CmListView.RefreshData()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A single find dialog lives as long as the form and is shown modeless, so each FindNext
    ''' searches the list view again.
    ''' </summary>
    Private WithEvents findDialog As New FindDialog
    Private Sub RibbonButtonFind_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonFind.Click
        findDialog.Show()
    End Sub
    Private Sub findDialog_FindNext(sener As Object, e As FindDialog.FindNextEventArgs) Handles findDialog.FindNext
        Me.CmListView.FindNext(e.FindText)
    End Sub

    ''' <summary>
    ''' Writes to the database through the default SQL connection, so no file is chosen. The worker
    ''' starts before the modal progress dialog opens. The dialog's Cancel event asks the exporter
    ''' to stop, and the export handler's finally step detaches its progress event.
    ''' </summary>
    Private Sub RibbonButtonToServer_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonToServer.Click
        Try
            BeginAsyncOperation()
            Dim list As List(Of CMBase) = GetSelectedModuleList()
            Dim Exporter As New CMDatabaseExporter(DataBase.BatchConfig.DefaultSQLConnectionString)
            If list Is Nothing Then Return
            BackgroundWorkerExport.RunWorkerAsync(New ExportArgs With {.List = list, .Exporter = Exporter})

            Dim dialog As New BackgroudWorkerDialog(BackgroundWorkerExport)
            AddHandler dialog.Cancel, Sub()
                                          Exporter.Cancel()
                                      End Sub
            dialog.ShowDialog()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonToExcel_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonToExcel.Click
        Try
            ' Cancelling the file dialog returns before BeginAsyncOperation, so the ribbon is left
            ' as it was.
            Dim ExcelFileDialog As New SaveFileDialog With {.Filter = "Excel Files|*.xlsx", .InitialDirectory = "C:\Daten\"}
            If ExcelFileDialog.ShowDialog <> DialogResult.OK Then Return

            BeginAsyncOperation()

            ' The extension check ignores case. "Report" becomes "Report.xlsx", while
            ' "Report.XLSX" is kept as it is.
            If Not ExcelFileDialog.FileName.ToLower.EndsWith(".xlsx") Then ExcelFileDialog.FileName &= ".xlsx"

            Dim list As List(Of CMBase) = GetSelectedModuleList()
            Dim Exporter As New CMXlsxExporter(New FileInfo(ExcelFileDialog.FileName))
            If list Is Nothing Then Return
            BackgroundWorkerExport.RunWorkerAsync(New ExportArgs With {.List = list, .Exporter = Exporter})

            ' The modal dialog watches the worker. Its Cancel event stops the exporter built
            ' above.
            Dim dialog As New BackgroudWorkerDialog(BackgroundWorkerExport)
            AddHandler dialog.Cancel, Sub()
                                          Exporter.Cancel()
                                      End Sub
            dialog.ShowDialog()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonToCSV_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonToCSV.Click
        Try
            ' Same sequence as the Excel export, with a CSV exporter.
            Dim CSVFileDialog As New SaveFileDialog With {.Filter = "coma separated values|*.csv", .InitialDirectory = "C:\Daten\"}
            If CSVFileDialog.ShowDialog <> DialogResult.OK Then Return

            BeginAsyncOperation()

            ' Adds ".csv" unless the name already ends with it, in any case.
            If Not CSVFileDialog.FileName.ToLower.EndsWith(".csv") Then CSVFileDialog.FileName &= ".csv"

            Dim list As List(Of CMBase) = GetSelectedModuleList()
            Dim Exporter As New CMCsvExporter(New FileInfo(CSVFileDialog.FileName))
            If list Is Nothing Then Return
            BackgroundWorkerExport.RunWorkerAsync(New ExportArgs With {.List = list, .Exporter = Exporter})

            Dim dialog As New BackgroudWorkerDialog(BackgroundWorkerExport)
            AddHandler dialog.Cancel, Sub()
                                          Exporter.Cancel()
                                      End Sub
            dialog.ShowDialog()

        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonToXml_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonToXml.Click
        Try
            ' Same sequence as the Excel export, with an XML exporter.
            Dim XmlFileDialog As New SaveFileDialog With {.Filter = "Extensible markup Language|*.xml", .InitialDirectory = "C:\Daten\"}
            If XmlFileDialog.ShowDialog <> DialogResult.OK Then Return

            BeginAsyncOperation()

            ' Adds ".xml" unless the name already ends with it, in any case.
            If Not XmlFileDialog.FileName.ToLower.EndsWith(".xml") Then XmlFileDialog.FileName &= ".xml"

            Dim list As List(Of CMBase) = GetSelectedModuleList()
            Dim Exporter As New CMXmlExporter(New FileInfo(XmlFileDialog.FileName))
            If list Is Nothing Then Return
            BackgroundWorkerExport.RunWorkerAsync(New ExportArgs With {.List = list, .Exporter = Exporter})

            Dim dialog As New BackgroudWorkerDialog(BackgroundWorkerExport)
            AddHandler dialog.Cancel, Sub()
                                          Exporter.Cancel()
                                      End Sub
            dialog.ShowDialog()

        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub


    ''' <summary>
    ''' The flag is cleared and the timer stopped first, so a read that finishes afterwards does not
    ''' schedule another. Each reader is then asked to cancel.
    ''' </summary>
    Private Sub RibbonButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonCancelOnline.Click
        'disable autoRefresh
        Me.AutoRefresh = False
        TimerAutoRefresh.Stop()

        'cancel all CM readers
        For Each PlcReader As CMReader In Me.CMReaders.Values
            PlcReader.Cancel()
        Next

        ' If no read is running, for example while waiting on the timer, the ribbon is restored
        ' now. Otherwise RunWorkerCompleted restores it because AutoRefresh is now False.
        If Not BackgroundWorkerLoadOnline.IsBusy Then Me.EndAsyncOperation()
    End Sub

    Private Sub RibbonButtonAutoRefresh_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonAutoRefresh.Click
        RibbonButtonAutoRefresh.ShowDropDown()
    End Sub

    Private Sub RibbonButtonSlow_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonSlow.Click
        ' The interval is the wait between the end of one read and the start of the next, because
        ' RunWorkerCompleted restarts the timer. Here it is 60 s, against 30 s for Normal and 10 s
        ' for Fast.
        Me.TimerAutoRefresh.Interval = 60000
        Me.AutoRefresh = True
        Me.RefreshSelectedData()
    End Sub

    Private Sub RibbonButtonNormal_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNormal.Click
        Me.TimerAutoRefresh.Interval = 30000
        Me.AutoRefresh = True
        Me.RefreshSelectedData()
    End Sub

    Private Sub RibbonButtonFast_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonFast.Click
        Me.TimerAutoRefresh.Interval = 10000
        Me.AutoRefresh = True
        Me.RefreshSelectedData()
    End Sub

    Private Sub TimerAutoRefresh_Tick(sender As System.Object, e As System.EventArgs) Handles TimerAutoRefresh.Tick
        ' Stopped first so no tick falls during the read. The completion handler starts the timer
        ' again.
        TimerAutoRefresh.Stop()
        RefreshSelectedData()
    End Sub

    Private Sub RibbonButtonPrintPreview_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonPrintPreview.Click
        ' Builds a printable document from what the list view currently shows, titled "Tag
        ' values".
        Dim Dialog As New SeldaRio.Forms.Printing.AdvancedPrintPreviewDialog With {.Document = SeldaRio.Forms.Printing.PrintHelper.PrintListView(Me.CmListView.ListView, "Tag values")}
        Dialog.ShowDialog()
    End Sub

    Private Sub RibbonButtonPrint_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonPrint.Click
        Dim Dialog As New System.Windows.Forms.PrintDialog With {.Document = SeldaRio.Forms.Printing.PrintHelper.PrintListView(Me.CmListView.ListView, "Tag values")}
        ' Prints only when the print dialog is confirmed.
        If Dialog.ShowDialog() = DialogResult.OK Then Dialog.Document.Print()
    End Sub

    Private Sub RibbonOrbMenuItemExit_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbMenuItemExit.Click
        Me.Close()
    End Sub

    Private Sub RibbonOrbOptionButtonLanguage_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbOptionButtonLanguage.Click
        Dim dialog As New SeldaRio.Forms.CultureSelectionDialog
        dialog.ShowDialog()
    End Sub

    Private Sub RibbonOrbOptionButtonAbout_Click(sender As Object, e As System.EventArgs) Handles RibbonOrbOptionButtonAbout.Click
        Dim AboutDialog As New SeldaRio.Forms.AboutDialog
        AboutDialog.ShowDialog()
    End Sub

    Private Sub RibbonButtonDownloadSelected_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonDownloadSelected.Click
        ' Works on the rows selected in the list view, not on the tree node.
        Dim dialog As New ModuleDownloadWarning(Me.CmListView.SelectedItems)
        dialog.ShowDialog()
    End Sub

    Private Sub RibbonButtonAdminRequired_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonAdminRequired.Click
        Try
            ' An error in elevation goes to the error dialog.
            SeldaRio.Security.UAC.ElevateCurrentProcess()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

    Private Sub RibbonButtonSettings_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonSettings.Click
        Dim settingsForm As New SettingsForm
        settingsForm.ShowDialog()
    End Sub
#End Region

#Region "ContextMenu"

    Private Sub SelectAllToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        Me.CmListView.SelectAllItems()
    End Sub

    Private Sub SelectNoneToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SelectNoneToolStripMenuItem.Click
        Me.CmListView.SelectNoneItem()
    End Sub

    Private Sub UploadSelectedToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UploadSelectedToolStripMenuItem.Click
        ' Reads only the rows selected in the list view and does nothing while a read is running.
        ' AutoRefresh is left unchanged, so if it is on, completion restarts the timer.
        If BackgroundWorkerLoadOnline.IsBusy Then Return
        BeginAsyncOperation()

        Dim SelectedCmItems As List(Of CMListViewItemBase) = Me.CmListView.SelectedItems
        Dim SelectedModules As New List(Of CMBase)
        For Each CmItem As CMListViewItemBase In SelectedCmItems
            SelectedModules.Add(CmItem.PlcTagData)
        Next

        BackgroundWorkerLoadOnline.RunWorkerAsync(SelectedModules)
    End Sub

    Private Sub ContextMenuStripModuleList_Opened(sender As System.Object, e As System.EventArgs) Handles ContextMenuStripModuleList.Opened
        ' Upload is enabled only when the load worker is idle. Download is shown only for an
        ' elevated process, like the download panel.
        Me.UploadSelectedToolStripMenuItem.Enabled = Not Me.BackgroundWorkerLoadOnline.IsBusy
        Me.DownloadSelectedToolStripMenuItem.Visible = SeldaRio.Security.UAC.IsElevatedProcess()
    End Sub

    Private Sub DownloadSelectedToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DownloadSelectedToolStripMenuItem.Click
        ' Same warning dialog as the download ribbon button, for the selected rows.
        Dim dialog As New ModuleDownloadWarning(Me.CmListView.SelectedItems)
        dialog.ShowDialog()
    End Sub

#End Region

End Class
