''' <summary>
''' Shows a timeline of batch reports: the batches selected in the inherited batch tree are mirrored
''' into the TimelineAnalysisView, which renders them. The constructor removes the ribbon after
''' designer setup. The rest of the class is ribbon button handlers (zoom, ruler, unit filter), JPEG
''' export and landscape print preview, and Activate/Deactivate overrides that turn tree
''' multi-selection on only while the view is active.
''' </summary>
Public Class BatchTimelineView
    Inherits TreeReportViewBase

    Public Overrides Sub Save()
        SaveCurrentView()
    End Sub

    Public Overrides Sub PrintPreview()    'Drucken einer Timelineansicht
        PrintPreviewCurrentView()
    End Sub

    Private Sub InitalizeRibbon()
        ' Skips the teardown in the designer or when the ribbon is already gone or being disposed.
        If DesignMode OrElse RibbonMain Is Nothing OrElse RibbonMain.Disposing Then Exit Sub

        RibbonMain.Tabs.Clear() 'Tabs löschen

        ' Detaches the ribbon from the control tree before disposing it, then clears the reference
        ' so the guard above stops a second teardown.
        Controls.Remove(RibbonMain)
        RibbonMain.Dispose()
        RibbonMain = Nothing
    End Sub

    Public Sub New()
        Try
            InitializeComponent()

            InitalizeRibbon()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Neuzeichnen der Daten
    ''' </summary>
    Public Overrides Sub RefreshData()
        BatchTreeView.LoadData()
    End Sub

    Public Overrides Sub Activate()
        MyBase.Activate()

        ' Multi-selection is on only while this view is active. Deactivate turns it off again
        ' before the base deactivation runs.
        BatchTreeView.MultiSelection = True

        ' Syncs the two unit-filter buttons with the current ShowSideUnits state when the view is
        ' shown.
        RefreshUnitFilter()
    End Sub

    Public Overrides Sub Deactivate()
        BatchTreeView.MultiSelection = False

        MyBase.Deactivate()
    End Sub

    Private Sub PrintPreviewCurrentView()
        Dim tmpAdvPrintDialog As New SeldaRio.Forms.Printing.AdvancedPrintPreviewDialog()
        tmpAdvPrintDialog.SynchronizedPageRendering = True

        Dim TimelineView = TimelineAnalysisView.GetPrintDocument()
        ' The document from the timeline is switched to landscape before it is handed to the
        ' preview dialog.
        TimelineView.DefaultPageSettings.Landscape = True

        tmpAdvPrintDialog.Document = TimelineView

        tmpAdvPrintDialog.Show()

    End Sub

    Private Sub SaveCurrentView()
        Dim tmpSaveFileDialog As New SaveFileDialog
        tmpSaveFileDialog.Filter = "Jpeg files|*.jpg"
        ' The dialog opens in the installation's data path. Nothing is written if it is cancelled.
        tmpSaveFileDialog.InitialDirectory = SeldaRio.BatchXpert.Environment.BxInstallation.GetDataPath
        If tmpSaveFileDialog.ShowDialog = DialogResult.OK Then
            TimelineAnalysisView.SaveCurrentViewToImage(tmpSaveFileDialog.FileName, Imaging.ImageFormat.Jpeg)
        End If

    End Sub

    Private Sub BatchTreeView_AfterSelectedBatchesChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterSelectedBachesChanged
        Try
            ' Batches to drop are collected first, so the timeline's collection is not changed
            ' while it is being enumerated.
            Dim tmpToRemove As New List(Of SeldaRio.BatchXpert.DataBase.BatchReport.Batch)

            'Auslesen aller Batches die bereits im TimelineAnalysisView angehakt waren. die aber nicht dem aktuellen Selected-Batches Collection vorhanden sind
            For Each tmpBatch As SeldaRio.BatchXpert.DataBase.BatchReport.Batch In TimelineAnalysisView.SelectedBatches
                If Not BatchTreeView.SelectedBatches.Contains(tmpBatch) Then
                    tmpToRemove.Add(tmpBatch)
                End If
            Next

            'Entfernen der nicht mehr vorhnadnen batches
            For Each tmpBatch As SeldaRio.BatchXpert.DataBase.BatchReport.Batch In tmpToRemove
                TimelineAnalysisView.SelectedBatches.Remove(tmpBatch)
            Next

            'Hinzufügen der neu ausgewählten Batches
            For Each tmpBatch As SeldaRio.BatchXpert.DataBase.BatchReport.Batch In BatchTreeView.SelectedBatches
                If Not TimelineAnalysisView.SelectedBatches.Contains(tmpBatch) Then
                    TimelineAnalysisView.SelectedBatches.Add(tmpBatch)
                End If
            Next
        Catch ex As Exception
            Dim Dia As New SeldaRio.Forms.ExceptionDialog(ex)
            Dia.ShowDialog()

            ' If syncing fails, the node that raised the event is unchecked after the error dialog
            ' closes.
            If (e.Node IsNot Nothing) Then e.Node.Checked = False
        End Try


    End Sub

    Private Sub RibbonButtonZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonZoom.Click
        ' The button's checked state is toggled here, and the new state is pushed to the timeline.
        RibbonButtonZoom.Checked = Not RibbonButtonZoom.Checked
        TimelineAnalysisView.ZoomActive = RibbonButtonZoom.Checked
    End Sub

    Private Sub RibbonButtonRuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRuler.Click
        RibbonButtonRuler.Checked = Not RibbonButtonRuler.Checked
        TimelineAnalysisView.RulerActive = RibbonButtonRuler.Checked
    End Sub

    Private Sub RibbonButtonAllUnits_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonAllUnits.Click
        TimelineAnalysisView.ShowSideUnits = True
        RefreshUnitFilter()
    End Sub

    Private Sub RibbonButtonOnlyMainUnits_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonOnlyMainUnits.Click
        TimelineAnalysisView.ShowSideUnits = False
        RefreshUnitFilter()
    End Sub

    Private Sub RefreshUnitFilter()
        ' The two filter buttons act as a pair: exactly one of them shows as checked.
        RibbonButtonAllUnits.Checked = TimelineAnalysisView.ShowSideUnits
        RibbonButtonOnlyMainUnits.Checked = Not TimelineAnalysisView.ShowSideUnits
    End Sub
End Class
