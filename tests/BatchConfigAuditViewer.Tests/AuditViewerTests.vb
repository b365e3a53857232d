Imports System.Reflection
Imports System.Threading
Imports BatchConfig_AuditViewer

''' <summary>
''' The jobs of the audit viewer against BatchConfig in the SQL Server stand-in: installing the auditing, a change
''' made through plain SQL in the audit tree, the export of a point in time, uninstalling.
''' </summary>
Public Class AuditViewerTests
    Implements IClassFixture(Of AuditFixture)

    ''' <summary>
    ''' xUnit builds one AuditFixture for the whole class and passes it to every test, so rows,
    ''' triggers and audit entries left by one test are still there for the next; each test has to
    ''' tolerate that.
    ''' </summary>
    Private ReadOnly _Db As AuditFixture

    Public Sub New(fixture As AuditFixture)
        _Db = fixture
    End Sub

    ''' <summary>a field or property of the program, also a Friend one</summary>
    Private Shared Function Member(Of T)(target As Object, name As String) As T
        Const flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim type = target.GetType()
        ' Walks from the runtime type up through its base types with DeclaredOnly, because
        ' GetField and GetProperty do not return a private member that a base class declares; at
        ' each level a field wins over a property of the same name.
        While type IsNot Nothing
            Dim field = type.GetField(name, flags Or BindingFlags.DeclaredOnly)
            If field IsNot Nothing Then Return CType(field.GetValue(target), T)
            Dim prop = type.GetProperty(name, flags Or BindingFlags.DeclaredOnly)
            If prop IsNot Nothing Then Return CType(prop.GetValue(target), T)
            type = type.BaseType
        End While
        ' Reached only after Object's base (Nothing) is passed without a match.
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    ''' <summary>
    ''' Installs only when the triggers are absent, so tests run in any order, including after
    ''' UninstallRemovesTheAuditing has removed them.
    ''' </summary>
    Private Shared Sub EnsureInstalled()
        If Not InstallAuditing.IsInstalled(Audit.DefaultSql) Then InstallAuditing.Install(Audit.DefaultSql)
    End Sub

    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Lazy depth-first pre-order: each node comes before its children, and the recursion
        ' covers every level.
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub AuditingInstalls()
        ' Removes any auditing another test installed, so Install is checked against a database
        ' without it.
        If InstallAuditing.IsInstalled(Audit.DefaultSql) Then InstallAuditing.UnInstallAuditing(Audit.DefaultSql)
        InstallAuditing.Install(Audit.DefaultSql)
        Assert.True(InstallAuditing.IsInstalled(Audit.DefaultSql))
        Assert.Equal(3, Audit.Instance.AuditSettings.Count())
        _Db.Execute("INSERT INTO BC_ENG_UNITS (TEXT_0, TEXT_1, TEXT_2) VALUES ('l', 'l', 'l')")
        ' BC_ENG_UNITS is keyed by its text, so the 'l' row inserted above has to show up as
        ' exactly one insert header ('i') with PrimaryKey 'l'.
        Assert.Equal(1, Convert.ToInt32(_Db.Execute("SELECT COUNT(*) FROM AuditHeader WHERE TableName = '[dbo].[BC_ENG_UNITS]' AND Operation = 'i' AND PrimaryKey = 'l'")))
    End Sub

    <Fact>
    Public Sub ChangeThroughSqlAppearsInTreeWithHistoricName()
        EnsureInstalled()
        _Db.Execute("UPDATE BC_PHASES SET TEXT_0 = 'Filling' WHERE ID = 1")
        ' Puts about two seconds between the phase rename and the area rename, so the area text at
        ' the time of the phase change ("Production") differs from the later one ("Plant").
        Thread.Sleep(2100)
        _Db.Execute("UPDATE BC_AREAS SET TEXT_0 = 'Plant' WHERE NO = 1")
        ' a recipe for a recipe text that exists already, so no recipe text insert comes with it
        _Db.Execute("INSERT INTO BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO) VALUES (1, 1, 1)")

        Using main As New Main()
            main.ShowBatchTreeview = False
            main.Show()
            ' Reflection reaches the tree through Main's AuditTreeView, and both members may be
            ' non-public.
            Dim tree = Member(Of TreeView)(Member(Of AuditTreeView)(main, "AuditTreeView"), "TreeView")
            Dim deadline = Now.AddSeconds(30)
            Do
                Application.DoEvents()
                Thread.Sleep(50)
            Loop Until AuditViewModelBase.IsAllHistoricDataLoaded AndAlso Now > deadline.AddSeconds(-29) OrElse Now > deadline
            ' Processes updates posted just before the flag was set.
            Application.DoEvents()
            ' Single fails if the tree holds no BC_PHASES header or more than one.
            Dim node = AllNodes(tree.Nodes).OfType(Of AuditTreeNode)().Single(Function(n) n.AuditVM.AuditHeader.TableName = "[dbo].[BC_PHASES]")
            ' the area is named as it was when the phase changed
            Assert.Equal("Production - Tank - Filling", node.Text)
            ' The TEXT_0 change is listed as language 1, with the old and the new value.
            Assert.Contains(node.Nodes.Cast(Of TreeNode)(), Function(n) n.Text = "Text (language 1): Dosing -> Filling")
            Assert.Contains(AllNodes(tree.Nodes).OfType(Of AuditTreeNode)(), Function(n) n.AuditVM.AuditHeader.TableName = "[dbo].[BC_RECIPES]")
        End Using
    End Sub

    <Fact>
    Public Sub ExportHoldsTheValueOfThePointInTime()
        EnsureInstalled()
        Dim pointInTime = Now.AddMilliseconds(-Now.Millisecond)
        Thread.Sleep(1100)
        _Db.Execute("UPDATE BC_PARAMS SET TEXT_0 = 'Quantity', VAL = 7.5 WHERE ID = 1")
        Dim file = Path.Combine(_Db.Folder, "export.xml")

        Using dialog As New ExportDataDialog()
            dialog.Show()
            ' The dialog's controls are set through reflection; the file is read right after the
            ' click, so the export has to be finished when PerformClick returns.
            Member(Of DateTimePicker)(dialog, "DateTimePickerPointInTime").Value = pointInTime
            Member(Of TextBox)(dialog, "TextBoxFile").Text = file
            Member(Of Button)(dialog, "ButtonExport").PerformClick()
        End Using

        Dim exported As New DataSet()
        exported.ReadXml(file)
        Dim param = exported.Tables("BC_PARAMS").Rows(0)
        ' The export must show the values from before the update ("Amount", 5.0), not "Quantity"
        ' and 7.5.
        Assert.Equal("Amount", param("TEXT_0"))
        ' VAL comes back from the XML as text, so it is parsed with the invariant culture.
        Assert.Equal(5.0, Convert.ToDouble(param("VAL"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("Tank", exported.Tables("BC_CLASSES").Rows(0)("TEXT_0"))
    End Sub

    <Fact>
    Public Sub UnitModuleChangeNamesTheUnitOfItsPlc()
        EnsureInstalled()
        ' unit 2 of PLC 1, so that PLC and unit number differ
        _Db.Execute("INSERT INTO BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, TYPE, BC_CLASS_NO) VALUES (1, 2, 'T2', 'Tank 2', 'Tank 2', 'Tank 2', '', 0, 1)")
        _Db.Execute("INSERT INTO BC_UNIT_CM (UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE) VALUES (1, 2, 1, 5, 'ACT')")
        ' Builds the view model of the first BC_UNIT_CM audit header.
        Dim vm = AuditViewModelFactory.GetAuditTreeNode(Audit.Instance.AuditHeaders.First(Function(h) h.TableName = "[dbo].[BC_UNIT_CM]"))
        Dim deadline = Now.AddSeconds(30)
        ' The name fills in asynchronously; polls until it holds the arrow or 30 s pass.
        While Not vm.Name.Contains("->") AndAlso Now < deadline
            Thread.Sleep(50)
        End While
        ' Code and text of unit 2 ("T2: Tank 2", not unit 1's "T1"), then the PLC number, module
        ' type and module number.
        Assert.Equal("T2: Tank 2 -> PLC1.ACT.5", vm.Name)
    End Sub

    <Fact>
    Public Sub BatchTreeMarksItsBranchesOnceAfterEachRefresh()
        EnsureInstalled()
        _Db.Execute("INSERT INTO BC_UNIT_CM (UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE) VALUES (1, 1, 1, 6, 'ACT')")
        ' PrimaryKey4 = "6" picks the header of the row inserted here (module 6).
        Dim header = Audit.Instance.AuditHeaders.First(Function(h) h.TableName = "[dbo].[BC_UNIT_CM]" AndAlso h.PrimaryKey4 = "6")
        ' The view sits on a shown form so it has a handle, which BeginInvoke needs.
        Using form As New Form(), view As New AuditBatchTreeView() With {.AuditTreeviewImageList = New ImageList()}
            form.Controls.Add(view)
            form.Show()
            ' Two rounds, so that marks piling up across refreshes would show as a second
            ' parenthesised part in the final text.
            For round = 1 To 2
                ' as on Refresh: the audit is applied while its historic data still loads (held on the connection's lock)
                view.RefreshTreeViewWithoutAuditData()
                Dim done = False
                ' BeginInvoke sets done on the UI thread, where the wait loop's DoEvents runs it.
                Dim marked As EventHandler = Sub(s, e) view.BeginInvoke(Sub() done = True)
                Monitor.Enter(Audit.HistoricalDataSql)
                Try
                    Dim vm = AuditViewModelFactory.GetAuditTreeNode(header)
                    ' While this thread holds the lock, loading is stuck waiting for it, so the
                    ' view models are assigned while loading is in progress.
                    While Not vm.IsAnyTreeNodeLoading
                        Thread.Sleep(20)
                    End While
                    view.AuditViewModels = {vm}
                    ' Subscribing before the lock is released means AllTreeNodesLoaded cannot fire
                    ' unseen.
                    AddHandler AuditViewModelBase.AllTreeNodesLoaded, marked
                Finally
                    Monitor.Exit(Audit.HistoricalDataSql)
                End Try
                Dim deadline = Now.AddSeconds(30)
                While Not done AndAlso Now < deadline
                    Application.DoEvents()
                    Thread.Sleep(20)
                End While
                ' The event is shared, so the round's handler is removed before the next round
                ' adds its own.
                RemoveHandler AuditViewModelBase.AllTreeNodesLoaded, marked
            Next
            ' the unit's branch carries one "(date - count Audits)"
            Assert.Matches("^[^(]+\([^()]+\)$", Member(Of TreeView)(view, "BatchConfigTreeView").Nodes(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub UninstallRemovesTheAuditing()
        EnsureInstalled()
        InstallAuditing.UnInstallAuditing(Audit.DefaultSql)
        Assert.False(InstallAuditing.IsInstalled(Audit.DefaultSql))
        ' no trigger is left that would write to the removed audit tables
        _Db.Execute("UPDATE BC_PLCS SET TEXT_1 = 'PLC one' WHERE NO = 1")
        ' OBJECT_ID yields NULL, which comes back as DBNull, once the recovery table of BC_PLCS is
        ' gone.
        Assert.Equal(DBNull.Value, _Db.Execute("SELECT OBJECT_ID(N'dbo.BC_PLCS_TableRecovery')"))
    End Sub
End Class
