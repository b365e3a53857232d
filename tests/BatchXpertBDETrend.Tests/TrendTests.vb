Imports System.Reflection
Imports System.Windows.Forms.DataVisualization.Charting
Imports BatchXpert_BDE_Trend
Imports OfficeOpenXml

''' <summary>
''' The program's main window against the databases of TrendFixture: trend groups kept under the data folder, charted
''' from the recorded batches and exported. Each test opens a window of its own.
''' </summary>
Public Class TrendTests
    Implements IClassFixture(Of TrendFixture), IDisposable

    Private ReadOnly _Fixture As TrendFixture
    ''' <summary>
    ''' xUnit makes a new class instance per test, so each test gets a fresh window while the
    ''' databases are shared.
    ''' </summary>
    Private ReadOnly _View As BDE_Trend_View

    Public Sub New(fixture As TrendFixture)
        _Fixture = fixture
        _View = New BDE_Trend_View()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _View.Dispose()
    End Sub

#Region "Helpers"
    ''' <summary>a field or property of the program, also a Friend one</summary>
    Private Shared Function Member(Of T)(target As Object, name As String) As T
        Const flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim type = target.GetType()
        ' Climbs the base types with DeclaredOnly, since private members a base declares are not
        ' found through the derived type; fields are tried before properties.
        While type IsNot Nothing
            Dim field = type.GetField(name, flags Or BindingFlags.DeclaredOnly)
            If field IsNot Nothing Then Return CType(field.GetValue(target), T)
            Dim prop = type.GetProperty(name, flags Or BindingFlags.DeclaredOnly)
            If prop IsNot Nothing Then Return CType(prop.GetValue(target), T)
            type = type.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    Private Sub Click(button As String)
        ' Finds the ribbon item by field name and clicks it; DoEvents then runs the messages the
        ' click posted.
        Member(Of RibbonItem)(_View, button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Recursive, so controls nested in panels are found too, in depth-first order.
    ''' </summary>
    Private Shared Function Descendants(Of T As Control)(parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(Descendants(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>Lets the next modal dialog that opens be handled by the given action (a timer on this thread).</summary>
    Private Sub OnDialog(handler As Action(Of Form))
        ' A modal dialog runs its own message loop on this thread, so the timer keeps ticking
        ' while the click that opened the dialog is blocked. Each tick looks for a modal form
        ' other than the view and stops before calling the handler, so the handler runs once.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot _View AndAlso f.Modal)
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   handler(dialog)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>answers the next file dialog with the given file name</summary>
    Private Sub SaveAs(fileName As String)
        OnDialog(Sub(dialog)
                     ' The editable combo box of the file dialog takes the name; "&" is removed
                     ' because the button text may carry a mnemonic.
                     Descendants(Of ComboBox)(dialog).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                     Descendants(Of Button)(dialog).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                 End Sub)
    End Sub

    Private ReadOnly Property Tree As TreeView
        Get
            Return Member(Of TreeView)(_View, "TreeView")
        End Get
    End Property

    Private ReadOnly Property Points As List(Of DataPoint)
        Get
            ' Single fails unless the chart holds exactly one series.
            Return Member(Of Chart)(_View, "Chart").Series.Single().Points.ToList()
        End Get
    End Property

    Private Function GroupFile(name As String) As String
        ' Group files sit under the data folder that TrendFixture set as BX_DATA_PATH, one .bdetrd
        ' file per group.
        Return Path.Combine(_Fixture.Folder, "data", "Report Templates", "BDE Trend", name & ".bdetrd")
    End Function

    ''' <summary>adds a new group of the given name through the Add Group button and its name dialog</summary>
    Private Sub AddGroup(name As String)
        ' Registered before the click, because the click blocks until the name dialog closes.
        OnDialog(Sub(dialog)
                     Descendants(Of TextBox)(dialog).Single().Text = name
                     dialog.AcceptButton.PerformClick()
                 End Sub)
        Click("RibbonButtonAddGroup")
    End Sub

    ''' <summary>a saved group of the temperature of step 1 of recipe 7, shown and selected in the window</summary>
    Private Sub ShowGroup(name As String)
        Dim group As New BDETrendGroupFile With {.Name = name}
        ' Matches the fixture: parameter ID 100, recipe 7, step 1, area 1.
        group.TrendItems.Add(New BDETrendParameterItem With {.ParameterID = 100, .ProgramNo = 7, .StepNo = 1, .BatchAreaNo = 1})
        group.Save()
        ' Show loads the group file just written, so the node can be selected by its name.
        _View.Show()
        Application.DoEvents()
        Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = name)
    End Sub
#End Region

    <Fact>
    Public Sub GroupWithAParameterIsAddedSavedReloadedAndRemoved()
        _View.Show()
        Application.DoEvents()
        AddGroup("Mash")
        Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Mash")

        OnDialog(Sub(dialog)
                     Dim parameters = Descendants(Of TreeView)(dialog).Single()
                     ' The first branch five levels down; with only one configuration it leads to
                     ' the one parameter, named later as area, recipe, class, phase and parameter.
                     parameters.SelectedNode = parameters.Nodes(0).Nodes(0).Nodes(0).Nodes(0).Nodes(0)
                     Descendants(Of Button)(dialog).Single(Function(b) b.Text = "OK").PerformClick()
                 End Sub)
        Click("RibbonButtonAddValue")
        Click("RibbonButtonSave")
        Assert.True(File.Exists(GroupFile("Mash")))

        ' Load reads the groups back from their files, so the value node below comes from what
        ' Save wrote.
        Click("RibbonButtonLoad")
        Dim group = Tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Mash")
        Assert.Equal("Brewhouse: Lager: Mash tun: Heat: Temperature", group.Nodes.Cast(Of TreeNode)().Single().Text)

        Tree.SelectedNode = group.Nodes(0)
        Click("RibbonButtonRemoveValue")
        Assert.Empty(Tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Mash").Nodes)
        Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Mash")
        Click("RibbonButtonRemoveGroup")
        Click("RibbonButtonSave")
        ' Save after removing the group deletes its file.
        Assert.False(File.Exists(GroupFile("Mash")))
    End Sub

    <Fact>
    Public Sub SavingLoadedGroupsKeepsTheirFilesAlsoWhenANameChangesOnlyInCase()
        ShowGroup("Keep")
        Click("RibbonButtonSave")
        Assert.True(File.Exists(GroupFile("Keep")))

        ' Renames in letter case only. On a case-insensitive file system both names refer to the
        ' same file, so exactly one match has to be left after Save.
        CType(Tree.SelectedNode.Tag, BDETrendGroupFile).Name = "KEEP"
        Click("RibbonButtonSave")
        Assert.Single(Directory.GetFiles(Path.GetDirectoryName(GroupFile("Keep"))), Function(f) Path.GetFileName(f).ToUpperInvariant() = "KEEP.BDETRD")
    End Sub

    <Fact>
    Public Sub SaveKeepsTheFileOfAGroupShownAgainAfterItsRemoval()
        ShowGroup("Back")
        Click("RibbonButtonRemoveGroup")
        ' The removal was not saved yet, so Load brings the group back from its file, and Save
        ' must not then delete it.
        Click("RibbonButtonLoad")
        Click("RibbonButtonSave")
        Assert.True(File.Exists(GroupFile("Back")))

        Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Back")
        Click("RibbonButtonRemoveGroup")
        Click("RibbonButtonSave")
        AddGroup("Back")
        Click("RibbonButtonSave")
        Assert.True(File.Exists(GroupFile("Back")))

        ' removed and added again under its name before one Save
        Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Back")
        Click("RibbonButtonRemoveGroup")
        ' Removed and added under the same name before one Save: the file must still exist after
        ' that Save.
        AddGroup("Back")
        Click("RibbonButtonSave")
        Assert.True(File.Exists(GroupFile("Back")))
    End Sub

    <Fact>
    Public Sub SaveAfterRemovingAGroupNeverSavedRaisesNoError()
        _View.Show()
        Application.DoEvents()
        AddGroup("Draft")
        Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Draft")
        Click("RibbonButtonRemoveGroup")
        ' what the Save button runs, called here so that an error is thrown and not shown in a dialog
        _View.GetType().GetMethod("SaveTrendConfigs", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(_View, Nothing)
        Assert.False(File.Exists(GroupFile("Draft")))
    End Sub

    <Fact>
    Public Sub RecordedValuesAreChartedByTimeOrBatchAndFiltered()
        ShowGroup("Chart")
        Click("RibbonButtonLoadData")
        ' Points come in recording order (three, two and one days ago), so the Y values, rounded
        ' to one decimal, equal 64.5, 66 and 65.2.
        Assert.Equal(_Fixture.Values, Points.Select(Function(p) Math.Round(p.YValues(0), 1)))
        ' Three decimals of an OA date is 0.001 day, about 86 s of tolerance around 09:00 three
        ' days ago.
        Assert.Equal(Date.Now.Date.AddDays(-3).AddHours(9).ToOADate(), Points(0).XValue, 3)

        Click("RibbonButtonBatchNo")
        Click("RibbonButtonShowLabels")
        ' In batch-number mode the X values are the charge numbers 4711 to 4713.
        Assert.Equal({4711.0, 4712.0, 4713.0}, Points.Select(Function(p) p.XValue))
        Assert.Equal("Batch: 4711", Points(0).Label)

        OnDialog(Sub(dialog)
                     ' Start batch 4712 filters out 4711, leaving 4712 and 4713.
                     Member(Of NumericUpDown)(dialog, "NumericUpDownStartBatch").Value = 4712
                     Member(Of Button)(dialog, "ButtonOK").PerformClick()
                 End Sub)
        Click("RibbonButtonTimeSpan")
        Assert.Equal({4712.0, 4713.0}, Points.Select(Function(p) p.XValue))
    End Sub

    <Fact>
    Public Sub SwitchingTheXAxisWhileTheDatabaseIsUnreachableShowsTheErrorAndTheNewMode()
        ShowGroup("Unreachable")
        ' the settings are read once per process, so the connection is changed there: to a loopback port no one listens on
        Dim settings = SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance
        Dim reachable = settings.BatchConfigConnection
        ' The port comes from a listener that was started and stopped, so nothing is expected to
        ' listen on it; a one-second connect timeout keeps the failure short.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        probe.Stop()
        Dim shown As Form = Nothing
        ' Captures and closes whatever dialog the failure opens, so the click returns.
        OnDialog(Sub(dialog)
                     shown = dialog
                     dialog.Close()
                 End Sub)
        Try
            settings.BatchConfigConnection = New Data.SqlClient.SqlConnectionStringBuilder(reachable) With {.DataSource = "127.0.0.1," & CType(probe.LocalEndpoint, Net.IPEndPoint).Port, .ConnectTimeout = 1}.ConnectionString
            Click("RibbonButtonBatchNo")
        Finally
            ' Restored in Finally, so later tests in the class reach the database again.
            settings.BatchConfigConnection = reachable
        End Try
        Assert.IsType(Of SeldaRio.Forms.ExceptionDialog)(shown)
        ' Even though loading failed, the batch-number mode is checked, the time mode is not, and
        ' the X-axis button shows the batch-number text.
        Assert.True(Member(Of RibbonButton)(_View, "RibbonButtonBatchNo").Checked)
        Assert.False(Member(Of RibbonButton)(_View, "RibbonButtonTime").Checked)
        Assert.Equal(Member(Of RibbonButton)(_View, "RibbonButtonBatchNo").Text, Member(Of RibbonButton)(_View, "RibbonButtonXAxis").Text)
    End Sub

    <Fact>
    Public Sub ExportsHoldTheRecordedValues()
        ShowGroup("Export")
        Dim csv = Path.Combine(_Fixture.Folder, "data", "trend.csv")
        ' Registered first, because the export click opens the save dialog modally.
        SaveAs(csv)
        Click("RibbonButtonExportCSV")
        Dim lines = File.ReadAllLines(csv)
        ' One header line plus one line per recorded batch.
        Assert.Equal(4, lines.Length)
        Assert.Contains("4711", lines(1))
        ' Values are written with the current culture's decimal separator, for example "64,5"
        ' where the comma is used.
        Assert.Contains("64" & Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & "5", lines(1))

        Dim xlsx = Path.Combine(_Fixture.Folder, "data", "trend.xlsx")
        SaveAs(xlsx)
        Click("RibbonButtonExportExcel")
        Using package As New ExcelPackage(New FileInfo(xlsx))
            Dim sheet = package.Workbook.Worksheets.Single()
            ' Column 8 holds the batch number and column 10 the value, both compared as text in
            ' rows 2 to 4.
            Assert.Equal("BatchNo", sheet.Cells(1, 8).Value)
            Assert.Equal({"4711", "4712", "4713"}, Enumerable.Range(2, 3).Select(Function(r) CStr(sheet.Cells(r, 8).Value)))
            Assert.Equal(_Fixture.Values.Select(Function(v) v.ToString()), Enumerable.Range(2, 3).Select(Function(r) CStr(sheet.Cells(r, 10).Value)))
        End Using

        Dim jpg = Path.Combine(_Fixture.Folder, "data", "trend.jpg")
        SaveAs(jpg)
        Click("RibbonButtonExportJpg")
        Using image = System.Drawing.Image.FromFile(jpg)
            ' The chart image is expected at 800 by 600 pixels.
            Assert.Equal(New System.Drawing.Size(800, 600), image.Size)
        End Using
    End Sub

    <Fact>
    Public Sub AboutOpensAndCloseEndsTheWindow()
        _View.Show()
        Application.DoEvents()
        Dim about As Form = Nothing
        OnDialog(Sub(dialog)
                     about = dialog
                     dialog.Close()
                 End Sub)
        ' The about dialog is captured and closed so the click returns.
        Click("RibbonOrbOptionButtonInfo")
        Assert.IsType(Of SeldaRio.Forms.AboutDialog)(about)

        Click("RibbonOrbMenuItemClose")
        ' The Close menu item leaves the window no longer visible.
        Assert.False(_View.Visible)
    End Sub
End Class
