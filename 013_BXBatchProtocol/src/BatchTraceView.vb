' Shows the trace of a selected batch in a text report tab and a graph tab, and keeps both trace
' views and the ribbon in step with the batch tree. When a batch is chosen in the tree, it is
' pushed into the graph view and the list view. List view requests are handled here: following a
' batch moves the tree's selection, and report requests become this control's own Activate events
' for the host to handle. Ribbon clicks set the material visibility or transfer grouping on the
' views and then rebuild the ribbon state, which is rebuilt again whenever the UI culture changes.
Imports SeldaRio.BatchXpert.DataBase.BatchReport
Imports SeldaRio.BatchXpert.DataBase.BatchTrace
Imports SeldaRio.BatchXpert.BatchTrace
Imports SeldaRio.BatchXpert.Reporting.BatchTrace
Imports SeldaRio.BatchXpert.Reporting.Basics
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.DataBase.ManualOperations
Imports SeldaRio.Localization

Public Class BatchTraceView
    Inherits TreeReportViewBase

    ''' <summary>
    ''' Does nothing when no batch is selected. The text tab builds an RTF trace report for the
    ''' batch, renders it through its dialog and then previews the printer output; any other tab
    ''' hands the preview to the graph view.
    ''' </summary>
    Public Overrides Sub PrintPreview()
        If Me.SelectedBatch IsNot Nothing Then
            If TabControl1.SelectedTab Is TabPage1 Then
                Dim batchTracePreview As New RtfBatchTraceReport(SelectedBatch)
                batchTracePreview.RenderWithDialog()

                batchTracePreview.GetPrinterRenderer().ShowPrintPreview()
            Else
                BatchTraceGraphView.PrintPreview()
            End If
        End If
    End Sub

    Public Overrides Sub Save()
        ' Saves only the graph view, whichever tab is showing.
        BatchTraceGraphView.SaveToDisk()
    End Sub

    ''' <summary>
    ''' Outside design mode this takes the ribbon off the control entirely: it clears its tabs,
    ''' removes it from Controls, disposes it and drops the reference. The Disposing check skips a
    ''' ribbon already being torn down.
    ''' </summary>
    Private Sub InitalizeRibbon()
        If Not Me.DesignMode AndAlso Me.RibbonMain IsNot Nothing AndAlso Not RibbonMain.Disposing Then
            Me.RibbonMain.Tabs.Clear()
            Me.Controls.Remove(RibbonMain)
            RibbonMain.Dispose()
            RibbonMain = Nothing
        End If
    End Sub

    Public Sub New()
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' The ribbon refreshes come after InitializeComponent, which creates the buttons they
            ' set.
            InitalizeRibbon()

            RefreshTransferGroupingView()
            RefreshMaterialVisibilityView()

            AddHandler UICultureChanger.UICultureChanged, AddressOf Application_CultureChanged
        Catch ex As Exception
            ' Construction errors go to ErrorHandler, so the constructor itself does not throw.
            ErrorHandler(ex)
        End Try
    End Sub

    Public Overrides Sub RefreshData()
        BatchTreeView.LoadData()
    End Sub

#Region "Ribbon"
    ''' <summary>
    ''' All three checks are cleared first, so at most one grouping button ends up checked. If the
    ''' list view's mode matches none of the cases, nothing is checked and the caption keeps its old
    ''' text.
    ''' </summary>
    Private Sub RefreshTransferGroupingView()
        RibbonButtonNoGrouping.Checked = False
        RibbonButtonGroupMaterialTypes.Checked = False
        RibbonButtonCollapseMaterialTypes.Checked = False
        Select Case BatchTraceListView.TransferListViewMode
            Case SeldaRio.BatchXpert.Forms.BatchTraceListView.EnumTransferListViewMode.NoGrouping
                RibbonButtonNoGrouping.Checked = True
                RibbonButtonTransferListViewMode.Text = NoGroupingText.ToString
            Case SeldaRio.BatchXpert.Forms.BatchTraceListView.EnumTransferListViewMode.GroupMaterialType
                RibbonButtonGroupMaterialTypes.Checked = True
                RibbonButtonTransferListViewMode.Text = GroupMaterialTypeText.ToString
            Case SeldaRio.BatchXpert.Forms.BatchTraceListView.EnumTransferListViewMode.CollapseMaterialType
                RibbonButtonCollapseMaterialTypes.Checked = True
                RibbonButtonTransferListViewMode.Text = CollapseMaterialType.ToString
        End Select
        ' The tooltip always mirrors the caption chosen above.
        RibbonButtonTransferListViewMode.ToolTip = RibbonButtonTransferListViewMode.Text
    End Sub

    ''' <summary>
    ''' The two buttons are mutually exclusive: exactly one is checked, based on the list view's
    ''' HideMaterialTransfers flag.
    ''' </summary>
    Private Sub RefreshMaterialVisibilityView()
        RibbonButtonHideMaterials.Checked = False
        RibbonButtonShowMaterials.Checked = False
        If BatchTraceListView.HideMaterialTransfers = True Then
            RibbonButtonHideMaterials.Checked = True
            RibbonButtonMaterialViewMode.Text = HideMaterialsText.ToString
        Else
            RibbonButtonShowMaterials.Checked = True
            RibbonButtonMaterialViewMode.Text = ShowMaterialsText.ToString
        End If
        RibbonButtonMaterialViewMode.ToolTip = RibbonButtonMaterialViewMode.Text
    End Sub
#End Region

#Region "TreeView - Data allocation"
    ''' <summary>
    ''' Raised so the host can open the manual operations, batch report or batch summary view for a
    ''' batch picked in the trace list.
    ''' </summary>
    Public Event ActivateManualOperations As EventHandler(Of ManOpFilterEventArgs)
    Public Event ActivateBatchReport As EventHandler(Of BatchReportEventArgs)
    Public Event ActivateBatchSummary As EventHandler(Of BatchReportEventArgs)

    Private Sub BatchTreeView_AfterSelectedBatch(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterSelectedBatch
        Try
            ' With no batch selected, both views keep showing their previous batch.
            If BatchTreeView.SelectedBatch IsNot Nothing Then
                BatchTraceGraphView.SelectedBatch = BatchTreeView.SelectedBatch
                BatchTraceListView.SelectedBatch = BatchTreeView.SelectedBatch
            End If
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub BatchTraceListView_FollowBatch(ByVal sender As Object, ByVal e As SeldaRio.BatchXpert.Forms.BatchEventArgs) Handles BatchTraceListView.FollowBatch
        Try
            ' Moves the tree's selection to the batch the list view asked to follow.
            BatchTreeView.SelectedBatch = e.Batch
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub BatchTraceListView_OpenBatchReport(ByVal sender As Object, ByVal e As SeldaRio.BatchXpert.Forms.BatchEventArgs) Handles BatchTraceListView.OpenBatchReport
        Try
            RaiseEvent ActivateBatchReport(Me, New BatchReportEventArgs(e.Batch))
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub BatchTraceListView_OpenBatchSummary(ByVal sender As Object, ByVal e As BatchEventArgs) Handles BatchTraceListView.OpenBatchSummary
        RaiseEvent ActivateBatchSummary(Me, New BatchReportEventArgs(e.Batch))
    End Sub

    Private Sub BatchTraceListView_OpenManualOpReport(ByVal sender As Object, ByVal e As SeldaRio.BatchXpert.Forms.BatchEventArgs) Handles BatchTraceListView.OpenManualOpReport
        ' Builds a filter limited to this batch's Prid and starting at the tree's fromDate.
        ' Nothing is raised when the event carries no batch.
        If e.Batch IsNot Nothing Then
            Dim fo As New ManOpFilterOption
            fo.PridActive = True
            fo.Prid = e.Batch.Prid
            fo.fromDate = BatchTreeView.fromDate
            RaiseEvent ActivateManualOperations(Me, New ManOpFilterEventArgs(fo))
        End If
    End Sub
#End Region

#Region "ToolstripMenu EventHandler"
    Private Sub RibbonButtonShowMaterials_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonShowMaterials.Click
        ' Material visibility is set on both views so the list and graph stay consistent, and only
        ' then is the ribbon state rebuilt from the list view.
        Me.BatchTraceListView.HideMaterialTransfers = False
        Me.BatchTraceGraphView.HideMaterialTransfers = False
        RefreshMaterialVisibilityView()
    End Sub

    Private Sub RibbonButtonHideMaterials_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonHideMaterials.Click
        Me.BatchTraceListView.HideMaterialTransfers = True
        Me.BatchTraceGraphView.HideMaterialTransfers = True
        RefreshMaterialVisibilityView()
    End Sub

    Private Sub RibbonButtonCollapseMaterialTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCollapseMaterialTypes.Click
        ' Grouping applies only to the list view; the ribbon state is then read back from it.
        BatchTraceListView.TransferListViewMode = SeldaRio.BatchXpert.Forms.BatchTraceListView.EnumTransferListViewMode.CollapseMaterialType
        RefreshTransferGroupingView()
    End Sub

    Private Sub RibbonButtonGroupMaterialTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonGroupMaterialTypes.Click
        BatchTraceListView.TransferListViewMode = SeldaRio.BatchXpert.Forms.BatchTraceListView.EnumTransferListViewMode.GroupMaterialType
        RefreshTransferGroupingView()
    End Sub

    Private Sub RibbonButtonNoGrouping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNoGrouping.Click
        BatchTraceListView.TransferListViewMode = SeldaRio.BatchXpert.Forms.BatchTraceListView.EnumTransferListViewMode.NoGrouping
        RefreshTransferGroupingView()
    End Sub

    ''' <summary>
    ''' Re-runs both ribbon refreshes so the mode captions and tooltips are rebuilt from the text
    ''' objects after a culture change.
    ''' </summary>
    Private Sub Application_CultureChanged(ByVal sender As Object, ByVal e As UICultureChangedEventArgs)
        RefreshTransferGroupingView()
        RefreshMaterialVisibilityView()
    End Sub
#End Region

End Class
