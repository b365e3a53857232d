' Hosts five report views, each owning one ribbon tab, and shows whichever view belongs to the
' active tab by moving it from a hidden panel into the main panel. The constructor registers the
' views. Load then applies command-line tab filters and restores the maximized state, and closing
' saves each view's settings and the window state. A context menu on each view lets the user jump
' to another view with the selected batch carried along, or open a manual-operations export.
' Events raised by the batch trace view drive the same kind of navigation.
Imports SeldaRio.Forms
Imports SeldaRio.Localization
Imports System.ComponentModel
Imports SeldaRio.CommandLine

Public Class Main

#Region "Constructor"
    Public Sub New()

        ' Any startup failure is shown in the exception dialog with the startup message instead of
        ' propagating, so the form can still be constructed when one step throws.
        Try
            ' Upgrade must run before InitializeComponent, because the ribbon fonts are bound to
            ' and read from My.MySettings.Default there. It runs once: the flag is saved at close.
            If My.Settings.UpgradeRequired Then
                My.Settings.Upgrade()
                My.Settings.UpgradeRequired = False
            End If
            Globals.SetUpGlobals()
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.

            System.Windows.Forms.Theme.ColorTable = New RibbonProfesionalRendererColorTableWindows8()

            ' Tabs.Add appends, so the ribbon shows the tabs in this order. The fallback in
            ' CommandLineHandling also depends on this order.
            AddReportView(_BatchReport)
            AddReportView(_ManualOperations)
            AddReportView(_BatchSummary)
            AddReportView(_BatchTrace)
            AddReportView(_BatchTimeline)

            ' The ActiveTabChanged handler moves the matching view into PanelMain, so this selects
            ' the batch report as the first view shown.
            RibbonMain.ActiveTab = _BatchReport.RibbonTabBatchReport
        Catch ex As Exception
            ErrorHandler(ex, AppStartupErrorMessage.ToString)
        End Try

    End Sub

#End Region

#Region "PrivateMembers"

    ''' <summary>
    ''' Shows the exception in a modal dialog that is disposed once closed. The overload below adds
    ''' a caller-supplied message.
    ''' </summary>
    Private Sub ErrorHandler(ByVal ex As Exception)
        Using d As New ExceptionDialog(ex)
            d.ShowDialog()
        End Using
    End Sub

    Private Sub ErrorHandler(ByVal ex As Exception, ByVal Message As String)
        Using d As New ExceptionDialog(ex, Message)
            d.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Maps each ribbon tab to its view. Looking up RibbonMain.ActiveTab here drives view switching
    ''' and context-menu navigation. Registering the same tab twice would make Dictionary.Add throw.
    ''' </summary>
    Private _Reports As New Dictionary(Of RibbonTab, ReportViewBase)

    ''' <summary>
    ''' All five views share Globals.BDE. WithEvents lets the batch trace view's navigation events
    ''' be handled at the end of this class.
    ''' </summary>
    Private WithEvents _BatchReport As New BatchReportView With {.BDE = Globals.BDE}
    Private WithEvents _ManualOperations As New ManualOperationsView With {.BDE = Globals.BDE}
    Private WithEvents _BatchSummary As New BatchSummaryView() With {.BDE = Globals.BDE}
    Private WithEvents _BatchTrace As New BatchTraceView With {.BDE = Globals.BDE}
    Private WithEvents _BatchTimeline As New BatchTimelineView With {.BDE = Globals.BDE}

    ''' <summary>
    ''' Holds the view the setter last placed. The getter instead reads PanelMain's first control,
    ''' so the two agree only while PanelMain holds nothing but the current view.
    ''' </summary>
    Private _CurrentReportView As ReportViewBase

    ''' <summary>
    ''' The getter returns Nothing for an empty PanelMain. The setter deactivates the previous view
    ''' and parks it in PanelInvisible before docking, showing and activating the new one. Assigning
    ''' Nothing just removes the current view.
    ''' </summary>
    Private Property CurrentReportView() As ReportViewBase
        Get
            If (PanelMain.Controls.Count <= 0) Then
                Return Nothing
            Else
                Return CType(PanelMain.Controls(0), ReportViewBase)
            End If
        End Get
        Set(ByVal value As ReportViewBase)
            If Not _CurrentReportView Is Nothing Then
                _CurrentReportView.Deactivate()
                PanelMain.Controls.Remove(_CurrentReportView)
                PanelInvisible.Controls.Add(_CurrentReportView)
            End If
            _CurrentReportView = value
            If Not _CurrentReportView Is Nothing Then
                PanelInvisible.Controls.Remove(_CurrentReportView)
                PanelMain.Controls.Add(_CurrentReportView)
                _CurrentReportView.Dock = DockStyle.Fill
                _CurrentReportView.Visible = True
                _CurrentReportView.Activate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Save and print preview are enabled only while a view is shown and that view reports
    ''' CanPrint.
    ''' </summary>
    Private Sub RefreshMenuEnable()
        If CurrentReportView Is Nothing Then
            RibbonOrbMenuItemSave.Enabled = False
            RibbonOrbMenuItemPrintPreview.Enabled = False
        Else
            RibbonOrbMenuItemSave.Enabled = CurrentReportView.CanPrint
            RibbonOrbMenuItemPrintPreview.Enabled = CurrentReportView.CanPrint
        End If
    End Sub

    ''' <summary>
    ''' Adds the view's tab to the ribbon, maps the tab to the view, and parks the view hidden in
    ''' PanelInvisible until its tab is activated. Each view gets its own ContextMenuStrip, whose
    ''' items are rebuilt each time it opens.
    ''' </summary>
    Private Sub AddReportView(ByVal Reportview As ReportViewBase)
        RibbonMain.Tabs.Add(Reportview.ReportTab)
        _Reports.Add(Reportview.ReportTab, Reportview)
        PanelInvisible.Controls.Add(Reportview)
        Reportview.Visible = False

        Dim cms As New ContextMenuStrip()
        AddHandler cms.Opening, AddressOf ContextMenuOpening

        AddHandler cms.ItemClicked, AddressOf ContextMenuItemClicked

        Reportview.CrossReferenceContextMenu = cms
    End Sub

#End Region

    ''' <summary>
    ''' Runs in the order hide, show, select, then fallback. For example,
    ''' -showrep:batchtrace;timeline hides every tab whose lowercase Value is neither of those, and
    ''' drops the current view if its tab was hidden.
    ''' </summary>
    Private Sub CommandLineHandling()
        'Rules:
        'possible command line arguments:
        '    -hiderep:REP1;REP2
        '    -showrep:REP1;REP2
        '    -showrep:ALL
        '    -hiderep:ALL
        '    -report:REP1

        Dim HideRep As New StringCmdArgument("hiderep")
        Dim ShowRep As New StringCmdArgument("showrep")
        Dim Report As New StringCmdArgument("report")

        Dim cmd As New CommandLineParser
        cmd.Arguments.Add(HideRep)
        cmd.Arguments.Add(ShowRep)
        cmd.Arguments.Add(Report)

        cmd.DefaultCmdLineHandling()

        If HideRep.wasPresent Then
            ' Only the whole argument is trimmed, so a list such as "a; b" keeps the leading space
            ' on " b", and that entry matches no tab.
            Dim HideOptions = HideRep.Value.ToLower.Trim
            If HideOptions = "all" Then
                For Each t As RibbonTab In RibbonMain.Tabs
                    t.Visible = False
                Next
            Else
                For Each s As String In HideOptions.Split(";"c)
                    For Each t As RibbonTab In RibbonMain.Tabs
                        If t.Value.ToLower = s Then
                            t.Visible = False
                        End If
                    Next
                    ' Hiding the tab of the view on screen also takes that view out of the main
                    ' panel.
                    If CurrentReportView IsNot Nothing AndAlso CurrentReportView.ReportTab.Value.ToLower = s Then
                        CurrentReportView = Nothing
                    End If
                Next
            End If
        End If

        If ShowRep.wasPresent Then
            Dim ShowOptions() As String = ShowRep.Value.ToLower.Trim.Split(";"c)
            For Each t As RibbonTab In RibbonMain.Tabs
                Dim Found As Boolean = False
                For Each ShowOption In ShowOptions
                    ' An "all" entry anywhere in the list shows every tab.
                    If t.Value.ToLower = ShowOption OrElse ShowOption = "all" Then
                        Found = True
                        Exit For
                    End If
                Next
                t.Visible = Found
            Next
            Dim KeepCurrent As Boolean = False
            For Each ShowOption In ShowOptions
                If CurrentReportView IsNot Nothing AndAlso (CurrentReportView.ReportTab.Value.ToLower = ShowOption OrElse ShowOption = "all") Then
                    KeepCurrent = True
                    Exit For
                End If
            Next
            If Not KeepCurrent Then
                CurrentReportView = Nothing
            End If
        End If

        If Report.wasPresent Then
            ' "manops" and "manualoperations" both select the manual operations tab. Any other
            ' value leaves ActiveTab unchanged, yet that tab is still made visible below.
            Select Case Report.Value.ToLower.Trim
                Case "batchreport"
                    RibbonMain.ActiveTab = _BatchReport.ReportTab
                Case "manops"
                    RibbonMain.ActiveTab = _ManualOperations.ReportTab
                Case "manualoperations"
                    RibbonMain.ActiveTab = _ManualOperations.ReportTab
                Case "batchsummary"
                    RibbonMain.ActiveTab = _BatchSummary.ReportTab
                Case "batchtrace"
                    RibbonMain.ActiveTab = _BatchTrace.ReportTab
                Case "timeline"
                    RibbonMain.ActiveTab = _BatchTimeline.ReportTab
            End Select
            RibbonMain.ActiveTab.Visible = True
        End If

        ' This loop does not stop at the first match, so the last visible tab in ribbon order
        ' becomes active. If no tab is visible, no tab is activated.
        If CurrentReportView Is Nothing Then
            For Each t As RibbonTab In RibbonMain.Tabs
                If t.Visible Then
                    RibbonMain.ActiveTab = t
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each view persists its own settings. My.Settings.Save also stores the UpgradeRequired flag
    ''' that the constructor cleared.
    ''' </summary>
    Private Sub Main_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        For Each rv As ReportViewBase In _Reports.Values
            rv.SaveSettings()
        Next
        My.Settings.Maximized = (WindowState = FormWindowState.Maximized)
        My.Settings.Save()
    End Sub

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs after the constructor has already selected the batch report tab, so command-line
        ' arguments can override that choice.
        CommandLineHandling()

        If My.Settings.Maximized Then
            Me.WindowState = FormWindowState.Maximized
        End If

    End Sub

    Private Sub RibbonMain_ActiveTabChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMain.ActiveTabChanged
        'change CurrentReportView to RibbonReportView of the activated tab

        If _Reports.ContainsKey(RibbonMain.ActiveTab) Then
            ' An active tab without a registered view clears the main panel.
            CurrentReportView = _Reports(RibbonMain.ActiveTab)
        Else
            CurrentReportView = Nothing
        End If

        RefreshMenuEnable()
    End Sub

    Private Sub RibbonOrbMenuItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemSave.Click
        Try
            ' Assumes a view is shown; RefreshMenuEnable disables this item when none is. Any
            ' failure in the view's save goes to the exception dialog.
            CurrentReportView.Save()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonOrbMenuItemPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemPrintPreview.Click
        Try
            CurrentReportView.PrintPreview()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonOrbMenuItemPrintTemplates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemPrintTemplates.Click
        Dim ptd As New SeldaRio.BatchXpert.Reporting.Dialogs.PrintTemplateDialog
        ptd.ShowDialog()
    End Sub

    Private Sub RibbonOrbMenuItemExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemExit.Click
        Me.Close()
    End Sub

    Private Sub RibbonOrbOptionButtonDBVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonDBVersion.Click
        Try
            Dim f As New SeldaRio.BatchXpert.Forms.BDEVersionDialog
            f.ShowDialog(Globals.BDE)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonOrbOptionButtonInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonInfo.Click
        Dim f As New AboutDialog
        f.ShowDialog()
    End Sub

    Private Sub RibbonOrbOptionButtonLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonLanguage.Click
        Try
            Dim bcsd As New SeldaRio.BatchXpert.Forms.BxCultureSelectionDialog
            bcsd.ShowDialog()
            ' Only the view on screen is refreshed after the culture dialog closes.
            If CurrentReportView IsNot Nothing Then
                CurrentReportView.RefreshData()
            End If
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonSettings.Click
        Dim f As New SettingsForm
        f.Show()
    End Sub

    Private Sub LocalizedTextOrbText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LocalizedTextOrbText.TextChanged
        ' Mirrors the localized text onto the ribbon orb whenever it changes.
        RibbonMain.OrbText = LocalizedTextOrbText.Text
    End Sub

    Private Sub ContextMenuOpening(ByVal sender As Object, ByVal e As CancelEventArgs)
        Dim cms As ContextMenuStrip = DirectCast(sender, ContextMenuStrip)
        ' Items are rebuilt on each opening, so their texts follow the current tab texts. There is
        ' one entry per view, including the current one, each tagged with its tab, and the export
        ' entry comes last.
        cms.Items.Clear()
        For Each r As ReportViewBase In _Reports.Values
            Dim tsmi = cms.Items.Add(r.ReportTab.Text)
            tsmi.Tag = r.ReportTab
        Next
        cms.Items.Add(LocalizedTextExportManOp.ToString())
        ' WinForms raises Opening with Cancel already set when the strip had no items, and the
        ' strip is empty before this handler fills it. Clearing the flag lets the menu open.
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Both branches take the active tab's view as the source, so they assume the menu was opened
    ''' on the view being shown.
    ''' </summary>
    Private Sub ContextMenuItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Try
            ' The export entry is recognized by its localized text, because only the report
            ' entries carry a RibbonTab tag.
            If (e.ClickedItem.Text = LocalizedTextExportManOp.ToString()) Then
                Dim view As ReportViewBase = _Reports(RibbonMain.ActiveTab)
                If view.SelectedBatch Is Nothing Then Return
                Dim export As ExportManOps
                ' Export needs a selected batch and works from its Prid. The dialog is disposed as
                ' soon as it closes.
                export = New ExportManOps(view.SelectedBatch.Prid)
                export.ShowDialog()
                export.Dispose()
            Else
                Dim fromView As ReportViewBase = _Reports(RibbonMain.ActiveTab)
                Dim toView As ReportViewBase = _Reports(CType(e.ClickedItem.Tag, RibbonTab))
                ' The tab is switched before the batch is assigned, so the target view is already
                ' active when it receives the batch. Choosing the current view's own entry just
                ' reassigns its own batch.
                RibbonMain.ActiveTab = toView.ReportTab
                toView.SelectedBatch = fromView.SelectedBatch
            End If
        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub

    Private Sub _BatchTrace_ActivateBatchReport(ByVal sender As Object, ByVal e As BatchReportEventArgs) Handles _BatchTrace.ActivateBatchReport
        ' Batch trace navigation follows the same order: activate the target tab, then hand the
        ' event's batch to that view.
        RibbonMain.ActiveTab = _BatchReport.ReportTab
        _BatchReport.SelectedBatch = e.Batch
    End Sub

    Private Sub _BatchTrace_ActivateBatchSummary(ByVal sender As Object, ByVal e As BatchReportEventArgs) Handles _BatchTrace.ActivateBatchSummary
        RibbonMain.ActiveTab = _BatchSummary.ReportTab
        _BatchSummary.SelectedBatch = e.Batch
    End Sub

    Private Sub _BatchTrace_ActivateManualOperations(ByVal sender As Object, ByVal e As ManOpFilterEventArgs) Handles _BatchTrace.ActivateManualOperations
        RibbonMain.ActiveTab = _ManualOperations.ReportTab
        ' Manual operations receives a filter instead of a batch and then reloads its data with
        ' that filter.
        _ManualOperations.Filter = e.ManOpFilter
        _ManualOperations.RefreshData()
    End Sub

End Class
