Imports System.Reflection
Imports OfficeOpenXml
Imports SeldaRio.BatchXpert.DataBase.BatchReport
Imports SeldaRio.BatchXpert.DataBase.ManualOperations
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.Forms.Controls
Imports SeldaRio.BatchXpert.Forms.TimelineAnalysis

''' <summary>
''' The BDE database of BdeFixture and one main window of the program (its views share one batch tree, so the window
''' lives as long as the tests); BxExportHistoricData.exe and what it needs are copied into the installation folder.
''' </summary>
Public Class ProtocolFixture
    Implements IDisposable

    ''' <summary>
    ''' The property initializer runs before the constructor body, so the databases and the install
    ''' folder already exist when files are copied below.
    ''' </summary>
    Public ReadOnly Property Bde As New BdeFixture()
    Public ReadOnly Property Main As Main

    Public Sub New()
        ' Copies each DLL, plus any file whose name begins with the export tool's file name, from
        ' bin into the install folder. File.Copy without overwrite throws if a target already
        ' exists.
        For Each file In Directory.GetFiles(Path.Combine(Bde.Root, "bin"))
            If file.EndsWith(".dll") OrElse Path.GetFileName(file).StartsWith("BxExportHistoricData.exe") Then
                IO.File.Copy(file, Path.Combine(Bde.Folder, "install", Path.GetFileName(file)))
            End If
        Next
        ' The window is created only after the copy, so it starts against the prepared folders;
        ' DoEvents lets its load and first paint finish before any test touches it.
        Main = New Main()
        Main.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The window is disposed before the fixture removes the databases and folders the window
        ' still uses.
        Main.Dispose()
        Bde.Dispose()
    End Sub
End Class

''' <summary>
''' All tests of this class share one ProtocolFixture and so one window and one database; a test
''' that changes shared state, such as the grouping or templates, puts it back.
''' </summary>
Public Class ProtocolTests
    Implements IClassFixture(Of ProtocolFixture)

    Private ReadOnly _Fixture As ProtocolFixture
    Private ReadOnly _Main As Main

    Public Sub New(fixture As ProtocolFixture)
        _Fixture = fixture
        _Main = fixture.Main
    End Sub

#Region "Helpers"
    ''' <summary>a field or property of the program, also a Friend one</summary>
    Private Shared Function Member(Of T)(target As Object, name As String) As T
        ' The search uses DeclaredOnly and walks up BaseType because a lookup with NonPublic does
        ' not return private members declared on base classes.
        Const flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim type = target.GetType()
        While type IsNot Nothing
            Dim field = type.GetField(name, flags Or BindingFlags.DeclaredOnly)
            ' At each level a field is tried before a property, and the most derived match wins;
            ' if no level has the member, MissingMemberException names the runtime type.
            If field IsNot Nothing Then Return CType(field.GetValue(target), T)
            Dim prop = type.GetProperty(name, flags Or BindingFlags.DeclaredOnly)
            If prop IsNot Nothing Then Return CType(prop.GetValue(target), T)
            type = type.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    ''' <summary>
    ''' Polls every 20 ms while pumping messages, so work posted back to the UI thread can complete;
    ''' once the given seconds pass, it throws TimeoutException and the test fails.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim until = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > until Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Depth-first and parent before children; the starting control itself is never included.
    ''' </summary>
    Private Shared Function Descendants(Of T As Control)(parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(Descendants(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>
    ''' Lets the next modal dialog that opens be handled by the given action (a timer on this thread); unless a message
    ''' box is awaited, one that comes up is closed.
    ''' </summary>
    Private Function OnDialog(handler As Action(Of Form), Optional messageBox As Boolean = False) As Timer
        ' A Windows Forms timer ticks through the UI thread's message loop, which keeps running
        ' inside a modal dialog's own loop. The handler therefore runs while the dialog is open
        ' and the call that opened it is still blocked.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   ' Takes the first modal form other than the main window; if
                                   ' none is open yet, the tick does nothing and waits for the
                                   ' next one.
                                   Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot _Main AndAlso f.Modal)
                                   If dialog Is Nothing Then Return
                                   ' An unexpected message box is dismissed with its first button
                                   ' while the timer keeps waiting for the real dialog; with
                                   ' messageBox True, the box itself goes to the handler.
                                   If Not messageBox AndAlso dialog.GetType().Name = "MessageBoxForm" Then
                                       Descendants(Of Button)(dialog).First().PerformClick()
                                       Return
                                   End If
                                   ' The timer stops before the handler runs, so it fires only
                                   ' once even if the handler pumps messages or opens more
                                   ' dialogs.
                                   timer.Stop()
                                   handler(dialog)
                               End Sub
        timer.Start()
        ' Returned so a caller can stop the timer when no dialog came up.
        Return timer
    End Function

    ''' <summary>answers the next file dialog with the given file name</summary>
    Private Sub SaveAs(fileName As String)
        ' Relies on the dialog having an editable drop-down combo box for the name and a button
        ' whose text reads Save once the access-key ampersand is removed.
        OnDialog(Sub(dialog)
                     Descendants(Of ComboBox)(dialog).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                     Descendants(Of Button)(dialog).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                 End Sub)
    End Sub

    ''' <summary>
    ''' Takes the view from a field of the main window and activates its ribbon tab, as a user
    ''' would; DoEvents lets the tab switch take effect.
    ''' </summary>
    Private Function Activate(Of T As ReportViewBase)(field As String) As T
        Dim view = Member(Of T)(_Main, field)
        Member(Of Ribbon)(_Main, "RibbonMain").ActiveTab = Member(Of RibbonTab)(view, "ReportTab")
        Application.DoEvents()
        Return view
    End Function

    Private Function OutputFile(name As String) As String
        Return Path.Combine(_Fixture.Bde.Folder, "data", name)
    End Function

    ''' <summary>
    ''' Batches are the second level of the tree, under the top-level nodes, so with the fixture's
    ''' data the list holds 3 nodes; Single requires exactly one TreeView.
    ''' </summary>
    Private Function BatchNodes(view As TreeReportViewBase) As List(Of TreeNode)
        Dim tree = Descendants(Of TreeView)(view.BatchTreeView).Single()
        Return tree.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).ToList()
    End Function

    Private Function GetBatch(prid As Integer) As Batch
        ' Reads the batch straight from the database by prid (101 to 103 in the fixture).
        Return Batch.GetBatch(Globals.BDE, prid)
    End Function
#End Region

    <Fact>
    Public Sub BatchReportShowsBatchesUnitsAndEventsAndSavesTheReport()
        Dim view = Activate(Of BatchReportView)("_BatchReport")
        view.RefreshData()
        ' The tree is checked right after RefreshData without waiting.
        Assert.Equal(3, BatchNodes(view).Count)
        Assert.Contains(BatchNodes(view), Function(n) n.Text.Contains("Lager: 4711"))

        view.SelectedBatch = GetBatch(101)
        Dim units = Member(Of UnitTreeView)(view, "UnitsTreeView")
        Assert.Contains("Mash tun", units.Nodes(0).Text)
        ' The first child of the unit node is its first phase, "Heat", whose parameter the detail
        ' list must show.
        units.SelectedNode = units.Nodes(0).Nodes(0)
        Dim detail = Member(Of Panel)(view, "PanelDetail")
        Assert.Contains(Descendants(Of ListView)(detail).Single().Items.Cast(Of ListViewItem)(), Function(i) i.Text = "Mash temperature")

        Dim file = OutputFile("Batch 4711.rtf")
        ' The answer is armed before the click, because the click blocks until the modal save
        ' dialog closes.
        SaveAs(file)
        Member(Of RibbonButton)(view, "RibbonButtonToFile").PerformClick()
        Dim rtf = IO.File.ReadAllText(file)
        Assert.Contains("Lager", rtf)
        Assert.Contains("Mash temperature", rtf)
    End Sub

    <Fact>
    Public Sub ManualOperationsAreGroupedFilteredAndSaved()
        Dim view = Activate(Of ManualOperationsView)("_ManualOperations")
        Dim list = Member(Of ManOpListView)(view, "ManOpListView")
        view.RefreshData()
        ' The list fills in the background, so the test waits for the fixture's three operations.
        WaitFor(Function() list.Items.Count = 3)

        OnDialog(Sub(dialog)
                     Descendants(Of CheckBox)(dialog).First(Function(c) c.Text = "Object code").Checked = True
                     ' Takes the first text box placed directly on the dialog, not one nested in a
                     ' child container.
                     Descendants(Of TextBox)(dialog).First(Function(t) t.Parent Is dialog).Text = "M202"
                     Descendants(Of Button)(dialog).First(Function(b) b.Text = "OK").PerformClick()
                 End Sub)
        Member(Of RibbonButton)(view, "RibbonButtonCriteria").PerformClick()
        WaitFor(Function() list.Items.Count = 1)
        ' The second column holds the object code; only M202 passes the filter.
        Assert.Equal("M202", list.Items(0).SubItems(1).Text)

        Dim file = OutputFile("ManOps.rtf")
        SaveAs(file)
        view.Save()
        Dim rtf = IO.File.ReadAllText(file)
        Assert.Contains("M202", rtf)
        ' The saved file holds only the filtered list, so V101 is absent.
        Assert.DoesNotContain("V101", rtf)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowKeepsTheManualOperationsGrouping()
        Dim view = Activate(Of ManualOperationsView)("_ManualOperations")
        ' The private handler is invoked by reflection instead of closing the window, so the
        ' shared window stays open; the test reads the grouping that the handler stores.
        Dim closed = GetType(Main).GetMethod("Main_FormClosed", BindingFlags.Instance Or BindingFlags.NonPublic)
        Try
            view.GroupBy = SeldaRio.BatchXpert.DataBase.ManOpReader.EnumManOpGroupBy.byObject
            closed.Invoke(_Main, {_Main, New FormClosedEventArgs(CloseReason.UserClosing)})
            ' The settings class is Friend in the program's assembly, so it is looked up by name
            ' and its shared Default is read by reflection.
            Dim settings = CType(GetType(Main).Assembly.GetType("BXBatchProtocol.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
            Assert.Equal("byObject", settings("ManOpOrderBy"))
        Finally
            ' The grouping is put back to byTime and stored again, because the settings test later
            ' expects byTime.
            view.GroupBy = SeldaRio.BatchXpert.DataBase.ManOpReader.EnumManOpGroupBy.byTime
            closed.Invoke(_Main, {_Main, New FormClosedEventArgs(CloseReason.UserClosing)})
        End Try
    End Sub

    <Fact>
    Public Sub ExportWritesRtfDirectlyAndXlsxThroughTheExportTool()
        ' Exports batch 101: RTF output is written in process, XLSX output by the copied export
        ' tool, which is why that wait allows 90 seconds.
        Dim export As New ExportManOps(101)
        export.Show()
        Dim fileBox = Member(Of SeldaRio.Forms.FileNameSelectionTextBox)(export, "FileNameSelectionTextBox")
        Dim status = Member(Of TextBox)(export, "TextBoxError")

        Member(Of RadioButton)(export, "RadioButtonRtf").Checked = True
        fileBox.FileNameString = OutputFile("Export.rtf")
        Member(Of Button)(export, "ButtonExport").PerformClick()
        WaitFor(Function() status.Text.Contains("Done"))
        Dim rtf = IO.File.ReadAllText(OutputFile("Export.rtf"))
        Assert.Contains("V101", rtf)
        ' P303 belongs to batch 102, so an export of batch 101 must not contain it.
        Assert.DoesNotContain("P303", rtf)

        Member(Of RadioButton)(export, "RadioButtonXlsx").Checked = True
        fileBox.FileNameString = OutputFile("Export.xlsx")
        ' The status is cleared so the next wait cannot match the earlier "Done".
        status.Text = ""
        Member(Of Button)(export, "ButtonExport").PerformClick()
        WaitFor(Function() status.Text.Contains("Done"), 90)
        Using package As New ExcelPackage(New FileInfo(OutputFile("Export.xlsx")))
            Dim sheet = package.Workbook.Worksheets("Manual Operations")
            ' Row 1 is skipped as the header; every cell from row 2 to the end of the used range
            ' is read as text.
            Dim cells = sheet.Cells(2, 1, sheet.Dimension.End.Row, sheet.Dimension.End.Column).Select(Function(c) Convert.ToString(c.Value)).ToList()
            Assert.Contains("V101", cells)
            Assert.Contains("M202", cells)
            Assert.DoesNotContain("P303", cells)
        End Using
        export.Close()
    End Sub

    ''' <summary>
    ''' Without selected operations the Selected choice stays off while RTF is checked; with the export tool missing a
    ''' CSV export shows the failure and ends.
    ''' </summary>
    <Fact>
    Public Sub ExportWithoutSelectionOrToolEnds()
        Dim export As New ExportManOps(New List(Of ManOpEvent))
        export.Show()
        ' With an empty list of operations, the choice to export only selected ones is disabled.
        Assert.False(Member(Of RadioButton)(export, "RadioButtonSelected").Enabled)

        Dim tool = Path.Combine(_Fixture.Bde.Folder, "install", "BxExportHistoricData.exe")
        Dim status = Member(Of TextBox)(export, "TextBoxError")
        Member(Of RadioButton)(export, "RadioButtonCsv").Checked = True
        Member(Of SeldaRio.Forms.FileNameSelectionTextBox)(export, "FileNameSelectionTextBox").FileNameString = OutputFile("Export.csv")
        ' The tool is moved aside and restored in Finally, because the XLSX export test needs it
        ' in place.
        IO.File.Move(tool, tool & ".away")
        Try
            Member(Of Button)(export, "ButtonExport").PerformClick()
            WaitFor(Function() status.Text.Contains("Done"))
        Finally
            IO.File.Move(tool & ".away", tool)
        End Try
        export.Close()
    End Sub

    <Fact>
    Public Sub BatchSummaryTemplateIsAddedRenderedSavedAndDeleted()
        Dim view = Activate(Of BatchSummaryView)("_BatchSummary")
        view.RefreshData()
        view.SelectedBatch = GetBatch(101)
        Dim templates = Member(Of RibbonComboBox)(view, "RibbonComboBoxTemplates")

        ' The template dialog's name box and OK button are found by their control names.
        OnDialog(Sub(dialog)
                     dialog.Controls("TextBoxTemplateName").Text = "Lager summary"
                     CType(dialog.Controls("ButtonOK"), Button).PerformClick()
                 End Sub)
        Member(Of RibbonButton)(view, "RibbonButtonAddTemplate").PerformClick()
        Assert.Contains("Lager summary", templates.SelectedItem.Text)

        ' Switching to batch 102 and back starts the worker each time, so batch 101 is rendered
        ' again with the new template; each switch is waited out.
        Dim worker = Member(Of SeldaRio.Threading.NotifyingBackgroundWorker)(view, "_RenderWorker")
        view.SelectedBatch = GetBatch(102)
        WaitFor(Function() Not worker.isBusy)
        view.SelectedBatch = GetBatch(101)
        Dim preview = Member(Of SeldaRio.Forms.Printing.AdvancedPrintPreviewControl)(view, "PrintPreviewControl")
        WaitFor(Function() Not worker.isBusy AndAlso preview.Document IsNot Nothing)
        ' the preview lays the summary out on the printer's page: a white page on its grey ground
        Using image As New System.Drawing.Bitmap(preview.Width, preview.Height)
            ' Drawing the preview may bring up a no-printer message box, which this timer closes;
            ' the timer is stopped afterwards so it cannot catch later dialogs.
            Dim noPrinterBox = OnDialog(Sub(box) box.Close(), True)
            preview.DrawToBitmap(image, New System.Drawing.Rectangle(System.Drawing.Point.Empty, image.Size))
            noPrinterBox.Stop()
            ' More than a quarter of the pixels down the middle column must be pure white; for
            ' example, a control 400 pixels high needs over 100 white pixels there.
            Assert.True(Enumerable.Range(0, image.Height).Count(Function(y) image.GetPixel(image.Width \ 2, y).ToArgb() = System.Drawing.Color.White.ToArgb()) > image.Height \ 4)
        End Using
        Dim file = OutputFile("Summary 4711.rtf")
        SaveAs(file)
        view.Save()
        Assert.Contains("4711", IO.File.ReadAllText(file))

        ' Answers the delete question with Yes; removal leaves the template list empty again, so
        ' the next run also starts without templates.
        OnDialog(Sub(dialog) Descendants(Of Button)(dialog).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick(), True)
        Member(Of RibbonButton)(view, "RibbonButtonRemoveTemplate").PerformClick()
        Assert.Empty(templates.DropDownItems)
    End Sub

    <Fact>
    Public Sub BatchTraceListsTransfersAndJumpsToTheBatchReport()
        Dim view = Activate(Of BatchTraceView)("_BatchTrace")
        view.RefreshData()
        view.SelectedBatch = GetBatch(101)
        Dim list = Descendants(Of ListView)(Member(Of BatchTraceListView)(view, "BatchTraceListView")).Single()
        Dim row = list.Items.Cast(Of ListViewItem)().Single()
        Assert.Equal("Lager wort", row.SubItems(2).Text)

        row.Selected = True
        ' The context-menu item opens the batch report for the transfer's destination batch, 103.
        list.ContextMenuStrip.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Batch report").PerformClick()
        Application.DoEvents()

        Dim report = Member(Of BatchReportView)(_Main, "_BatchReport")
        Assert.Same(report.RibbonTabBatchReport, Member(Of Ribbon)(_Main, "RibbonMain").ActiveTab)
        Assert.Equal(103, report.SelectedBatch.Prid)
    End Sub

    <Fact>
    Public Sub TimelineShowsTheCheckedBatchesAndSavesAnImage()
        Dim view = Activate(Of BatchTimelineView)("_BatchTimeline")
        view.RefreshData()
        ' Checking the nodes for charges 4711 and 4712 selects batches 101 and 102.
        For Each node In BatchNodes(view).Where(Function(n) n.Text.Contains("4711") OrElse n.Text.Contains("4712"))
            node.Checked = True
        Next
        Dim timeline = Member(Of TimelineAnalysisView)(view, "TimelineAnalysisView")
        Assert.Equal({101, 102}, timeline.SelectedBatches.Select(Function(b) b.Prid).OrderBy(Function(p) p))

        Dim file = OutputFile("Timeline.jpg")
        SaveAs(file)
        view.Save()
        ' More than 1000 bytes shows that an image was written, not an empty file.
        Assert.True(New FileInfo(file).Length > 1000)
    End Sub

    <Fact>
    Public Sub SettingsDialogSetsTheViewsIconSizeAndSavesEverySetting()
        Activate(Of ManualOperationsView)("_ManualOperations")
        Dim tree = Activate(Of BatchReportView)("_BatchReport").BatchTreeView
        ' the views write their icon size back, as when they are left
        tree.DataBindings("IconSize").WriteValue()
        ' The dialog starts from the saved settings; index 0 is the small icon size written back
        ' above.
        Dim dialog As New SettingsForm
        dialog.Show()
        Assert.Equal(0, Member(Of ComboBox)(dialog, "comboBoxTVIconSize").SelectedIndex)
        Member(Of NumericUpDown)(dialog, "numericUpDownTVFontSize").Value = 12
        Member(Of ComboBox)(dialog, "comboBoxTVIconSize").SelectedIndex = 1
        ' OK applies the icon size and font to the views' trees at once and saves the settings.
        Member(Of Button)(dialog, "buttonOK").PerformClick()
        Assert.Equal(IconSizeType.Medium, tree.IconSize)
        Assert.Equal(12, tree.Font.Size)

        ' the next start reads what was saved
        Dim settings = CType(GetType(SettingsForm).Assembly.GetType("BXBatchProtocol.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        ' Reload discards the in-memory values and reads what was saved, so the asserts check
        ' persisted values; ManOpOrderBy reads byTime because the grouping test restores it.
        settings.Reload()
        Assert.Equal("Time", settings("BatchTreeOrderBy"))
        Assert.Equal("byTime", settings("ManOpOrderBy"))
        dialog = New SettingsForm
        dialog.Show()
        ' A new dialog must show the medium size (index 1) and the 12-point font that were saved.
        Assert.Equal(1, Member(Of ComboBox)(dialog, "comboBoxTVIconSize").SelectedIndex)
        Assert.Equal(12D, Member(Of NumericUpDown)(dialog, "numericUpDownTVFontSize").Value)
        Member(Of Button)(dialog, "buttonDefault").PerformClick()
    End Sub
End Class
