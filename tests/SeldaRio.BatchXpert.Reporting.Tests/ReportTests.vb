Imports System.Reflection
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.ManualOperations
Imports SeldaRio.BatchXpert.DataBase.Tools
Imports SeldaRio.BatchXpert.Reporting.BatchReport
Imports SeldaRio.BatchXpert.Reporting.BatchSummary
Imports SeldaRio.BatchXpert.Reporting.BatchTrace
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.BatchXpert.Reporting.ManualOperations
Imports SeldaRio.Forms.Rtf

''' <summary>
''' A data folder of its own (BX_DATA_PATH) whose report template folder holds the default
''' templates, written there as the template dialogs do ("create from defaults"), so no report
''' asks the database for a template.
''' </summary>
Public Class TemplateFolderFixture
    Implements IDisposable

    Public ReadOnly Property DataFolder As String = Path.Combine(Path.GetTempPath(), "bx-reporting-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(DataFolder)
        System.Environment.SetEnvironmentVariable("BX_DATA_PATH", DataFolder)
        Dim defaults As New List(Of RtfTemplate)
        defaults.AddRange(RtfBatchReportTemplateProvider.GetDefaultTemplates())
        defaults.AddRange(RtfManOpTemplateProvider.GetDefaultTemplates())
        defaults.AddRange(RtfBatchTraceReportTemplateProvider.GetDefaultTemplates())
        For Each template In defaults
            template.Load()
            Dim file As New RtfFileTemplate(template.Report, template.TemplateName) With {.Rtf = template.Rtf}
            file.Save()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(DataFolder, True)
    End Sub
End Class

Public Module ReportFiles
    ''' <summary>
    ''' Renders the report and writes it as .rtf (RtfToDiskRenderer) and .html (RtfToHtmlRenderer);
    ''' returns the text of both files.
    ''' </summary>
    Public Function RenderToFiles(report As RtfReport, folder As String, name As String) As String()
        report.Render()
        Dim rtfFile As New FileInfo(Path.Combine(folder, name & ".rtf"))
        report.GetFileRenderer().SaveToDisk(rtfFile)
        Dim htmlFile = Path.Combine(folder, name & ".html")
        File.WriteAllText(htmlFile, report.GetHtmlRenderer().GetHtml())
        Return {File.ReadAllText(rtfFile.FullName), File.ReadAllText(htmlFile)}
    End Function
End Module

Public Class ReportTests
    Implements IClassFixture(Of TemplateFolderFixture)

    Private ReadOnly _Folder As TemplateFolderFixture

    Public Sub New(folder As TemplateFolderFixture)
        _Folder = folder
    End Sub

    <Fact>
    Public Sub BatchReportHoldsBatchUnitEventAndParameter()
        Dim batch = DatabaseMockupProvider.GetBatchReportMockup()
        Dim report As New RtfBatchReport(batch)

        For Each content In RenderToFiles(report, _Folder.DataFolder, "batch")
            Assert.Contains("Fake Program", content)
            Assert.Contains("Fake Unit Name", content)
            Assert.Contains("Fake Phase", content)
            Assert.Contains("Fake Parameter", content)
            Assert.DoesNotContain("<%", content)
        Next
        Assert.Empty(report.Exceptions)
    End Sub

    <Fact>
    Public Sub ManualOperationsReportHoldsEachOperation()
        Dim data As New DsManuOP
        Dim row = CType(data.BDE_MANUAL_OP.NewRow(), DsManuOP.BDE_MANUAL_OPRow)
        row.TELEGR_NO = 7 : row.TIME_ID = New DateTime(2026, 3, 4, 5, 6, 7) : row.OBJ_CODE = "V4711" : row.OBJ_TYPE = "ACT"
        row.CHARGE = 815 : row.VAL_OLD = 1 : row.VAL_NEW = 0 : row.OBJ_TEXT_0 = "Inlet valve" : row.USER_NAME = "operator"
        row.STATION_NAME = "Station 2"
        data.BDE_MANUAL_OP.Rows.Add(row)
        ' The event type is built by the reader from its rows; its constructor is not public.
        Dim manOp = CType(GetType(ManOpEvent).GetConstructors(BindingFlags.Instance Or BindingFlags.NonPublic)(0).Invoke({row, New BDE("Data Source=127.0.0.1")}), ManOpEvent)

        For Each content In RenderToFiles(New RtfManOpReport({manOp}), _Folder.DataFolder, "manop")
            Assert.Contains("V4711", content)
            Assert.Contains("Inlet valve", content)
            Assert.Contains("815", content)
            Assert.Contains("operator", content)
        Next
    End Sub

    ''' <summary>
    ''' The summary template of the batch's area and program folder; it lists the units in a
    ''' foreach block and drops its if block, whose condition is false.
    ''' </summary>
    <Fact>
    Public Sub BatchSummaryFromTemplateFolderRunsForeachAndIf()
        Dim batch = DatabaseMockupProvider.GetBatchReportMockup()
        Dim summary = CType(RtfBatchSummaryReportTemplateProvider.GetDefaultTemplates().First(), RtfResourceTemplate)
        summary.Load()
        Dim file = RtfBatchSummaryReportTemplateProvider.SetTemplatePathToBatch(New RtfFileTemplate(summary.Report, summary.TemplateName), batch)
        file.Rtf = summary.Rtf
        file.Save()
        Dim template = RtfBatchSummaryReportTemplateProvider.GetTemplates(batch).Single(Function(t) t.TemplateName = summary.TemplateName & ".rtf")

        For Each content In RenderToFiles(New RtfBatchSummaryReport(batch, template), _Folder.DataFolder, "summary")
            Assert.Contains("Fake Program", content)
            Assert.Contains("Unit 1 Fake Unit Name", content)
            Assert.DoesNotContain("has no units", content)
            Assert.DoesNotContain("<%", content)
        Next
    End Sub

    <Fact>
    Public Sub BatchTraceReportHoldsTheBatch()
        Dim batch = DatabaseMockupProvider.GetBatchReportMockup()

        For Each content In RenderToFiles(New RtfBatchTraceReport(batch), _Folder.DataFolder, "trace")
            Assert.Contains("Batch trace", content)
            Assert.Contains("Fake Program", content)
        Next
        ' The HTML of a report not rendered yet is rendered first.
        Assert.Contains("Fake Program", New RtfBatchTraceReport(batch).GetHtmlRenderer().GetHtml())
    End Sub

    ''' <summary>
    ''' A token that fails keeps the report going: by default its message takes its place, after
    ''' TurnOffDebugMessages() it disappears.
    ''' </summary>
    <Fact>
    Public Sub FailingTokenShowsItsMessageUntilDebugMessagesAreTurnedOff()
        Dim batch = DatabaseMockupProvider.GetBatchReportMockup()
        Dim broken As New RtfDocument("{\rtf1\ansi{\fonttbl{\f0 Arial;}}" & vbCrLf & "\pard A <% NoSuchValue %> B <% TurnOffDebugMessages() %>C <% NoSuchValue %> D\par}")
        Dim template = RtfBatchSummaryReportTemplateProvider.SetTemplatePathToBatch(New RtfFileTemplate(GetType(RtfBatchSummaryReport), "Broken"), batch)
        template.Rtf = broken
        template.Save()

        Dim content = RenderToFiles(New RtfBatchSummaryReport(batch, template), _Folder.DataFolder, "broken")(0)

        Assert.Contains("A Unknown name 'NoSuchValue' at position 1 B C  D", content)
    End Sub

    ''' <summary>
    ''' A token that stops the rendering (here a foreach whose text is read differently after a
    ''' character escape) leaves its error in the report's Exceptions.
    ''' </summary>
    <Fact>
    Public Sub TokenThatStopsTheRenderingIsRecorded()
        Dim batch = DatabaseMockupProvider.GetBatchReportMockup()
        Dim template = RtfBatchSummaryReportTemplateProvider.SetTemplatePathToBatch(New RtfFileTemplate(GetType(RtfBatchSummaryReport), "Stopped"), batch)
        template.Rtf = New RtfDocument("{\rtf1\ansi{\fonttbl{\f0 Arial;}}" & vbCrLf & "\pard M\'e4rz<% 1 %> <% foreach u in Batch.Units %>x<% endforeach %>\par}")
        template.Save()
        Dim report As New RtfBatchSummaryReport(batch, template)

        report.Render()

        Assert.NotEmpty(report.Exceptions)
    End Sub

    <Fact>
    Public Sub UpperCaseRtfExtensionIsSavedAsRtf()
        Dim report As New RtfBatchTraceReport(DatabaseMockupProvider.GetBatchReportMockup())
        report.Render()
        Dim file As New FileInfo(Path.Combine(_Folder.DataFolder, "upper.RTF"))
        report.GetFileRenderer().SaveToDisk(file)
        Assert.StartsWith("{\rtf", IO.File.ReadAllText(file.FullName))
    End Sub
End Class
