Imports System.Drawing
Imports System.IO
Imports System.Threading
Imports BatchXpert_CM_Online_Data

''' <summary>
''' The window and the command line on the plant of PlantFixture.
''' </summary>
Public Class CMOnlineDataTests
    Implements IClassFixture(Of PlantFixture)

    Private ReadOnly _Plant As PlantFixture

    Public Sub New(plant As PlantFixture)
        _Plant = plant
    End Sub

    ''' <summary>
    ''' Depth-first search: each child is checked, then its own children, before the next sibling,
    ''' so the first match in that order is returned; Nothing when no control of type T exists below
    ''' parent.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim inner As T = Find(Of T)(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Polls the condition every 100 ms and fails the test after 30 s; shown, when given, adds the
    ''' current state to the failure message, and when omitted the message ends with an empty
    ''' string.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean), Optional shown As Func(Of String) = Nothing)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not condition()
            Assert.True(watch.Elapsed < TimeSpan.FromSeconds(30), "timed out " & shown?.Invoke())
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>Main on its own thread, once it is shown (its Load, which selects the node All, has ended) with the tree.</summary>
    Private Shared Function Open(ByRef ui As Thread) As Main
        Dim window As Main = Nothing
        Dim shown As Boolean = False
        ' The window runs its own message loop on a separate thread so the test thread can block
        ' and poll; every later access to its controls therefore goes through Invoke.
        ui = New Thread(Sub()
                            window = New Main()
                            AddHandler window.Shown, Sub() shown = True
                            Application.Run(window)
                        End Sub)
        ' Windows Forms needs a single-threaded apartment for the thread that owns the window.
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        WaitFor(Function() shown)
        ' Three root nodes (All, PLC 1, PLC 2 in this plant) mean the tree has been filled; the
        ' count is read on the UI thread.
        WaitFor(Function() CInt(window.Invoke(Function() Find(Of TreeView)(window).Nodes.Count)) = 3)
        Return window
    End Function

    ''' <summary>A connection of the test's own to PLC 1, the plant's PLC stand-in.</summary>
    Private Function ConnectPlc() As SeldaRio.PLC.S7.S7Connection
        Dim plc As New SeldaRio.PLC.S7.S7Connection()
        plc.Settings.TCPSettings.Address = CStr(_Plant.Sql.Query("BatchConfig", "SELECT PLC_ADDRESS FROM BC_PLCS WHERE NO = 1").Single()(0))
        ' Slot 2, as in the PLC's connection parameters Slot=2.
        plc.Settings.CpuSlot = 2
        plc.Connect()
        Return plc
    End Function

    Private Shared Sub Close(window As Main, ui As Thread)
        ' Closing the main form ends Application.Run, which lets the UI thread finish; the join
        ' waits at most 20 s for that.
        window.Invoke(Sub() window.Close())
        Assert.True(ui.Join(TimeSpan.FromSeconds(20)), "the window did not close")
    End Sub

    <Fact>
    Public Sub WindowListsTheModulesAndReadsThemOnline()
        Dim ui As Thread = Nothing
        Dim window As Main = Open(ui)
        Dim tree As TreeView = CType(window.Invoke(Function() Find(Of TreeView)(window)), TreeView)
        Dim list As CMListView = CType(window.Invoke(Function() Find(Of CMListView)(window)), CMListView)
        Dim view As ListView = CType(window.Invoke(Function() Find(Of ListView)(list)), ListView)
        ' Each row becomes "text, fifth subitem, back colour name" joined by spaces, read on the
        ' UI thread each time it is called so WaitFor sees fresh values.
        Dim rows As Func(Of String()) = Function() CType(window.Invoke(Function() view.Items.Cast(Of CMListViewItemBase)().Select(
            Function(i) i.Text & " " & i.SubItems(4).Text & " " & i.BackColor.Name).ToArray()), String())

        Assert.Equal({"All", "PLC 1", "PLC 2"}, CType(window.Invoke(Function() tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()), String()))
        ' Before any refresh the list holds the modules of both PLCs, M201 being the one on PLC 2;
        ' only the first word of each row is compared.
        Assert.Equal({"M101", "M102", "T101", "P1", "R1", "M201"}, rows().Select(Function(r) r.Split(" "c)(0)))

        ' Read online the modules of PLC 1: the Refresh button of the ribbon's first panel.
        window.Invoke(Sub()
                          ' Selecting PLC 1 narrows the list to its five modules, so M201 is
                          ' absent from the rows expected after the refresh.
                          tree.SelectedNode = tree.Nodes(1)
                          Find(Of Ribbon)(window).Tabs(0).Panels(0).Items(0).PerformClick()
                      End Sub)
        ' M101 runs (On) and has switched more often than its maintenance limit (cyan); M102 is simulated (yellow).
        WaitFor(Function() rows().SequenceEqual({"M101 On Cyan", "M102 Moving Yellow", "T101 21.5 Window", "P1  Window", "R1 2: Filling White"}), Function() String.Join("|", rows()))

        ' Find: the next row whose text starts with "T1".
        window.Invoke(Sub() list.FindNext("T1"))
        ' FindNext moves the selection to the next row whose text starts with the given prefix;
        ' T101 is the first such row.
        Assert.Equal("T101", CStr(window.Invoke(Function() list.SelectedItems.Single().Text)))
        ' From the last row there is nothing further: the selection stays.
        Try
            window.Invoke(Sub() list.FindNext("R1"))
            ' The first call selects R1, the last row; this second call finds no later match, so
            ' R1 must still be selected.
            window.Invoke(Sub() list.FindNext("R1"))
            Assert.Equal("R1", CStr(window.Invoke(Function() list.SelectedItems.Single().Text)))
        Finally
            ' The window is closed whether or not the assertions in the Try block pass.
            Close(window, ui)
        End Try
    End Sub

    <Fact>
    Public Sub AUnitWithAnOperatorMessageIsShownBlue()
        ' Unit R1 has an operator message (DB26.DBX19.2).
        Dim plc As SeldaRio.PLC.S7.S7Connection = ConnectPlc()
        ' Writing the whole byte 19 as 4 sets only bit 2 (2^2 = 4), which is DBX19.2; the other
        ' bits of the byte are written as 0.
        Dim message As New SeldaRio.PLC.S7.S7Value("OpMsg", "DB26.DBB19") With {.Value = 4}
        plc.WriteValue(message)
        Dim ui As Thread = Nothing
        Dim window As Main = Nothing
        Try
            window = Open(ui)
            Dim tree As TreeView = CType(window.Invoke(Function() Find(Of TreeView)(window)), TreeView)
            Dim view As ListView = CType(window.Invoke(Function() Find(Of ListView)(Find(Of CMListView)(window))), ListView)
            ' Unlike the first test this reads the third column, the one the expected "Op.
            ' Message" text is in.
            Dim rows As Func(Of String()) = Function() CType(window.Invoke(Function() view.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(2).Text & " " & i.BackColor.Name).ToArray()), String())
            window.Invoke(Sub()
                              tree.SelectedNode = tree.Nodes(1)
                              Find(Of Ribbon)(window).Tabs(0).Panels(0).Items(0).PerformClick()
                          End Sub)
            ' R1 is the fifth row of PLC 1's list, hence index 4.
            WaitFor(Function() rows()(4) = "R1 Op. Message Blue", Function() String.Join("|", rows()))
        Finally
            message.Value = 0
            plc.WriteValue(message)
            plc.Disconnect()
            If window IsNot Nothing Then Close(window, ui)
        End Try
    End Sub

    <Fact>
    Public Sub DownloadWritesTheValuesReadBackToThePlc()
        Dim ui As Thread = Nothing
        Dim window As Main = Open(ui)
        Dim tree As TreeView = CType(window.Invoke(Function() Find(Of TreeView)(window)), TreeView)
        Dim list As CMListView = CType(window.Invoke(Function() Find(Of CMListView)(window)), CMListView)
        window.Invoke(Sub()
                          tree.SelectedNode = tree.Nodes(1)
                          Find(Of Ribbon)(window).Tabs(0).Panels(0).Items(0).PerformClick()
                      End Sub)
        ' Waits until every module of the selected list has been read from the PLC at least once,
        ' so the download has values to write back.
        WaitFor(Function() CBool(window.Invoke(Function() list.SelectedCMList.All(Function(i) i.PlcTagData.LastOnlineUpdate > DateTime.MinValue))))

        ' Meanwhile the PLC lost actuator 1's switch count (DB16.DInt24); the download writes back the 1500 read.
        Dim plc As SeldaRio.PLC.S7.S7Connection = ConnectPlc()
        Dim count As New SeldaRio.PLC.S7.S7Value("SwCntVal", "DB16.DInt24") With {.Value = 0}
        plc.WriteValue(count)
        ' BeginInvoke rather than Invoke: the download opens a modal warning, and a blocking
        ' Invoke would not return until it closed.
        window.BeginInvoke(Sub()
                               list.SelectAllItems()
                               Find(Of Ribbon)(window).Tabs(2).Panels(0).Items(0).PerformClick()
                           End Sub)
        Dim warning As ModuleDownloadWarning = Nothing
        WaitFor(Function()
                    ' The modal loop keeps pumping messages, so Invoke still runs on the UI thread
                    ' while the warning is open.
                    warning = CType(window.Invoke(Function() Application.OpenForms.OfType(Of ModuleDownloadWarning)().FirstOrDefault()), ModuleDownloadWarning)
                    Return warning IsNot Nothing
                End Function)
        window.Invoke(Sub() warning.AcceptButton.PerformClick())
        ' The warning counts as done once it is disposed or hidden; only then is the PLC value
        ' read back.
        WaitFor(Function() CBool(window.Invoke(Function() warning.IsDisposed OrElse Not warning.Visible)))
        plc.LoadValue(count)
        plc.Disconnect()
        ' The 1500 read before the PLC's count was set to 0 must be back in DB16.DInt24.
        Assert.Equal(1500, CInt(count.Value))
        Close(window, ui)
    End Sub

    <Fact>
    Public Sub PrintPreviewShowsTheList()
        Dim ui As Thread = Nothing
        Dim window As Main = Open(ui)
        ' Preview, the first button of the Print panel on the Export tab; the dialog is modal.
        window.BeginInvoke(Sub() Find(Of Ribbon)(window).Tabs(1).Panels(2).Items(0).PerformClick())
        Dim preview As SeldaRio.Forms.Printing.AdvancedPrintPreviewDialog = Nothing
        WaitFor(Function()
                    preview = CType(window.Invoke(Function() Application.OpenForms.OfType(Of SeldaRio.Forms.Printing.AdvancedPrintPreviewDialog)().FirstOrDefault()), SeldaRio.Forms.Printing.AdvancedPrintPreviewDialog)
                    Return preview IsNot Nothing
                End Function)
        ' The preview holds the document the list prints, identified by its name.
        Assert.Equal("Tag values", CStr(window.Invoke(Function() preview.Document.DocumentName)))
        ' the dialog's result ends its modal loop also where the loop has not yet begun; the window's Close is lost
        ' while the loop runs
        window.Invoke(Sub() preview.DialogResult = DialogResult.Cancel)
        ' Only after the modal loop has ended can the window close through Close.
        WaitFor(Function() Not CBool(window.Invoke(Function() preview.Visible)))
        Close(window, ui)
    End Sub

    <Fact>
    Public Sub PrintSendsTheListToThePrinter()
        ' the printer stand-in (CUPS' PDF printer) writes each job into the folder PDF of the user's home
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Files already in the folder are counted so that only a new job makes the wait below
        ' succeed.
        Dim before As Integer = If(Directory.Exists(folder), Directory.GetFiles(folder).Length, 0)
        Dim ui As Thread = Nothing
        Dim window As Main = Open(ui)
        ' Print, the second button of the Print panel on the Export tab; its print dialog is modal.
        window.BeginInvoke(Sub() Find(Of Ribbon)(window).Tabs(1).Panels(2).Items(1).PerformClick())
        Dim dialog As Form = Nothing
        WaitFor(Function()
                    ' The print dialog is found as the first open form that is not the main
                    ' window.
                    dialog = CType(window.Invoke(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot window)), Form)
                    Return dialog IsNot Nothing
                End Function)
        window.Invoke(Sub() dialog.AcceptButton.PerformClick())
        WaitFor(Function() Directory.Exists(folder) AndAlso Directory.GetFiles(folder).Length > before)
        Close(window, ui)
    End Sub

    <Fact>
    Public Sub CommandLineUploadsAndExportsToTheTableAndTheFiles()
        ' A value from an earlier upload: the export updates it.
        _Plant.Sql.Query("BatchConfig", "INSERT INTO BC_CM_TAG_VALUES (CM_TYPE, CM_NO, CM_PLC_NO, TAG_NAME, TAG_VALUE, TAG_DATE) VALUES ('BxAct', 1, 1, 'SwCntVal', '900', 'yesterday')")
        Dim csv As String = Path.Combine(_Plant.Folder, "values.csv")
        Dim xml As String = Path.Combine(_Plant.Folder, "values.xml")
        Dim xlsx As String = Path.Combine(_Plant.Folder, "values.xlsx")
        ' Each argument is quoted by Run, so paths with spaces reach the program intact.
        Dim result = _Plant.Run("/Upload", "/PLC=1", "/act=1", "/polygon", "/csv=" & csv, "/xml=" & xml, "/xlsx=" & xlsx, "/sql=" & _Plant.Sql.ConnectionString("BatchConfig"))
        ' On a non-zero exit code the program's console output becomes the failure message.
        Assert.True(result.Item1 = 0, result.Item2)

        Dim expected As String() = {"BxAct 1 1 SwCntVal 1500", "BxAct 1 1 RunTimeVal 36000", "BxPolygon 1 1 X2 10", "BxPolygon 1 1 Y2 20"}
        Dim table As String() = _Plant.Sql.Query("BatchConfig", "SELECT CM_TYPE, CM_NO, CM_PLC_NO, TAG_NAME, TAG_VALUE FROM BC_CM_TAG_VALUES").Select(Function(r) String.Join(" ", r)).ToArray()
        ' 26 rows after the upload, which also contains the row inserted above with 900; that
        ' row's key must now carry 1500, as the expected set below demands.
        Assert.Equal(26, table.Length)
        ' Assert.Subset(superset, subset): every expected row must be in the table; further rows
        ' are allowed.
        Assert.Subset(New HashSet(Of String)(table), New HashSet(Of String)(expected))

        Dim ds As New DataSet
        ds.ReadXml(xml)
        ' Only the first five columns of each row are joined, matching the table query's column
        ' order.
        Assert.Subset(New HashSet(Of String)(ds.Tables("BC_CM_TAG_VALUES").Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray.Take(5)))), New HashSet(Of String)(expected))

        Dim csvText As String = File.ReadAllText(csv)
        For Each row As String In expected
            ' Quotes are removed and commas turned into semicolons, so each expected row, with its
            ' spaces turned into semicolons, matches the file whichever of the two separators it
            ' uses.
            Assert.Contains(row.Replace(" ", ";"), csvText.Replace("""", "").Replace(",", ";"))
        Next

        Using package As New OfficeOpenXml.ExcelPackage(New FileInfo(xlsx))
            Dim sheet = package.Workbook.Worksheets("Tag Values")
            ' Row 1 holds the headers; Range(2, End.Row - 1) yields rows 2 to End.Row, e.g.
            ' End.Row 27 gives rows 2 to 27, and columns 1 to 5 of each are joined by their
            ' displayed text.
            Dim cells As New HashSet(Of String)(Enumerable.Range(2, sheet.Dimension.End.Row - 1).Select(
                Function(r) String.Join(" ", Enumerable.Range(1, 5).Select(Function(c) sheet.Cells(r, c).Text))))
            Assert.Subset(cells, New HashSet(Of String)(expected))
        End Using
    End Sub

    <Fact>
    Public Sub CommandLineReportsAPlcThatDoesNotAnswer()
        Dim csv As String = Path.Combine(_Plant.Folder, "plc2.csv")
        Dim result = _Plant.Run("/Upload", "/PLC=2", "/all", "/csv=" & csv)
        Assert.Contains("Could not upload Modules of PLC", result.Item2)
        ' The failed PLC is reported in the output, yet the run still ends with exit code 0.
        Assert.Equal(0, result.Item1)
    End Sub

    <Fact>
    Public Sub CommandLineUploadsValuesModulesXAndFrequencyConverters()
        ' one of each on PLC 2, which does not answer: a type that is read reports the failed upload
        Dim tables As String() = {"BC_VALUES", "BC_MODULX", "BC_FC"}
        For Each table As String In tables
            ' One module per table on PLC 2, so each type switch below has something to read from
            ' the PLC that does not answer.
            _Plant.Sql.Query("BatchConfig", "INSERT INTO " & table & " (BC_PLC_NO, NO, CODE) VALUES (2, 1, 'X1')")
        Next
        Try
            For Each type As String In {"valx", "modX", "fc"}
                Assert.Contains("Could not upload Modules of PLC", _Plant.Run("/Upload", "/PLC=2", "/" & type, "/csv=" & Path.Combine(_Plant.Folder, type & ".csv")).Item2)
            Next
        Finally
            ' The rows are removed even if an assertion fails, so the other tests see these tables
            ' empty.
            For Each table As String In tables
                _Plant.Sql.Query("BatchConfig", "DELETE FROM " & table)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub CommandLineWithoutExportEndsWithMinusOne()
        ' An exit code of -1 is seen as 255 where the process status keeps only its low 8 bits.
        Assert.Equal(255, _Plant.Run("/Upload", "/all").Item1)
    End Sub
End Class
