Imports System.Drawing
Imports System.Reflection
Imports BatchXpert_Material_Management
Imports SeldaRio.BatchXpert.User.Login

''' <summary>
''' The main window on the fixture's Material database: the tree, new, delete, drag and drop and the edit rights,
''' clicked through the ribbon as a user would; dialogs are answered from the window's message loop.
''' </summary>
Public Class MaterialManagementTests
    Implements IClassFixture(Of MaterialFixture), IDisposable

    ''' <summary>
    ''' One class fixture serves every test in the class, so rows that one test adds, moves or saves
    ''' remain in the database for the tests that follow.
    ''' </summary>
    Private ReadOnly _Db As MaterialFixture
    Private _Main As Main
    ''' <summary>
    ''' Every Idle handler registered by Answer is kept here, so that Dispose can unhook any that
    ''' never fired and none of them runs in a later test.
    ''' </summary>
    Private ReadOnly _Answers As New List(Of EventHandler)

    Public Sub New(db As MaterialFixture)
        _Db = db
        ' Each test gets a window of its own on the shared database.
        _Main = Start()
    End Sub

    Private Shared Function Start() As Main
        Dim form As New Main()
        form.Show()
        ' Lets the shown window handle its pending messages, so the tree is filled before a test
        ' searches it.
        Application.DoEvents()
        Return form
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each handler In _Answers
            RemoveHandler Application.Idle, handler
        Next
        ' LoginManager.Instance is shared, so logging out keeps one test's login from carrying
        ' into the next test.
        LoginManager.Instance.DoLogout()
        _Main.Dispose()
    End Sub

    ''' <summary>a control or ribbon item that the window's designer declares</summary>
    Private Function Item(Of T)(name As String) As T
        ' The designer's WithEvents members are properties in Visual Basic, so the member is read
        ' with GetProperty rather than GetField; a wrong name makes GetProperty return Nothing and
        ' the call fails.
        Return CType(GetType(Main).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(_Main), T)
    End Function

    Private ReadOnly Property Tree As TreeView
        Get
            Return Item(Of TreeView)("TreeView")
        End Get
    End Property

    ''' <summary>the node with this text, expanding the tree on the way down</summary>
    Private Shared Function FindNode(nodes As TreeNodeCollection, text As String) As TreeNode
        ' Pre-order, depth-first: the first match wins, and each node passed is expanded before
        ' its children are searched, so the branches searched are left expanded.
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            node.Expand()
            Dim inner = FindNode(node.Nodes, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Sub SelectNode(text As String)
        Dim node = FindNode(Tree.Nodes, text)
        Assert.NotNull(node)
        Tree.SelectedNode = node
        ' Lets the selection's handlers run and bring up the node's view before the test
        ' continues.
        Application.DoEvents()
    End Sub

    ''' <summary>Runs the action on the first open form of type T when the message loop (also a modal one) idles.</summary>
    Private Sub Answer(Of T As Form)(action As Action(Of T))
        ' Declared before the lambda is assigned, so the lambda can refer to itself in order to
        ' unhook.
        Dim handler As EventHandler = Nothing
        handler = Sub(s, e)
                      Dim form = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                      ' Idle fires again and again, so the handler simply waits until the form
                      ' exists and is visible.
                      If form Is Nothing OrElse Not form.Visible Then Return
                      ' Unhooked before the action runs, since the action may start a modal loop
                      ' whose Idle would otherwise run it a second time.
                      RemoveHandler Application.Idle, handler
                      action(form)
                  End Sub
        AddHandler Application.Idle, handler
        _Answers.Add(handler)
    End Sub

    ''' <summary>Answers the New dialog that opens next with this English name and OK.</summary>
    Private Sub AnswerNewDialog(text As String)
        ' Must be registered before the click that opens the dialog, because the click does not
        ' return while the modal dialog is open.
        Answer(Of DetailViewDialog)(Sub(dlg)
                                        Dim name = CType(dlg.Controls.Find("TextBoxText_0", True).Single(), TextBox)
                                        name.Text = text
                                        ' No focus change happens, so WriteValue pushes the text
                                        ' into the bound row before OK is clicked.
                                        name.DataBindings("Text").WriteValue()
                                        CType(dlg.Controls.Find("ButtonOK", True).Single(), Button).PerformClick()
                                    End Sub)
    End Sub

    <Fact>
    Public Sub Tree_ShowsTheDatabaseRows()
        ' The names cover both seeded types, both materials and both suppliers.
        For Each name In {"Pale malt", "Bittering hops", "Pilsner malt", "Magnum pellets", "Northern Maltings", "Hop Farm"}
            Assert.True(FindNode(Tree.Nodes, name) IsNot Nothing, name)
        Next
    End Sub

    <Fact>
    Public Sub NewMaterial_IsSavedAndReadBackAfterRestart()
        Assert.True(LoginManager.Instance.Login("editor", "editor-pw"))
        SelectNode("Pale malt")
        AnswerNewDialog("Vienna malt")
        Item(Of RibbonButton)("RibbonButtonNew").PerformClick()
        ' Print preview after New takes the newly opened view.
        Dim failed As String = Nothing
        ' Both answers wait on Idle; the exception dialog's handler fires only if preview fails,
        ' so failed stays Nothing on success.
        Answer(Of SeldaRio.Forms.ExceptionDialog)(Sub(dlg)
                                                     failed = dlg.Text
                                                     dlg.Close()
                                                 End Sub)
        Answer(Of PrintPreviewDialog)(Sub(dlg) dlg.Close())
        Item(Of RibbonButton)("RibbonButtonPreview").PerformClick()
        Assert.Null(failed)
        Item(Of RibbonButton)("RibbonButtonSave").PerformClick()
        ' Disposing and restarting reloads the tree from the database, so finding the node proves
        ' that Save wrote it.
        _Main.Dispose()

        _Main = Start()

        Assert.NotNull(FindNode(Tree.Nodes, "Vienna malt"))
    End Sub

    <Fact>
    Public Sub BaseMaterial_AddedWithTheNavigatorIsSaved()
        Assert.True(LoginManager.Instance.Login("editor", "editor-pw"))
        SelectNode("Base materials")
        AnswerNewDialog("Yeast")
        ' Several navigators share the name BindingNavigator; only the one on the base materials
        ' tab adds a base material. Its AddNewItem opens the New dialog answered above.
        Dim navigator = _Main.Controls.Find("BindingNavigator", True).OfType(Of BindingNavigator)().First(Function(n) n.Parent.Name = "TabPageBaseMaterials")
        navigator.AddNewItem.PerformClick()
        Item(Of RibbonButton)("RibbonButtonSave").PerformClick()

        ' Exactly one row: the navigator adds the item once, and Save stores it once.
        Assert.Equal(1, CInt(_Db.Scalar("SELECT COUNT(*) FROM M_MATERIAL_BASIC WHERE TEXT_0 = 'Yeast'")))
    End Sub

    <Fact>
    Public Sub MaterialGrid_DownIntoItsLastRowStoresNoBlankMaterial()
        Assert.True(LoginManager.Instance.Login("editor", "editor-pw"))
        SelectNode("Pale malt")
        ' Index 1 is the tab whose grid lists the selected type's materials.
        CType(_Main.Controls.Find("TabControlMain", True).Single(), TabControl).SelectedIndex = 1
        Application.DoEvents()
        Dim grid = CType(_Main.Controls.Find("DataGridView", True).Single(), DataGridView)
        Dim count = _Db.Scalar("SELECT COUNT(*) FROM M_MATERIAL")
        ' The current cell goes to the last bound row; BindingSource.Count excludes the grid's
        ' empty new row below it.
        grid.CurrentCell = grid.Rows(CType(grid.DataSource, BindingSource).Count - 1).Cells(1)
        ' OnKeyDown is protected, so it is called through reflection to press Down as if typed,
        ' moving into the new row.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {New KeyEventArgs(Keys.Down)})
        Item(Of RibbonButton)("RibbonButtonSave").PerformClick()

        ' Both counts come back as boxed values of one type, so Equal compares them by value.
        Assert.Equal(count, _Db.Scalar("SELECT COUNT(*) FROM M_MATERIAL"))
    End Sub

    <Fact>
    Public Sub MaterialTypeTab_ListsOnlyThatTypesMaterials()
        SelectNode("Bittering hops")
        CType(_Main.Controls.Find("TabControlMain", True).Single(), TabControl).SelectedIndex = 1
        Application.DoEvents()
        Dim grid = CType(_Main.Controls.Find("DataGridView", True).Single(), DataGridView)

        ' Every row behind the grid must belong to type 11, the selected Bittering hops; an empty
        ' list also passes.
        Assert.All(CType(grid.DataSource, BindingSource).Cast(Of DataRowView)(), Sub(row) Assert.Equal(11, CInt(row("M_MATERIAL_TYPE_NO"))))
    End Sub

    <Fact>
    Public Sub Delete_IsRefusedWhileChildRowsExist()
        Assert.True(LoginManager.Instance.Login("editor", "editor-pw"))
        ' Pale malt (type 10) still has material 100 below it, so deleting it must be refused.
        SelectNode("Pale malt")
        Dim refused As Boolean = False
        Answer(Of SeldaRio.Forms.ExceptionDialog)(Sub(dlg)
                                                     refused = True
                                                     dlg.Close()
                                                 End Sub)
        Item(Of RibbonButton)("RibbonButtonDelete").PerformClick()
        Item(Of RibbonButton)("RibbonButtonSave").PerformClick()

        Assert.True(refused)
        ' Type 10 is still stored after Save, so the refused delete wrote nothing.
        Assert.Equal(1, CInt(_Db.Scalar("SELECT COUNT(*) FROM M_MATERIAL_TYPE WHERE NO = 10")))
    End Sub

    <Fact>
    Public Sub Drop_MovesAMaterialToAnotherType()
        Assert.True(LoginManager.Instance.Login("editor", "editor-pw"))
        Dim source = CType(FindNode(Tree.Nodes, "Magnum pellets"), TreeViewItemBase)
        Dim target = FindNode(Tree.Nodes, "Pale malt")
        ' The drag source is set on Main's private field, so the drop below needs no real drag to
        ' start it.
        GetType(Main).GetField("_DragViewModel", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(_Main, source.ViewModel)
        Answer(Of MaterialDropOperationDialog)(Sub(dlg) CType(dlg.Controls.Find("ButtonMove", True).Single(), Button).PerformClick())
        ' A point 5 px in from the target node's left edge, at half its height, converted to
        ' screen coordinates, which DragEventArgs carries.
        Dim at As Point = Tree.PointToScreen(New Point(target.Bounds.X + 5, target.Bounds.Y + target.Bounds.Height \ 2))
        ' OnDragDrop is protected and is called through reflection; the data object is empty,
        ' because the dragged item was set on _DragViewModel above.
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Tree,
            {New DragEventArgs(New DataObject(), 0, at.X, at.Y, DragDropEffects.All, DragDropEffects.Copy)})
        Item(Of RibbonButton)("RibbonButtonSave").PerformClick()

        ' Material 101 was under type 11; after Move and Save it belongs to type 10.
        Assert.Equal(10, CInt(_Db.Scalar("SELECT M_MATERIAL_TYPE_NO FROM M_MATERIAL WHERE NO = 101")))
    End Sub

    <Fact>
    Public Sub MaterialWithoutTranslations_Opens()
        ' TEXT_1 and TEXT_2 are left out, so they are NULL; the restart below makes the tree load
        ' the new row.
        _Db.Sql.Query("Material", "SET IDENTITY_INSERT M_MATERIAL ON; INSERT INTO M_MATERIAL (NO, M_MATERIAL_TYPE_NO, M_SUPPLIER_NO, M_STATUS_NO, TEXT_0, VAL, DELIVERY_QUANTITY, DELIVERY_DATE, EXPIRATION_DATE) " &
                     "VALUES (102, 10, 1, 0, 'Munich malt', 500, 500, '2026-05-01', '2027-05-01')")
        _Main.Dispose()
        _Main = Start()

        SelectNode("Munich malt")

        ' A NULL translation shows as an empty text box.
        Assert.Equal("", _Main.Controls.Find("TextBoxText_1", True).Single().Text)
    End Sub

    <Fact>
    Public Sub NewSupplier_IsSaved()
        Assert.True(LoginManager.Instance.Login("editor", "editor-pw"))
        SelectNode("Suppliers")
        Answer(Of DetailViewDialog)(Sub(dlg)
                                        For Each field In {"TextBoxName", "TextBoxCity"}
                                            Dim box = CType(dlg.Controls.Find(field, True).Single(), TextBox)
                                            box.Text = If(field = "TextBoxName", "Malt House Ltd", "Burton")
                                            box.DataBindings("Text").WriteValue()
                                        Next
                                        CType(dlg.Controls.Find("ButtonOK", True).Single(), Button).PerformClick()
                                    End Sub)
        ' The New dialog is opened through the selected node's view model, as INewDialog, instead
        ' of through the ribbon.
        CType(CType(Tree.SelectedNode, TreeViewItemBase).ViewModel, INewDialog).NewDialog()
        Item(Of RibbonButton)("RibbonButtonSave").PerformClick()

        Assert.Equal("Burton", _Db.Scalar("SELECT CITY FROM M_SUPPLIER WHERE NAME = 'Malt House Ltd'"))
    End Sub

    <Fact>
    Public Sub ContactRemark_IsSavedAsRemarkNotFax()
        ' The contact gets both a fax and a remark, so the test can show that each stays in its
        ' own column.
        _Db.Sql.Query("Material", "INSERT INTO M_SUPPLIER_CONTACT (M_SUPPLIER_NO, FIRSTNAME, NAME, FAX, REMARK) VALUES (1, 'Ann', 'Baker', '0711-1', 'call mornings')")
        Assert.True(LoginManager.Instance.Login("editor", "editor-pw"))
        _Main.Dispose()
        ' Restarting reloads the tree with the contact inserted above; the node text is the first
        ' name followed by the last name.
        _Main = Start()
        SelectNode("Ann Baker")

        Dim remark = CType(_Main.Controls.Find("TextBoxRemark", True).Single(), TextBox)
        remark.Text = "ring first"
        remark.DataBindings("Text").WriteValue()
        Item(Of RibbonButton)("RibbonButtonSave").PerformClick()

        Assert.Equal("ring first", _Db.Scalar("SELECT REMARK FROM M_SUPPLIER_CONTACT WHERE NAME = 'Baker'"))
        ' The fax keeps its seeded value, so editing the remark must not write to FAX.
        Assert.Equal("0711-1", _Db.Scalar("SELECT FAX FROM M_SUPPLIER_CONTACT WHERE NAME = 'Baker'"))
    End Sub

    <Fact>
    Public Sub UserWithoutEditRight_CannotEdit()
        ' A wrong password returns False and leaves the user logged out; the correct one then
        ' succeeds.
        Assert.False(LoginManager.Instance.Login("viewer", "wrong"))
        Assert.True(LoginManager.Instance.Login("viewer", "viewer-pw"))
        SelectNode("Pilsner malt")

        Dim name = CType(_Main.Controls.Find("TextBoxText_0", True).Single(), TextBox)
        ' Without MAT rights the detail fields are read-only and New is disabled.
        Assert.True(name.ReadOnly)
        Assert.False(Item(Of RibbonButton)("RibbonButtonNew").Enabled)
    End Sub

    <Fact>
    Public Sub Escape_WithNoFieldFocused_IsIgnored()
        SelectNode("Pilsner malt")
        ' PanelView must hold exactly one detail view for the selected material.
        Dim view = _Main.Controls.Find("PanelView", True).Single().Controls.OfType(Of DetailViewBase)().Single()
        view.ActiveControl = Nothing
        Dim msg As New Message()
        ' ProcessCmdKey is called through reflection with an empty Message while no control has
        ' focus; the test passes if no exception is thrown.
        GetType(DetailViewBase).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(view, {msg, Keys.Escape})
    End Sub
End Class
