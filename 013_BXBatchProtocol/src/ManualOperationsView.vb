' Shows manual operation events in a ribbon-driven report view that pairs a group tree with an
' event list, and can preview, save or export the events chosen there. Grouping and the time
' window come from user settings at construction and go back via SaveSettings, while the filter
' itself lives in the tree view, which the Filter and GroupBy properties only forward to. Ribbon
' buttons change the grouping, time window or criteria, update their own ribbon state, then call
' RefreshData to reload the tree. Picking a group in the tree pushes its event list into the list
' view, whose count and search state feed back into ribbon labels.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.DataBase.ManualOperations
Imports SeldaRio.BatchXpert.Forms.Controls
Imports SeldaRio.BatchXpert.Reporting.ManualOperations
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.BatchXpert.DataBase.BatchReport
Imports SeldaRio.Localization
Imports SeldaRio.Forms


Public Class ManualOperationsView
    Inherits ReportViewBase

    Public Overrides ReadOnly Property CanPrint() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanRefresh() As System.Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overrides ReadOnly Property ReportTab() As System.Windows.Forms.RibbonTab
        Get
            Return RibbonTabBatchReport
        End Get
    End Property

    Public Overrides Sub Save()
        SaveSelected()
    End Sub

    Public Overrides Sub PrintPreview()
        Me.PrintPreviewSelected()
    End Sub

    ''' <summary>
    ''' Setting a batch replaces the whole filter with one limited to that batch's Prid, starting
    ''' ten minutes before the batch began (a batch starting at 08:00 gives fromDate 07:50), then
    ''' syncs the ribbon and reloads.
    ''' </summary>
    Public Overrides Property SelectedBatch() As SeldaRio.BatchXpert.DataBase.BatchReport.Batch
        Get
            Return MyBase.SelectedBatch
        End Get
        Set(ByVal value As SeldaRio.BatchXpert.DataBase.BatchReport.Batch)
            MyBase.SelectedBatch = value
            Dim newFilter = New ManOpFilterOption()
            newFilter.PridActive = True
            newFilter.Prid = value.Prid
            newFilter.fromDate = value.StartTime.Subtract(TimeSpan.FromMinutes(10))
            Filter = newFilter
            FilterActiveView()
            RefreshTimeView()
            RefreshData()
        End Set
    End Property

    ''' <summary>
    ''' BDE, GroupBy and Filter keep no state of their own; they read and write the group tree
    ''' view's values, so a change here takes effect on the tree's next load.
    ''' </summary>
    Public Property BDE() As BDE
        Get
            Return Me.ManOpGroupTreeView.Bde
        End Get
        Set(ByVal value As BDE)
            Me.ManOpGroupTreeView.Bde = value
        End Set
    End Property

    Public Property GroupBy() As ManOpReader.EnumManOpGroupBy
        Get
            Return Me.ManOpGroupTreeView.GroupBy
        End Get
        Set(ByVal value As ManOpReader.EnumManOpGroupBy)
            Me.ManOpGroupTreeView.GroupBy = value
        End Set
    End Property

    Public Property Filter() As ManOpFilterOption
        Get
            Return Me.ManOpGroupTreeView.Filter
        End Get
        Set(ByVal value As ManOpFilterOption)
            Me.ManOpGroupTreeView.Filter = value
        End Set
    End Property

    ''' <summary>
    ''' Removes and disposes the view's own ribbon at run time; the guard skips the designer and a
    ''' ribbon already being disposed, and the field is cleared so later code sees Nothing.
    ''' </summary>
    Private Sub InitalizeRibbon()
        If Not Me.DesignMode Then
            If (Not Me.RibbonMain Is Nothing) AndAlso Not Me.RibbonMain.Disposing Then
                Me.RibbonMain.Tabs.Clear()
                Me.Controls.Remove(Me.RibbonMain)
                Me.RibbonMain.Dispose()
                Me.RibbonMain = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Settings are loaded before the Refresh*View calls so the ribbon shows the loaded grouping
    ''' and time window; any exception here goes to ErrorHandler instead of failing construction.
    ''' </summary>
    Public Sub New()

        Try
            Me.InitializeComponent()
            InitalizeRibbon()
            Me.LoadSettings()
            RefreshSortOrderView()
            RefreshTimeView()
            RefreshEventCountView()
            FilterActiveView()
            SetupSettingsBindings()

            ' Sort order captions are localized text, so they are rebuilt when the UI culture
            ' changes.
            AddHandler UICultureChanger.UICultureChanged, AddressOf Application_CultureChanged
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a reload of the group tree and empties the event list, so events from the old
    ''' grouping or filter are not shown until a group is selected again.
    ''' </summary>
    Public Overrides Sub RefreshData()
        Try
            Me.ManOpGroupTreeView.BeginLoadData()
            Me.ManOpListView.Clear()
        Catch ex As Exception
            ErrorHandler(ex, Me.RefreschingDataErrorMessage.ToString())
        End Try
    End Sub

    Private _loaded As Boolean = False

    Protected ReadOnly Property Loaded() As Boolean
        Get
            Return _loaded
        End Get
    End Property

    ''' <summary>
    ''' Data is loaded the first time the view becomes visible, not at construction; _loaded makes
    ''' later visibility changes skip the reload.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)

        If (Me.Visible AndAlso Not _loaded) Then
            _loaded = True
            If CanRefresh Then
                RefreshData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' All four grouping buttons are unchecked first so that only the current one ends up checked;
    ''' the drop-down caption and tooltip show its localized name.
    ''' </summary>
    Private Sub RefreshSortOrderView()
        RibbonButtonByTime.Checked = False
        RibbonButtonByObject.Checked = False
        RibbonButtonByObjectAndEvent.Checked = False
        RibbonButtonbyEvent.Checked = False

        Select Case Me.GroupBy
            Case ManOpReader.EnumManOpGroupBy.byTime
                RibbonButtonByTime.Checked = True
                RibbonButtonSortOrder.Text = byTimeText.ToString()
            Case ManOpReader.EnumManOpGroupBy.byObjectAndEvent
                RibbonButtonByObjectAndEvent.Checked = True
                RibbonButtonSortOrder.Text = byObjectAndEventText.ToString()
            Case ManOpReader.EnumManOpGroupBy.byObject
                RibbonButtonByObject.Checked = True
                RibbonButtonSortOrder.Text = byObjectText.ToString()
            Case ManOpReader.EnumManOpGroupBy.byEventID
                RibbonButtonbyEvent.Checked = True
                RibbonButtonSortOrder.Text = byEventText.ToString()
        End Select
        RibbonButtonSortOrder.ToolTip = RibbonButtonSortOrder.Text

    End Sub

    ''' <summary>
    ''' The tooltip shows the filter's time window, for example "start - end", with both dates in
    ''' their default string form.
    ''' </summary>
    Private Sub RefreshTimeView()
        RibbonButtonTime.ToolTip = Me.Filter.fromDate.ToString() & " - " & Me.Filter.toDate.ToString()
    End Sub

    ''' <summary>
    ''' With no group selected the label shows zero; otherwise it counts only the events the list
    ''' view currently shows, which can be fewer than the group holds while a search is active.
    ''' </summary>
    Private Sub RefreshEventCountView()

        If Me.ManOpGroupTreeView.SelectedManOpList IsNot Nothing Then
            RibbonLabelEventCount.Text = Me.ManOpListView.VisibleManOpEventCount & " " & EventText.ToString()
        Else
            RibbonLabelEventCount.Text = "0 " & EventText.ToString()
        End If

    End Sub

    ''' <summary>
    ''' The criteria button appears checked whenever any of the four filter switches is on, so the
    ''' user can see the tree is filtered.
    ''' </summary>
    Private Sub FilterActiveView()
        If Me.ManOpGroupTreeView.Filter.ObjectCodeActive Or Me.ManOpGroupTreeView.Filter.AdvancedActive _
         Or Me.ManOpGroupTreeView.Filter.BatchActive Or Me.ManOpGroupTreeView.Filter.PridActive Then
            RibbonButtonCriteria.Checked = True
        Else
            RibbonButtonCriteria.Checked = False
        End If
    End Sub

#Region "Settings"
    ''' <summary>
    ''' Each parse has its own Try so a bad GroupBy setting does not stop the time window from
    ''' loading; on failure the value already set is kept and the error is logged.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            Me.ManOpGroupTreeView.GroupBy = CType([Enum].Parse(GetType(ManOpReader.EnumManOpGroupBy), My.Settings.ManOpOrderBy), ManOpReader.EnumManOpGroupBy)
		Catch ex As System.Exception
            Log.Error("Error parsing GroupBy", ex)
        End Try
        Try
            ' Only the span is stored, so fromDate is measured back from the filter's current
            ' toDate: a toDate of 12:00 with an 8-hour span gives 04:00.
            Me.ManOpGroupTreeView.Filter.fromDate = Me.ManOpGroupTreeView.Filter.toDate.Subtract(My.Settings.ManOpTimeSpan)
		Catch ex As System.Exception
            Log.Error("Error parsing fromDate", ex)
        End Try
        Me.ManOpListView.ShowUserColumn = My.Settings.ShowManOpUser
        Me.ManOpListView.ShowStationColumn = My.Settings.ShowManOpStation
    End Sub

    ''' <summary>
    ''' Stores the grouping by enum name and the window as a span, the same forms LoadSettings reads
    ''' back.
    ''' </summary>
    Public Overrides Sub SaveSettings()
        My.MySettings.Default.ManOpOrderBy = Me.ManOpGroupTreeView.GroupBy.ToString()
        My.MySettings.Default.ManOpTimeSpan = Me.ManOpGroupTreeView.Filter.toDate.Subtract(Me.ManOpGroupTreeView.Filter.fromDate)

    End Sub

    ''' <summary>
    ''' Both controls take their icon size from the same setting; the Format handler turns the
    ''' stored value into an IconSizeType.
    ''' </summary>
    Private Sub SetupSettingsBindings()

        Dim iconSizeBinding As New System.Windows.Forms.Binding("IconSize", My.Settings, "TreeViewImageSize", True)
        AddHandler iconSizeBinding.Format, Sub(mySender As Object, ConvertArgs As System.Windows.Forms.ConvertEventArgs)
                                               ' The setting holds the index of IconSizeType, as
                                               ' the settings dialog stores it.
                                               ConvertArgs.Value = [Enum].Parse(GetType(IconSizeType), My.Settings.TreeViewImageSize)
                                           End Sub
        Me.ManOpGroupTreeView.DataBindings.Add(iconSizeBinding)
        ' A new Binding object is made for the list view because a Binding is attached to a single
        ' control.
        iconSizeBinding = New System.Windows.Forms.Binding("IconSize", My.Settings, "TreeViewImageSize", True)
        AddHandler iconSizeBinding.Format, Sub(mySender As Object, ConvertArgs As System.Windows.Forms.ConvertEventArgs)
                                               ConvertArgs.Value = [Enum].Parse(GetType(IconSizeType), My.Settings.TreeViewImageSize)
                                           End Sub
        Me.ManOpListView.DataBindings.Add(iconSizeBinding)
    End Sub

#End Region

    ''' <summary>
    ''' Selected events take precedence; with none selected the whole event list of the chosen group
    ''' is used, which can be Nothing when no group is chosen.
    ''' </summary>
    Private Function GetManOpListToPrint() As List(Of ManOpEvent)
        If (Me.ManOpListView.SelectedManOpEvents.Count > 0) Then
            Return Me.ManOpListView.SelectedManOpEvents
        Else
            Return Me.ManOpListView.SelectedManOpList
        End If
    End Function

#Region "Printing"
    ''' <summary>
    ''' A list that is Nothing and an empty list both get the same message instead of an empty
    ''' report.
    ''' </summary>
    Private Overloads Sub PrintPreview(ByVal manOpList As List(Of ManOpEvent))
        If Not manOpList Is Nothing Then
            If manOpList.Count > 0 Then
                Dim report = New RtfManOpReport(manOpList)
                Dim renderer = report.GetPrinterRenderer()
                renderer.ShowPrintPreview()
            Else
                MsgBox(NoGroupForPrintMessage.ToString())
            End If
        Else
            MsgBox(NoGroupForPrintMessage.ToString())
        End If
    End Sub

    Private Sub PrintPreviewSelected()
        PrintPreview(GetManOpListToPrint())
    End Sub

    ''' <summary>
    ''' Same checks as PrintPreview, but the report is rendered to a file instead of shown.
    ''' </summary>
    Private Overloads Sub Save(ByVal manOpList As List(Of ManOpEvent))
        If manOpList IsNot Nothing Then
            If manOpList.Count > 0 Then
                Dim report = New RtfManOpReport(manOpList)
                Dim renderer = report.GetFileRenderer
                renderer.SaveToDisk()

            Else
                MsgBox(NoGroupForPrintMessage.ToString())
            End If
        Else
            MsgBox(NoGroupForPrintMessage.ToString())
        End If
    End Sub

    Private Sub SaveSelected()
        Save(GetManOpListToPrint)

    End Sub

#End Region

    ''' <summary>
    ''' A new group replaces the list contents, and the old selection is cleared so print and save
    ''' fall back to the whole new group.
    ''' </summary>
    Private Sub ManOpGroupTreeView_SelectedManOpListChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ManOpGroupTreeView.SelectedManOpListChanged
        Try
            Me.ManOpListView.SelectedManOpList = Me.ManOpGroupTreeView.SelectedManOpList
            Me.ManOpListView.ClearSelection()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ManOpListView_isSearchActiveChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManOpListView.IsSearchActiveChanged
        RibbonButtonSearch.Checked = Me.ManOpListView.IsSearchActive
    End Sub

    Private Sub ManOpListView_VisibleManOpEventCountChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManOpListView.VisibleManOpEventCountChanged
        RefreshEventCountView()
    End Sub

#Region "Events Ribbon"
    ''' <summary>
    ''' The dialog starts from the current window; only OK applies the new dates, updates the
    ''' tooltip and reloads.
    ''' </summary>
    Private Sub RibbonButtonTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonTime.Click
        Try
            Dim ZeitDlg As New TimeSpanSelectionDialog
            ZeitDlg.fromDate = Me.Filter.fromDate
            ZeitDlg.toDate = Me.Filter.toDate

            If ZeitDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Filter.fromDate = ZeitDlg.fromDate
                Me.Filter.toDate = ZeitDlg.toDate
                RefreshTimeView()
                RefreshData()
            End If
            ZeitDlg.Dispose()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each grouping button follows the same order: set the tree's grouping, update ribbon state,
    ''' then reload so the tree is rebuilt with the new grouping.
    ''' </summary>
    Private Sub RibbonButtonByObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonByObject.Click
        Me.GroupBy = ManOpReader.EnumManOpGroupBy.byObject
        RefreshSortOrderView()
        RefreshData()
    End Sub

    Private Sub RibbonButtonByTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonByTime.Click
        Me.GroupBy = ManOpReader.EnumManOpGroupBy.byTime
        RefreshSortOrderView()
        RefreshData()
    End Sub

    Private Sub RibbonButtonByObjectAndEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonByObjectAndEvent.Click
        Me.GroupBy = ManOpReader.EnumManOpGroupBy.byObjectAndEvent
        RefreshSortOrderView()
        RefreshData()
    End Sub

    Private Sub RibbonButtonbyEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonbyEvent.Click
        Me.GroupBy = ManOpReader.EnumManOpGroupBy.byEventID
        RefreshSortOrderView()
        RefreshData()
    End Sub

    Private Sub RibbonButtonRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRefresh.Click
        RefreshData()
    End Sub

    Private Sub RibbonButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSearch.Click
        Me.ManOpListView.ShowSearchDialog()
    End Sub

    ''' <summary>
    ''' The dialog edits a copy based on the current filter and returns a new one on OK; the
    ''' criteria button state is refreshed either way.
    ''' </summary>
    Private Sub RibbonButtonCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCriteria.Click
        Try
            Dim SelectCriteriaDialog As New SelectManOpFilterDialog
            If SelectCriteriaDialog.ShowDialog(Me.ManOpGroupTreeView.Filter) = Windows.Forms.DialogResult.OK Then
                Me.ManOpGroupTreeView.Filter = SelectCriteriaDialog.ManOpFilter
                RefreshData()
            End If
            SelectCriteriaDialog.Dispose()
            FilterActiveView()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves to the overridden PrintPreview, which prints the selected events or the whole
    ''' group.
    ''' </summary>
    Private Sub RibbonButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPrint.Click
        Try
            PrintPreview()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Save()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With the Prid filter on, the export dialog gets only the Prid; otherwise it gets the events
    ''' that printing would use plus the current time window.
    ''' </summary>
    Private Sub RibbonButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExport.Click
        If (Me.Filter.PridActive) Then
            Dim newDlg = New ExportManOps(Me.Filter.Prid)
            newDlg.ShowDialog()
            newDlg.Dispose()
        Else
            Dim newDlg = New ExportManOps(GetManOpListToPrint())
            newDlg.FromDate = Me.Filter.fromDate
            newDlg.ToDate = Me.Filter.toDate
            newDlg.ShowDialog()
            newDlg.Dispose()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Only the sort order captions are rebuilt here; other texts keep the values they already
    ''' show.
    ''' </summary>
    Private Sub Application_CultureChanged(sender As Object, e As UICultureChangedEventArgs)
        RefreshSortOrderView()
    End Sub
End Class
