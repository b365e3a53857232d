' Keeps groups of trend items in group files, draws their recorded values as line series on a
' chart, and exports, prints or images the result. Groups are loaded into TrendGroups, mirrored
' into the tree view and edited in memory until Save writes them. The tree's selected node decides
' which group and item the toolbar and the data actions work on. Drawing, exports and printing all
' run the selected group's items through the shared Filter. The chart takes its X axis from
' XAxisMode and its point labels from ShowLabel, and most ribbon handlers send any exception to
' HandleError.
Imports System.Data.OleDb
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.Forms
Imports SeldaRio.Forms.Charting
Imports SeldaRio.Strings
Imports OfficeOpenXml
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing

Public Class BDE_Trend_View

    ''' <summary>
    ''' Shows the exception in a modal ExceptionDialog, so the handlers that catch into it keep a
    ''' failure from leaving the event.
    ''' </summary>
    Public Sub HandleError(ex As Exception)
        Dim D As New ExceptionDialog(ex)
        D.ShowDialog()
    End Sub

#Region "BatchXpert Elements"

    Private _SelectionForm As SelectPhaseIDDialog
    ''' <summary>
    ''' Created on first use; after that, the same dialog instance serves every Add Value click.
    ''' </summary>
    Private ReadOnly Property SelectionForm() As SelectPhaseIDDialog
        Get
            If _SelectionForm Is Nothing Then
                _SelectionForm = New SelectPhaseIDDialog
            End If
            Return _SelectionForm
        End Get
    End Property
#End Region

#Region "Settings"
    Private _ShowLabel As Boolean
    ''' <summary>
    ''' When true, every point drawn gets a "Batch: n" label. The ShowLabels button flips it and
    ''' redraws.
    ''' </summary>
    Private Property ShowLabel() As Boolean
        Get
            Return _ShowLabel
        End Get
        Set(ByVal value As Boolean)
            _ShowLabel = value
        End Set
    End Property

    ''' <summary>
    ''' Picks each point's X value, either the value's Time or its BatchNo. BatchNo mode also sorts
    ''' the values by batch number before plotting.
    ''' </summary>
    Private Enum XAxisModeOptions
        Time
        BatchNo
    End Enum
    Private _XAxisMode As XAxisModeOptions = XAxisModeOptions.Time
    Private Property XAxisMode As XAxisModeOptions
        Get
            Return _XAxisMode
        End Get
        Set(ByVal value As XAxisModeOptions)
            _XAxisMode = value
        End Set
    End Property


    Private _Filter As New BDETrendItemFilter
    ''' <summary>
    ''' One filter shared by the view. It is assigned to each trend item before that item's values
    ''' are loaded for the chart or the exports, and to each newly added item. The
    ''' FilterSelectionDialog result replaces it.
    ''' </summary>
    Private Property Filter() As BDETrendItemFilter
        Get
            Return _Filter
        End Get
        Set(ByVal value As BDETrendItemFilter)
            _Filter = value
        End Set
    End Property
#End Region


#Region "Get Something from Settings"
    Private ReadOnly Property SelectedTrendGroup() As BDETrendGroupFile
        Get
            Return TryFindSelectedTag(GetType(BDETrendGroupFile))
        End Get
    End Property

    Private ReadOnly Property SelectedTrendItem() As BDETrendParameterItem
        Get
            Return TryFindSelectedTag(GetType(BDETrendParameterItem))
        End Get
    End Property

    ''' <summary>
    ''' Walks from the selected node up through its parents and returns the first Tag whose exact
    ''' type is T, so selecting a child node can still resolve to an ancestor's Tag. The type
    ''' compare uses Is, so a subclass of T does not match. Returns Nothing when no node is selected
    ''' or no node on the path carries a matching Tag.
    ''' </summary>
    Private Function TryFindSelectedTag(T As Type) As Object
        Dim Node = TreeView.SelectedNode
        Do While (Node IsNot Nothing)
            If Node.Tag IsNot Nothing Then
                If Node.Tag.GetType Is T Then
                    Return Node.Tag
                End If
            End If
            Node = Node.Parent
        Loop
        Return Nothing
    End Function
#End Region

#Region "Groups and Items"
    ''' <summary>
    ''' TrendGroups is the in-memory list the tree shows. RemovedGroups holds removed groups that
    ''' had a file, waiting for Save to delete them.
    ''' </summary>
    Private TrendGroups As New List(Of BDETrendGroupFile)
    Private RemovedGroups As New List(Of BDETrendGroupFile)

    ''' <summary>
    ''' Throws away unsaved edits and pending removals before reading every group file again.
    ''' Clearing RemovedGroups here means a group removed but not yet saved comes back from its
    ''' file.
    ''' </summary>
    Private Sub LoadTrendConfigs()
        TrendGroups.Clear()
        RemovedGroups.Clear()

        For Each FIle In BDETrendGroupFile.GetTrendGroupFileNames()
            TrendGroups.Add(BDETrendGroupFile.LoadNew(FIle.FullName))
        Next

        RefreshConfigView()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch, one group node per group with one child node per trend item.
    ''' The old nodes are gone, so the toolbar is recomputed against whatever node is selected
    ''' afterwards.
    ''' </summary>
    Private Sub RefreshConfigView()

        TreeView.Nodes.Clear()

        For Each G In TrendGroups
            Dim N = New BDETrendGroupTreeItem(G)
            TreeView.Nodes.Add(N)

            For Each Value In G.TrendItems
                Dim VN = New BDETrendTreeItem(Value)
                N.Nodes.Add(VN)
            Next
        Next

        RefreshToolbar()

    End Sub

    ''' <summary>
    ''' Groups are written first and the files of removed groups deleted after, save a file that a
    ''' shown group of the same name has just written. Nothing reaches disk before this runs.
    ''' </summary>
    Private Sub SaveTrendConfigs()
        For Each G In TrendGroups
            G.Save()
        Next

        For Each G In RemovedGroups
            ' FileInfo.FullName is already absolute, and each shown group's FileName goes through
            ' GetFullPath. This lets a relative path and an absolute path to the same file compare
            ' equal.
            Dim FI As New IO.FileInfo(G.FileName)
            If FI.Exists AndAlso Not TrendGroups.Exists(Function(Shown) String.Equals(IO.Path.GetFullPath(Shown.FileName), FI.FullName, StringComparison.OrdinalIgnoreCase)) Then FI.Delete()
        Next
        ' Emptied so a later Save does not try the same deletions again.
        RemovedGroups.Clear()

    End Sub

    ''' <summary>
    ''' Edit Value and Remove Value need a trend item on the selected node's path, and Add Value
    ''' needs a group on it.
    ''' </summary>
    Private Sub RefreshToolbar()
        RibbonButtonEditValue.Enabled = SelectedTrendItem IsNot Nothing
        RibbonButtonRemoveValue.Enabled = SelectedTrendItem IsNot Nothing
        RibbonButtonAddValue.Enabled = SelectedTrendGroup IsNot Nothing
    End Sub

#End Region


#Region "Draw"
    ''' <summary>
    ''' With no group selected this returns at once and leaves the chart as it was. Otherwise all
    ''' series are dropped and rebuilt, one per trend item, after the item has been given the
    ''' current Filter.
    ''' </summary>
    Private Sub LoadDataForSelectedGroup()
        If SelectedTrendGroup IsNot Nothing Then
            Chart.Series.Clear()
            Chart.ChartAreas(0).AxisX.IntervalType = DateTimeIntervalType.Number
            Chart.ChartAreas(0).AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount

            For Each TI In SelectedTrendGroup.TrendItems
                TI.Filter = Filter
                AddSeriesToChart(TI)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds one line series named by the item's ToString and fills it from a fresh
    ''' BDETrendItemLoader.
    ''' </summary>
    Private Sub AddSeriesToChart(TI As BDETrendParameterItem)
        Dim S = Chart.Series.Add(TI.ToString)

        S.ChartType = DataVisualization.Charting.SeriesChartType.Line
        S.MarkerStyle = DataVisualization.Charting.MarkerStyle.Circle

        Dim Values = TI.GetValues(New BDETrendItemLoader)

        Select Case XAxisMode
            Case XAxisModeOptions.Time
                S.XValueType = ChartValueType.DateTime
            Case XAxisModeOptions.BatchNo
                S.XValueType = ChartValueType.Int64

                ' Only in BatchNo mode are the values reordered ascending by batch number, so the
                ' line joins the points in batch order. In Time mode they stay in the loader's
                ' order.
                Values.Sort(Function(x, y)
                                Return x.BatchNo.CompareTo(y.BatchNo)
                            End Function)

        End Select

        ' Each loaded value becomes one point. Its tooltip carries the batch, start time, value
        ' and unit, and its Tag holds the value object itself.
        For Each V In Values
            Dim p As New DataVisualization.Charting.DataPoint
            Select Case XAxisMode
                Case XAxisModeOptions.Time
                    p.SetValueXY(V.Time, V.Value)
                Case XAxisModeOptions.BatchNo
                    p.SetValueXY(V.BatchNo, V.Value)
            End Select

            If ShowLabel Then
                p.Label = "Batch: " & V.BatchNo
            End If

            p.ToolTip = String.Format("Batch: {0} from: {1} with Value {2} {3}",
                      V.BatchNo, V.BatchStartTime.ToString, V.Value, V.BDETrendItem.Parameter.UnitOfMeasurement)

            ' The label tooltip reuses the point tooltip, so hovering a label shows the same text.
            p.LabelToolTip = p.ToolTip
            p.MarkerSize = 10
            p.MarkerStyle = DataVisualization.Charting.MarkerStyle.Circle
            p.Tag = V


            S.Points.Add(p)
        Next
    End Sub

    Private Sub RibbonButtonLoadData_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonLoadData.Click
        Try
            LoadDataForSelectedGroup()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
#End Region

#Region "Save and Add and Edit"

    Private Sub RibbonButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonSave.Click
        Try
            SaveTrendConfigs()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' The dialog starts from the current filter. On OK its filter replaces the shared one and the
    ''' chart is redrawn with it. On any other result both the filter and the chart stay as they
    ''' were.
    ''' </summary>
    Private Sub RibbonButtonTimeSpan_Click(sender As System.Object, e As EventArgs) Handles RibbonButtonTimeSpan.Click
        Try
            Dim D As New FilterSelectionDialog(Filter)
            If D.ShowDialog = Windows.Forms.DialogResult.OK Then
                Filter = D.Filter
                LoadDataForSelectedGroup()
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
#End Region

#Region "Export"
    Private Sub RibbonButtonExportExcel_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonExportExcel.Click
        Try
            ExportAsXlsx()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonExportCSV_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonExportCSV.Click
        Try
            ExportAsCSV()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


#End Region


#Region "Tree Edit"
    Private Sub RibbonButtonAddGroup_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonAddGroup.Click
        Try
            ' The suggested name counts the groups already listed. With three groups it offers
            ' "Group Name 3". The new group exists only in TrendGroups until Save writes it.
            Dim S As New SingleStringSelectDialog("Please Enter Name", "Group Name " & TrendGroups.Count)
            If S.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim G As New BDETrendGroupFile
                G.Name = S.UserInputText
                TrendGroups.Add(G)
                RefreshConfigView()
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonRemoveGroup_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonRemoveGroup.Click
        Try
            Dim SelectedTrendGroup = Me.SelectedTrendGroup
            If SelectedTrendGroup Is Nothing Then
                Exit Sub
            End If
            ' A group with a file goes into RemovedGroups so that the next Save deletes it; until then
            ' the file stays on disk and Load brings the group back.
            If SelectedTrendGroup.FileName IsNot Nothing Then RemovedGroups.Add(SelectedTrendGroup)
            TrendGroups.Remove(SelectedTrendGroup)
            RefreshConfigView()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonEditGroup_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonEditGroup.Click
        Try
            Dim SelectedTrendGroup = Me.SelectedTrendGroup
            If SelectedTrendGroup Is Nothing Then
                Exit Sub
            End If

            ' The property grid edits the group object in place, and those changes reach disk only
            ' on Save.
            Dim D As New PropertyGridDialog(SelectedTrendGroup)
            D.ShowDialog()

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs a group on the selected path. The new item is attached to that group with the
    ''' parameter, recipe, phase and area picked in the shared selection dialog.
    ''' </summary>
    Private Sub RibbonButtonAddValue_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonAddValue.Click
        Try
            Dim SelectedTrendGroup = Me.SelectedTrendGroup
            If SelectedTrendGroup Is Nothing Then
                Exit Sub
            End If

            Dim D = SelectionForm
            If D.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' An OK without a chosen parameter shows a message and adds nothing.
                If D.SelectedParameter Is Nothing Then
                    MsgBox("Please Select an Parameter from the Dialog")
                    Exit Sub
                End If

                Dim I As New BDETrendParameterItem
                I.ParameterID = D.SelectedParameter.BC_PARAM_ID
                I.ProgramNo = D.SelectedRecipe.NO
                I.StepNo = D.SelectedPhase.NO
                I.BatchAreaNo = D.SelectedArea.NO
                ' New items get the current Filter right away, like the items reloaded for the
                ' chart.
                I.Filter = Filter
                SelectedTrendGroup.TrendItems.Add(I)
                RefreshConfigView()
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Both a group and a trend item must lie on the selected node's path before the item is taken
    ''' out of that group.
    ''' </summary>
    Private Sub RibbonButtonRemoveValue_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonRemoveValue.Click
        Try
            Dim SelectedTrendGroup = Me.SelectedTrendGroup
            If SelectedTrendGroup Is Nothing Then
                Exit Sub
            End If

            Dim SelectedTrendItem = Me.SelectedTrendItem
            If SelectedTrendItem Is Nothing Then
                Exit Sub
            End If

            SelectedTrendGroup.TrendItems.Remove(SelectedTrendItem)
            RefreshConfigView()

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    Private Sub RibbonButtonEditValue_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonEditValue.Click
        Try
            Dim SelectedTrendItem = Me.SelectedTrendItem
            If SelectedTrendItem Is Nothing Then
                Exit Sub
            End If
            ' Edits the item in place through the property grid, and the change is kept only in
            ' memory until Save.
            Dim D As New PropertyGridDialog(SelectedTrendItem)
            D.ShowDialog()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

#End Region


#Region "orb"
    Private Sub RibbonButtonPrintPreview_Click(sender As Object, e As EventArgs) Handles RibbonButtonPrintPreview.Click
        Try
            PrinPreviewCurrentView()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonPrint_Click(sender As Object, e As EventArgs) Handles RibbonButtonPrint.Click
        Try
            PrinCurrentView()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonExportJpg_Click(sender As Object, e As EventArgs) Handles RibbonButtonExportJpg.Click
        Try
            ExportAsJpeg()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonLoad_Click(sender As Object, e As EventArgs) Handles RibbonButtonLoad.Click
        Try
            LoadTrendConfigs()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Checks the drop-down button that matches XAxisMode and copies the checked item's text onto
    ''' the X axis button, so it names the current mode. Rerun on a culture change because the item
    ''' texts change with the language.
    ''' </summary>
    Private Sub RefreshXAxisButton()
        RibbonButtonTime.Checked = XAxisMode = XAxisModeOptions.Time
        RibbonButtonBatchNo.Checked = XAxisMode = XAxisModeOptions.BatchNo
        For Each i In RibbonButtonXAxis.DropDownItems
            If i.Checked Then
                RibbonButtonXAxis.Text = i.Text
            End If
        Next
    End Sub
    Private Sub RibbonButtonTime_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonTime.Click
        Try
            XAxisMode = XAxisModeOptions.Time
            LoadDataForSelectedGroup()
        Catch ex As Exception
            HandleError(ex)
        Finally
            ' Runs in Finally so the buttons match XAxisMode even when the redraw failed.
            RefreshXAxisButton()
        End Try
    End Sub

    Private Sub RibbonButtonBatchNo_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonBatchNo.Click
        Try
            XAxisMode = XAxisModeOptions.BatchNo
            LoadDataForSelectedGroup()
        Catch ex As Exception
            HandleError(ex)
        Finally
            RefreshXAxisButton()
        End Try
    End Sub

    ''' <summary>
    ''' Subscribed in the form's Load, so the X axis button picks up the item texts of the new
    ''' language.
    ''' </summary>
    Private Sub UICultureChaned(sender As Object, e As SeldaRio.Localization.UICultureChangedEventArgs)
        RefreshXAxisButton()
    End Sub
    Private Sub TreeView_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        RefreshToolbar()
    End Sub
    ''' <summary>
    ''' Sets the ribbon color theme, loads the group files into the tree, and brings the toolbar and
    ''' X axis button in line with the starting state. It then subscribes to culture changes.
    ''' </summary>
    Private Sub BDE_Trend_View_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            System.Windows.Forms.Theme.ColorTable = New Windows.Forms.RibbonProfesionalRendererColorTableWindows8
            LoadTrendConfigs()
            RefreshToolbar()
            RefreshXAxisButton()
            AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, AddressOf UICultureChaned
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub

    Private Sub RibbonButtonShowLabels_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonShowLabels.Click

        Try
            ' Flips the label setting, mirrors it on the button and redraws, since labels are only
            ' set when points are built.
            ShowLabel = Not ShowLabel
            RibbonButtonShowLabels.Checked = ShowLabel
            LoadDataForSelectedGroup()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one DataTable per trend item of the selected group, all with the same eleven columns,
    ''' and returns Nothing when no group is selected. Columns added by name alone are String typed,
    ''' so every cell is stored as text.
    ''' </summary>
    Private Function PrepareDataSet() As DataSet

        If SelectedTrendGroup Is Nothing Then
            Return Nothing
        End If

        Dim DS As New DataSet

        For Each TI In SelectedTrendGroup.TrendItems
            TI.Filter = Filter
            Dim dt As New DataTable()
            dt.Columns.Add("Time")
            dt.Columns.Add("BatchArea")
            dt.Columns.Add("Class")
            dt.Columns.Add("Phase")
            dt.Columns.Add("Step")
            dt.Columns.Add("Parameter")
            dt.Columns.Add("Recipe")
            dt.Columns.Add("BatchNo")
            dt.Columns.Add("ValueName")
            dt.Columns.Add("Value")
            dt.Columns.Add("UnitOfMeasurement")
            DS.Tables.Add(dt)

            For Each V In TI.GetValues(New BDETrendItemLoader)
                ' The table takes the item's name inside the value loop, so only an item with at
                ' least one value gets its name.
                dt.TableName = TI.ToString
                ' Class is the parameter's grandparent and Phase its parent. ValueName repeats the
                ' item name on every row.
                dt.Rows.Add(V.Time, TI.BatchArea.ToString, TI.Parameter.Parent.Parent.ToString, TI.Parameter.Parent.ToString, TI.StepNo, TI.Parameter.ToString, TI.Recipe.ToString, V.BatchNo, TI.ToString, V.Value, TI.Parameter.UnitOfMeasurement)
            Next
        Next

        Return DS
    End Function

    ''' <summary>
    ''' The save dialog is preset with the group name. All item tables are merged into one; they
    ''' share the same columns, so their rows stack under one header. The text is then written with
    ''' append False, replacing any existing file.
    ''' </summary>
    Private Sub ExportAsCSV()
        SaveFileDialogCSV.FileName = SelectedTrendGroup.Name
        If SaveFileDialogCSV.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim CW As New CSVStringWriter()
            Dim dt As New DataTable()
            For Each DTCurrent As DataTable In PrepareDataSet().Tables
                dt.Merge(DTCurrent)
            Next
            FileIO.FileSystem.WriteAllText(SaveFileDialogCSV.FileName, CW.toString(dt), False)
        End If
    End Sub

    ''' <summary>
    ''' Writes one worksheet per item table that has rows, named after that table, with the column
    ''' names in row 1 and the data from row 2. For example, 5 rows of the 11 columns fill A1 to K6.
    ''' Tables without rows get no sheet.
    ''' </summary>
    Private Sub ExportAsXlsx()
        SaveFileDialogXlsx.FileName = SelectedTrendGroup.Name
        If SaveFileDialogXlsx.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim p As New ExcelPackage()
            For Each DTCurrent As DataTable In PrepareDataSet().Tables
                If DTCurrent.Rows.Count = 0 Then
                    Continue For
                End If

                Dim sh = p.Workbook.Worksheets.Add(DTCurrent.TableName)
                Dim xValue = 1
                Dim yValue = 1
                For Each DC As DataColumn In DTCurrent.Columns
                    sh.Cells(1, xValue).Value = DC.ColumnName
                    xValue += 1
                Next
                yValue = 2
                For Each R As DataRow In DTCurrent.Rows()
                    xValue = 1
                    For Each DC As DataColumn In DTCurrent.Columns
                        sh.Cells(yValue, xValue).Value = R(DC.ColumnName)
                        xValue += 1
                    Next
                    yValue += 1
                Next
            Next
            p.SaveAs(New FileInfo(SaveFileDialogXlsx.FileName))
        End If
    End Sub

    Private Sub ExportAsJpeg()
        SaveFileDialogJpg.FileName = SelectedTrendGroup.Name
        If SaveFileDialogJpg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Redraws first so the image shows the current group, filter and axis mode. The chart
            ' is then painted at a fixed 800 by 600 pixels into the bitmap and saved as JPEG.
            LoadDataForSelectedGroup()
            Dim b As New Bitmap(800, 600)
            Chart.Printing.PrintPaint(System.Drawing.Graphics.FromImage(b), New Rectangle(0, 0, 800, 600))
            b.Save(SaveFileDialogJpg.FileName(), System.Drawing.Imaging.ImageFormat.Jpeg)
        End If
    End Sub

    Private Sub RibbonOrbOptionButtonLanguage_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbOptionButtonLanguage.Click
        Dim D As New CultureSelectionDialog
        D.ShowDialog()
    End Sub

    Private Sub RibbonOrbOptionButtonInfo_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbOptionButtonInfo.Click
        Dim d As New AboutDialog
        d.ShowDialog()
    End Sub

    Private Sub RibbonOrbMenuItemClose_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbMenuItemClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Redraws the chart and sets landscape pages before the preview opens.
    ''' </summary>
    Public Sub PrinPreviewCurrentView()
        LoadDataForSelectedGroup()
        Chart.Printing.PrintDocument.DefaultPageSettings.Landscape = True
        Chart.Printing.PrintPreview()
    End Sub

    Public Sub PrinCurrentView()
        LoadDataForSelectedGroup()
        ' Print(True) shows the print dialog before printing the freshly redrawn chart.
        Chart.Printing.Print(True)
    End Sub


#End Region


End Class
