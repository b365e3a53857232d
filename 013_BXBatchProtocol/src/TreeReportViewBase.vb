' Hosts one batch tree shared across the report views and drives it from the ribbon: a chosen sort
' order or time range is written into the tree, the ribbon labels are redrawn, and the data is
' reloaded. Because the tree and the loaded flag are Shared, Activate moves the single tree into
' this view's split panel and hooks its selection events, while Deactivate unhooks them and takes
' the tree out again. Sort order and time span are read from My.Settings in the constructor and
' written back in SaveSettings. Printing and saving build an RTF report from the selected batch.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.Reporting.BatchReport
Imports SeldaRio.BatchXpert.Forms.Controls
Imports SeldaRio.Forms.Printing
Imports SeldaRio.BatchXpert.Reporting.Core
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf

Imports System.Drawing.Printing
Imports System.Drawing

Partial Public Class TreeReportViewBase
    Inherits ReportViewBase

    ''' <summary>
    ''' Built once by the Shared initializer and held by every view of this class; it is typed
    ''' Object and converted back to BatchTreeView by the BatchTreeView property.
    ''' </summary>
    Private Shared _TreeView As Object = SetUpTreeView()
    ''' <summary>
    ''' Shared as well, so the first view that becomes visible marks loading as done for all views.
    ''' </summary>
    Private Shared _loaded As Boolean = False

    Sub New()
        MyBase.New()
        ' If reading the settings throws, for example on a stored order name that Enum.Parse
        ' cannot match, ErrorHandler takes it and the ribbon refresh and the culture handler below
        ' are skipped.
        Try
            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            ' Setup DataBindings
            SetupSettingsBindings()

            ' Update List order view
            RefreshSortOrderView()
            ' Update Time Selection
            RefreshTimeView()

            ' Redraws the sort button's localized label whenever the UI culture changes.
            AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, AddressOf Application_CultureChanged
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Public Overrides ReadOnly Property CanPrint() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanRefresh() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overrides ReadOnly Property ReportTab() As System.Windows.Forms.RibbonTab
        Get
            Return RibbonTabBatchReport
        End Get
    End Property

    ''' <summary>
    ''' Builds an RTF report from the selected batch and shows its print preview; with nothing
    ''' selected, only a message is shown.
    ''' </summary>
    Public Overrides Sub PrintPreview()
        If Not BatchTreeView.SelectedBatch Is Nothing Then
            Dim report As New RtfBatchReport(BatchTreeView.SelectedBatch)
            report.GetPrinterRenderer.ShowPrintPreview()
        Else
            MsgBox(PleaseSelectBatchtoPrintMessage.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Works like PrintPreview but hands the report to a file renderer that saves it to disk.
    ''' </summary>
    Public Overrides Sub Save()
        If Not BatchTreeView.SelectedBatch Is Nothing Then
            Dim report As New RtfBatchReport(BatchTreeView.SelectedBatch)
            report.GetFileRenderer.SaveToDisk()
        Else
            MsgBox(PleaseSelectBatchtoPrintMessage.ToString)
        End If
    End Sub


    Public Event BeforeSelectedBatch As TreeViewCancelEventHandler
    Public Event AfterSelectedBatch As TreeViewEventHandler

    Public Event BeforeSelectedBachesChanged As TreeViewCancelEventHandler
    Public Event AfterSelectedBachesChanged As TreeViewEventHandler

    ''' <summary>
    ''' Since the tree is shared, reads and writes through this property and the properties below
    ''' act on every view of this class.
    ''' </summary>
    Public ReadOnly Property BatchTreeView() As BatchTreeView
        Get
            Return _TreeView
        End Get
    End Property

    Public Property BDE() As BDE
        Get
            Return BatchTreeView.Bde
        End Get
        Set(ByVal value As BDE)
            BatchTreeView.Bde = value
        End Set
    End Property

    Public Overrides Sub RefreshData()
        ' Skipped in the designer so the form can open without a database.
        If Not Me.DesignMode Then BatchTreeView.LoadData()
    End Sub

    Public Property BatchOrder() As SeldaRio.BatchXpert.DataBase.BatchRepReader.EnumBatchOrder
        Get
            Return BatchTreeView.BatchOrder
        End Get
        Set(ByVal value As SeldaRio.BatchXpert.DataBase.BatchRepReader.EnumBatchOrder)
            BatchTreeView.BatchOrder = value
        End Set
    End Property

    Public Property fromDate() As DateTime
        Get
            Return BatchTreeView.fromDate
        End Get
        Set(ByVal value As DateTime)
            BatchTreeView.fromDate = value
        End Set
    End Property

    Public Property toDate() As DateTime
        Get
            Return BatchTreeView.toDate
        End Get
        Set(ByVal value As DateTime)
            BatchTreeView.toDate = value
        End Set
    End Property

    Public Overrides Property SelectedBatch() As SeldaRio.BatchXpert.DataBase.BatchReport.Batch
        Get
            Return BatchTreeView.SelectedBatch
        End Get
        Set(ByVal value As SeldaRio.BatchXpert.DataBase.BatchReport.Batch)
            ' A batch outside the current time window would not be in the loaded tree, so the
            ' window is widened first. Each side that leaves out the batch moves to 6 hours past
            ' its time. Example: window 08:00 to 18:00 and batch at 23:30, so toDate becomes 05:30
            ' of the next day and fromDate stays.
            If Not value Is Nothing Then
                If fromDate > value.Time Or toDate < value.Time Then
                    If fromDate > value.Time Then fromDate = value.Time.Subtract(New TimeSpan(0, 6, 0, 0, 0))
                    If toDate < value.Time Then toDate = value.Time.Add(New TimeSpan(0, 6, 0, 0, 0))
                    RefreshTimeView()
                    RefreshData()
                ElseIf Not Loaded Then
                    RefreshData()
                End If
            End If
            ' Nothing is passed on unchanged, with no change to the time window.
            BatchTreeView.SelectedBatch = value
        End Set
    End Property


    ''' <summary>
    ''' These four handlers pass the shared tree's events on to this view's own subscribers, with
    ''' the tree as sender.
    ''' </summary>
    Private Sub BatchTreeView_AfterSelectedBatch(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        RaiseEvent AfterSelectedBatch(sender, e)
    End Sub

    Private Sub BatchTreeView_BeforeSelectedBatch(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        RaiseEvent BeforeSelectedBatch(sender, e)
    End Sub


    Private Sub BatchTreeView_AfterSelectedBatchesChanged(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        RaiseEvent AfterSelectedBachesChanged(sender, e)
    End Sub

    Private Sub BatchTreeView_BeforeSelectedBatchesChanged(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        RaiseEvent BeforeSelectedBachesChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Ties the tree's icon size and font to My.Settings, so changing those settings changes the
    ''' shared tree in every view.
    ''' </summary>
    Private Shared Function SetUpTreeView() As BatchTreeView
        Dim treeview As New BatchTreeView
        Dim iconBinding As New Binding("IconSize", My.Settings, "TreeViewImageSize", True)
        ' The setting holds the index of IconSizeType, as the settings dialog stores it; Enum.Parse
        ' turns it into the member of that value.
        AddHandler iconBinding.Format, Sub(sender, ev)
                                           ev.Value = [Enum].Parse(GetType(IconSizeType), My.Settings.TreeViewImageSize)
                                       End Sub
        treeview.DataBindings.Add(iconBinding)
        treeview.DataBindings.Add(New Binding("Font", My.Settings, "TreeViewFont"))
        Return treeview
    End Function

    ''' <summary>
    ''' Adding the tree to this panel takes it out of any panel it sat in before, because a control
    ''' has only one parent.
    ''' </summary>
    Public Overrides Sub Activate()
        MyBase.Activate()
        SplitContainer1.Panel1.Controls.Add(BatchTreeView)
        BatchTreeView.Dock = DockStyle.Fill
        RefreshSortOrderView()
        ' update RibbonButtonTime
        RefreshTimeView()

        AddHandler BatchTreeView.AfterSelectedBatch, AddressOf BatchTreeView_AfterSelectedBatch
        AddHandler BatchTreeView.BeforeSelectedBatch, AddressOf BatchTreeView_BeforeSelectedBatch

        AddHandler BatchTreeView.AfterSelectedBatchesChanged, AddressOf BatchTreeView_AfterSelectedBatchesChanged
        AddHandler BatchTreeView.BeforeSelectedBatchesChanged, AddressOf BatchTreeView_BeforeSelectedBatchesChanged

        ' Raises the after-events once with no node, so subscribers pick up the current selection
        ' state when the view becomes active.
        BatchTreeView_AfterSelectedBatch(BatchTreeView, New TreeViewEventArgs(Nothing))
        BatchTreeView_AfterSelectedBatchesChanged(BatchTreeView, New TreeViewEventArgs(Nothing))


    End Sub


    ''' <summary>
    ''' Handlers are removed first so events from the shared tree stop reaching this view before it
    ''' is hidden and the tree is taken away.
    ''' </summary>
    Public Overrides Sub Deactivate()
        RemoveHandler BatchTreeView.AfterSelectedBatch, AddressOf BatchTreeView_AfterSelectedBatch
        RemoveHandler BatchTreeView.BeforeSelectedBatch, AddressOf BatchTreeView_BeforeSelectedBatch

        RemoveHandler BatchTreeView.AfterSelectedBatchesChanged, AddressOf BatchTreeView_AfterSelectedBatchesChanged
        RemoveHandler BatchTreeView.BeforeSelectedBatchesChanged, AddressOf BatchTreeView_BeforeSelectedBatchesChanged
        MyBase.Deactivate()
        SplitContainer1.Panel1.Controls.Remove(BatchTreeView)
    End Sub

    Protected ReadOnly Property Loaded() As Boolean
        Get
            Return _loaded
        End Get
    End Property

    ''' <summary>
    ''' Loads data only on the first time any view of this class becomes visible; later visibility
    ''' changes do nothing here.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible AndAlso Not _loaded Then
            _loaded = True
            If CanRefresh Then
                RefreshData()
            End If
        End If
    End Sub


    ''' <summary>
    ''' All four buttons are cleared first so that just the one matching the current order stays
    ''' checked. If the order matches none of the four cases, no button is checked and the label
    ''' keeps its old text.
    ''' </summary>
    Private Sub RefreshSortOrderView()
        Me.RibbonButtonByTime.Checked = False
        Me.RibbonButtonByProgram.Checked = False
        Me.RibbonButtonByUnit.Checked = False
        Me.RibbonButtonByDay.Checked = False
        Select Case BatchTreeView.BatchOrder
            Case BatchTreeView.EnumBatchOrder.Time
                Me.RibbonButtonByTime.Checked = True
                RibbonButtonSortOrder.Text = byTimeText.ToString
            Case BatchTreeView.EnumBatchOrder.Program
                Me.RibbonButtonByProgram.Checked = True
                RibbonButtonSortOrder.Text = byProgramText.ToString
            Case BatchTreeView.EnumBatchOrder.Unit
                Me.RibbonButtonByUnit.Checked = True
                RibbonButtonSortOrder.Text = byUnitText.ToString
            Case BatchTreeView.EnumBatchOrder.Day
                Me.RibbonButtonByDay.Checked = True
                RibbonButtonSortOrder.Text = ByDayText.ToString
        End Select
        RibbonButtonSortOrder.ToolTip = RibbonButtonSortOrder.Text
    End Sub

    Private Sub RefreshTimeView()
        ' Shows the active time window in the tooltip and must be called after every change to
        ' fromDate or toDate.
        RibbonButtonTime.ToolTip = fromDate.ToString + " - " + toDate.ToString
    End Sub


    ''' <summary>
    ''' Parses the order by enum member name, which matches SaveSettings writing
    ''' BatchOrder.ToString, so the value survives a round trip.
    ''' </summary>
    Private Sub SetupSettingsBindings()
        ' if a value was saved in the settings then load it
        ' treeview
        BatchTreeView.BatchOrder = [Enum].Parse(GetType(BatchTreeView.EnumBatchOrder), My.Settings.BatchTreeOrderBy)
        BatchTreeView.Timespan = My.Settings.BatchTreeTimeSpan
    End Sub

    Public Overrides Sub SaveSettings()
        My.Settings.BatchTreeOrderBy = BatchTreeView.BatchOrder.ToString
        My.Settings.BatchTreeTimeSpan = BatchTreeView.Timespan
    End Sub

    Private Sub ReportView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each view sets its own cross-reference menu on the shared tree when it loads, so the
        ' view that loaded last supplies the menu.
        BatchTreeView.ContextMenuStrip = Me.CrossReferenceContextMenu
    End Sub

#Region "Ribbon Handling"

    Private Sub RibbonButtonTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonTime.Click
        Try
            ' The dialog opens with the current window, and fromDate and toDate change only when
            ' the dialog closes with OK. Using disposes the dialog either way.
            Using dlg As New SeldaRio.Forms.TimeSpanSelectionDialog
                dlg.fromDate = fromDate
                dlg.toDate = toDate
                If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    fromDate = dlg.fromDate
                    toDate = dlg.toDate
                    RefreshTimeView()
                    RefreshData()
                End If
            End Using
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonByProgram_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonByProgram.Click
        Try
            ' Each sort button follows the same steps: set the order, redraw the ribbon, then
            ' reload the tree in the new grouping.
            BatchTreeView.BatchOrder = BatchTreeView.EnumBatchOrder.Program
            RefreshSortOrderView()
            RefreshData()
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub RibbonButtonByTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonByTime.Click
        Try
            BatchTreeView.BatchOrder = BatchTreeView.EnumBatchOrder.Time
            RefreshSortOrderView()
            RefreshData()
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub RibbonButtonByUnit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonByUnit.Click
        Try
            BatchTreeView.BatchOrder = BatchTreeView.EnumBatchOrder.Unit
            RefreshSortOrderView()
            RefreshData()
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub
    Private Sub RibbonButtonByDay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonByDay.Click
        Try
            BatchTreeView.BatchOrder = BatchTreeView.EnumBatchOrder.Day
            RefreshSortOrderView()
            RefreshData()
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub RibbonButtonRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonRefresh.Click
        Try
            ' A failed reload is reported with the data-loading error message instead of the
            ' generic one.
            RefreshData()
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub RibbonButtonPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonPrint.Click
        Try
            PrintPreview()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonToFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonToFile.Click
        Try
            Save()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Only the sort button's label uses localized text that has to be rebuilt here.
    ''' </summary>
    Private Sub Application_CultureChanged(ByVal sender As Object, ByVal e As SeldaRio.Localization.UICultureChangedEventArgs)
        RefreshSortOrderView()
    End Sub

End Class
