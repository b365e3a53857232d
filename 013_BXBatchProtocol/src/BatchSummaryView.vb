' Shows a batch summary report for the batch selected in the inherited tree, built from an RTF
' template chosen in a ribbon combo box. Selecting a batch refreshes the template list and starts
' a background render. When the worker completes, the report is placed in the print preview. The
' handlers share _Report, _selectedTemplate and _LoadedTemplatesBatch. A batch change is cancelled
' while a render or preview is still running, so these fields stay consistent.
Imports SeldaRio.Forms.Printing
Imports System.Drawing.Printing
Imports SeldaRio.BatchXpert.Reporting
Imports SeldaRio.BatchXpert.DataBase.BatchReport
Imports SeldaRio.BatchXpert.Reporting.BatchSummary
Imports SeldaRio.Threading
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.BatchXpert.Reporting.Rendering
Imports SeldaRio.BatchXpert.Reporting.Core

Public Class BatchSummaryView
    Inherits TreeReportViewBase

    ''' <summary>
    ''' Declared WithEvents so that RenderWorkerWorkCompleted can handle its WorkCompleted event.
    ''' </summary>
    Private WithEvents _RenderWorker As New NotifyingBackgroundWorker
    ''' <summary>
    ''' Replaced by each render request. Save and PrintPreview do nothing while it is Nothing.
    ''' </summary>
    Private _Report As RtfBatchSummaryReport

    ''' <summary>
    ''' Store the batch for which currently templates are loaded and displayed.
    ''' </summary>
    ''' <remarks>Is necessary to reload templates if the batch has been changed.</remarks>
    Private _LoadedTemplatesBatch As Batch = Nothing
    ''' <summary>
    ''' Nothing when no batch is selected or the batch has no templates. In that case
    ''' BeginRendereport clears the preview instead of rendering.
    ''' </summary>
    Private _selectedTemplate As RtfTemplate

    Public Overrides Sub Save()
        If _Report IsNot Nothing Then
            CType(_Report, RtfReport).GetFileRenderer.SaveToDisk()
        End If
    End Sub

    Public Overrides Sub PrintPreview()
        If _Report IsNot Nothing Then
            CType(_Report, RtfReport).GetPrinterRenderer.ShowPrintPreview()
        End If
    End Sub

#Region "Initialisation"
    ''' <summary>
    ''' Outside design mode, removes and disposes RibbonMain and leaves the field Nothing. The
    ''' Disposing check avoids working on a control that is already being torn down.
    ''' </summary>
    Private Sub InitalizeRibbon()
        If Not DesignMode AndAlso Me.RibbonMain IsNot Nothing AndAlso Not Me.RibbonMain.Disposing Then
            Me.RibbonMain.Tabs.Clear()
            Me.Controls.Remove(RibbonMain)
            RibbonMain.Dispose()
            RibbonMain = Nothing
        End If
    End Sub

    Public Sub New()
        MyBase.New()

        Try
            Me.InitializeComponent()
            Me.InitalizeRibbon()

            ' With no batch selected yet, this takes the empty-selection branch, which clears and
            ' disables the template controls.
            LoadAvailableTemplates()

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub
#End Region

    Public Overrides Sub RefreshData()
        BatchTreeView.LoadData()
    End Sub

#Region "Templates-Combobox"
    Private Sub LoadAvailableTemplates(Optional ByVal forceReload As Boolean = False)
        If BatchTreeView.SelectedBatch Is Nothing Then
            ' Stores Nothing so the next selected batch always fails the reuse check below and
            ' reloads.
            _LoadedTemplatesBatch = BatchTreeView.SelectedBatch
            _selectedTemplate = Nothing
            RibbonComboBoxTemplates.DropDownItems.Clear()
            RibbonComboBoxTemplates.TextBoxText = ""

            RefreshTemplateButtonEnable()
            Return
        End If

        ' The list is reused only for the same area and program numbers. For example, a loaded
        ' batch with area 3, program 7 and a new selection with area 3, program 7 returns here,
        ' while area 3, program 8 reloads. A forced reload always passes.
        If _LoadedTemplatesBatch IsNot Nothing And forceReload = False AndAlso (_LoadedTemplatesBatch.AreaNo = BatchTreeView.SelectedBatch.AreaNo And _LoadedTemplatesBatch.ProgNo = BatchTreeView.SelectedBatch.ProgNo) Then 'Re-Load templates if the batch has changed
            Return
        End If

        _LoadedTemplatesBatch = BatchTreeView.SelectedBatch

        RibbonComboBoxTemplates.DropDownItems.Clear()
        RibbonComboBoxTemplates.TextBoxText = ""

        ' Each template is loaded before it is listed. The button's Tag carries the template so a
        ' selection can be mapped back to it.
        For Each template As RtfTemplate In RtfBatchSummaryReportTemplateProvider.GetTemplates(_LoadedTemplatesBatch)
            template.Load()
            Dim item2 As New RibbonButton
            item2.Text = template.ToString()
            item2.Tag = template

            RibbonComboBoxTemplates.DropDownItems.Add(item2)

        Next

        ' The first template is selected automatically, so a render can start without user input.
        If RibbonComboBoxTemplates.DropDownItems.Count > 0 Then
            RibbonComboBoxTemplates.SelectedItem = RibbonComboBoxTemplates.DropDownItems.Item(0)
        Else
            RibbonComboBoxTemplates.Enabled = False
        End If


        If RibbonComboBoxTemplates.SelectedItem Is Nothing Then
            _selectedTemplate = Nothing
        Else
            _selectedTemplate = TryCast(RibbonComboBoxTemplates.SelectedItem.Tag, RtfTemplate)
        End If

        ' Sets the final enabled state, which also re-enables the combo box after an earlier empty
        ' list disabled it.
        RefreshTemplateButtonEnable()

    End Sub

    Private Sub RefreshTemplateButtonEnable()
        If BatchTreeView.SelectedBatch Is Nothing Then
            RibbonComboBoxTemplates.Enabled = False
            RibbonButtonEditTemplate.Enabled = False
            RibbonButtonAddTemplate.Enabled = False
            RibbonButtonRemoveTemplate.Enabled = False
        Else
            ' Edit and Remove need a selected template; Add needs only a batch.
            RibbonComboBoxTemplates.Enabled = RibbonComboBoxTemplates.DropDownItems.Count > 0
            RibbonButtonAddTemplate.Enabled = True
            RibbonButtonRemoveTemplate.Enabled = RibbonComboBoxTemplates.SelectedItem IsNot Nothing
            RibbonButtonEditTemplate.Enabled = RibbonComboBoxTemplates.SelectedItem IsNot Nothing
        End If
    End Sub

#End Region

#Region "Report rendering"

    ''' <summary>
    ''' Renders synchronously, with a dialog, on the calling thread and assigns the preview at once,
    ''' without the worker.
    ''' </summary>
    Private Sub RenderReport()
        If BatchTreeView.SelectedBatch IsNot Nothing Then
            _Report = New RtfBatchSummaryReport(BatchTreeView.SelectedBatch, _selectedTemplate)
            _Report.RenderWithDialog()

            Dim renderer As New RtfToPrinterRenderer(_Report)
            PrintPreviewControl.Document = renderer.GetPrintDocument
        End If
    End Sub

    ''' <summary>
    ''' A request made while the worker is busy is dropped, not queued. Without a template, the
    ''' preview is cleared and _Report keeps the previous report.
    ''' </summary>
    Private Sub BeginRendereport()
        If BatchTreeView.SelectedBatch IsNot Nothing Then
            If _selectedTemplate IsNot Nothing Then
                If _RenderWorker.isBusy = False Then
                    _Report = New RtfBatchSummaryReport(BatchTreeView.SelectedBatch, _selectedTemplate)
                    ' The delegate is bound to this new report instance, so Render runs on the
                    ' worker for exactly the report the completion handler will show.
                    _RenderWorker.DoWork(New System.Windows.Forms.MethodInvoker(AddressOf _Report.Render))
                End If
            Else
                PrintPreviewControl.Document = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders _Report on the calling thread and sends any exception to ErrorHandler.
    ''' </summary>
    Private Sub BeginRenderReport()
        Try
            _Report.Render()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    'When the rendering of the report is done we will show the result within the print preview 
    Private Sub RenderWorkerWorkCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _RenderWorker.WorkCompleted
        ' After an error is reported, the preview is still rebuilt from _Report.
        If e.Error IsNot Nothing Then ErrorHandler(e.Error)
        Dim renderer = New RtfToPrinterRenderer(_Report)
        PrintPreviewControl.Document = renderer.GetPrintDocument
    End Sub

#End Region

#Region "Treeview events"
    Private Sub BatchTreeView_BeforeSelectedBatch(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles MyBase.BeforeSelectedBatch
        ' Both conditions are checked, so the selection cannot move while a report or its preview
        ' is being produced.
        If _RenderWorker.isBusy Or PrintPreviewControl.isRendering Then
            e.Cancel = True
        End If
    End Sub

    Private Sub BatchTreeView_AfterSelectedBatch(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles MyBase.AfterSelectedBatch
        Try
            ' False keeps the current list when the new batch has the same area and program
            ' numbers.
            LoadAvailableTemplates(False)
            BeginRendereport()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region "Ribbon Events"

    ''' <summary>
    ''' Re-reads the selection from the combo box and renders with it, or clears the preview when no
    ''' template is selected.
    ''' </summary>
    Private Sub RibbonComboBoxTemplates_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.RibbonItemEventArgs) Handles RibbonComboBoxTemplates.DropDownItemClicked
        Try
            If RibbonComboBoxTemplates.SelectedItem Is Nothing Then
                _selectedTemplate = Nothing
            Else
                _selectedTemplate = TryCast(RibbonComboBoxTemplates.SelectedItem.Tag, RtfTemplate)
            End If
            BeginRendereport()

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonAddTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonAddTemplate.Click
        Try
            Dim batch = BatchTreeView.SelectedBatch
            If batch Is Nothing Then Return
            Dim Newtemplate As New NewBatchSummaryTemplate()
            If Newtemplate.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The template is bound to the batch and saved. The forced reload is needed
                ' because the batch key is unchanged and would otherwise skip the reload.
                RtfBatchSummaryReportTemplateProvider.SetTemplatePathToBatch(Newtemplate.Template, batch).Save()
                LoadAvailableTemplates(True)

            End If
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonEditTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonEditTemplate.Click
        Try
            ' The Edit button is enabled only while a template is selected. Any failure goes to
            ' ErrorHandler.
            _selectedTemplate.Edit()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonRemoveTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonRemoveTemplate.Click
        Try
            ' The template is deleted only after a Yes answer. The forced reload then rebuilds the
            ' list and selects the first remaining template, if there is one.
            If MsgBox(DeleteTemplateWarningMessage.ToString(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                _selectedTemplate.Delete()
                LoadAvailableTemplates(True)
            End If
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region


End Class
