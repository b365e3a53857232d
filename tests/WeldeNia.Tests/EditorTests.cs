/*
 * Drives the batch configuration editor end to end under xUnit, the way its user would. Most tests
 * add a user row through the shared fixture, open MainForm, and log in by clicking the ribbon
 * login button while a polling timer fills in the LoginForm. They then select tree nodes, edit the
 * detail view's bound text boxes or grids, click the commit button, and read the result back from
 * the database or the in-memory data set. Private controls are reached by reflection, and
 * protected event methods are invoked directly. Dialogs are answered by WhenShown, armed before
 * the click that opens them; the last test exports and re-imports a workbook without any UI.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using OfficeOpenXml;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.Forms;
using SeldaRio.BatchXpert.Forms.MaterialConfiguration;
using WeldeNia.UI;
using Xunit;

namespace WeldeNia.Tests
{
    /// <summary>The editor as its user drives it: log in through the ribbon, select tree nodes, edit their views, save.</summary>
    public class EditorTests : IClassFixture<BatchConfigFixture>
    {
        /// <summary>
        /// xUnit creates one fixture for the whole class and passes it to every test instance, so
        /// whatever it holds is shared by all tests here.
        /// </summary>
        private readonly BatchConfigFixture _Db;

        public EditorTests(BatchConfigFixture db)
        {
            _Db = db;
        }

        /// <summary>
        /// Looks the field up on the runtime type, public or not. A private field declared only in
        /// a base class is not found, and a wrong name gives a null FieldInfo, so GetValue throws
        /// NullReferenceException. A wrong T throws InvalidCastException.
        /// </summary>
        private static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);
        }

        /// <summary>Adds the user (password key made by the editor's own hashing) unless present.</summary>
        private void AddUser(int id, string name, string password, int flags)
        {
            // Some tests reuse an id (3 is added by both replace tests), so whichever runs first
            // inserts the row and the other finds COUNT(*) = 1 and skips. The password column gets
            // the key LoginHelper builds from id and password, which is what the login dialog has
            // to reproduce. The flags are stored unchanged.
            if ((int)_Db.Scalar("SELECT COUNT(*) FROM BC_USERS WHERE ID = @p0", id) == 0)
                _Db.Insert("BC_USERS (ID, USER_NAME, PASSWORD, FLAGS, DEFAULT_LANG_ID)", id, name, LoginHelper.GetPasswordKey(id, password), flags, 0);
        }

        /// <summary>Runs action on the first open form of type T as soon as it shows (e.g. a modal dialog).</summary>
        private static void WhenShown<T>(Action<T> action, Func<T, bool> match = null) where T : Form
        {
            // A Windows Forms timer ticks on the UI thread. It still fires while a dialog's own
            // message loop is running, which lets a test answer a dialog that its click is waiting
            // on. It therefore has to be started before that click.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // Only visible forms count, so a hidden form of the same type is not acted on. The
                // optional match narrows the search, e.g. to a message box by its type name.
                T form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible && (match == null || match(f)));
                if (form == null) return;
                // Stopped before the action so it runs once, even if the action itself opens or
                // closes further forms.
                timer.Stop();
                action(form);
            };
            timer.Start();
        }

        /// <summary>
        /// Starts the editor; a dialog the test does not expect would wait for a click for ever, so after a minute
        /// every open window is closed and the test goes on (and fails).
        /// </summary>
        private static MainForm StartEditor()
        {
            // Sixty seconds gives the slowest test time to finish. After that, every window is
            // closed, which ends any dialog loop a click is blocked in, so the test returns and
            // fails instead of hanging.
            var watchdog = new Timer { Interval = 60000 };
            watchdog.Tick += (s, e) =>
            {
                watchdog.Stop();
                // ToArray copies the list first, because closing a form removes it from
                // Application.OpenForms while the loop would still be walking it.
                foreach (Form open in Application.OpenForms.Cast<Form>().ToArray()) open.Close();
            };
            watchdog.Start();
            var form = new MainForm();
            // Ties the watchdog to this form: once a test disposes its form, that watchdog cannot
            // close the windows of a later test.
            form.Disposed += (s, e) => watchdog.Dispose();
            form.Show();
            // Lets messages queued by Show run before the test reads the form.
            Application.DoEvents();
            return form;
        }

        private static void Login(MainForm form, string user, string password)
        {
            // Armed before the ribbon click, because the login dialog appears during that click.
            // The accept button then submits the typed name and password.
            WhenShown<LoginForm>(login =>
            {
                login.tbUserName.Text = user;
                login.tbPassword.Text = password;
                ((Button)login.AcceptButton).PerformClick();
            });
            Field<RibbonButton>(form, "ribbonButtonLogin").PerformClick();
            // Confirms the login really succeeded. A wrong password or missing user row fails here
            // rather than at a later, less clear step.
            Assert.Equal(user, LoginHelper.CurrentUser);
        }

        private static CustomTreeNode Select(MainForm form, Type nodeType, DataRow row)
        {
            // Finds the node of the given type whose row matches, searching the whole tree. A null
            // row is used for nodes without a row, such as EngUnitsTreeNode.
            CustomTreeNode node = form.tvMain.FindNodeByRowAndNodeType(form.tvMain.Nodes, nodeType, row);
            form.tvMain.SelectedNode = node;
            // Lets messages raised by the selection change run before the caller asks the form for
            // its detail view.
            Application.DoEvents();
            return node;
        }

        /// <summary>
        /// Depth-first over the control tree, returning the first TextBox with a binding on the
        /// column, or null when there is none. EditAndSave relies on that null to fall back to a
        /// grid.
        /// </summary>
        private static TextBox BoundTextBox(Control parent, string column)
        {
            foreach (Control c in parent.Controls)
            {
                // BindingField is the last part of the binding's data member, so "VAL" matches
                // whether the member is "VAL" or a path ending in ".VAL".
                if (c is TextBox && c.DataBindings.Cast<Binding>().Any(b => b.BindingMemberInfo.BindingField == column)) return (TextBox)c;
                TextBox found = BoundTextBox(c, column);
                if (found != null) return found;
            }
            return null;
        }

        [Fact]
        public void UserLogsInEditsParameterAndRecipeAndSaves()
        {
            AddUser(1, "engineer", "secret", 0x3);
            MainForm form = StartEditor();
            try
            {
                Login(form, "engineer", "secret");
                BatchConfigDataSet data = form.tvMain.Data;

                Select(form, typeof(ParamTreeNode), data.BC_PARAMS.FindByID(1));
                TextBox value = BoundTextBox(form.GetDetailView(), "VAL");
                // Checks the user may edit; the read-only case with other flags is covered by
                // UserWithoutTheRightCannotEditParameters.
                Assert.False(value.ReadOnly);
                // A binding with the WinForms default update mode writes back only when the box is
                // validated on losing focus. Focusing it first means the next node selection moves
                // focus away and carries "42" into the row.
                value.Focus();
                value.Text = "42";

                Select(form, typeof(StepPhaseTreeNode), data.BC_STEP_PHASES.FindByID(1));
                DataGridView grid = form.GetDetailView().Controls.OfType<DataGridView>().Single();
                // Writes a double so the value matches the column's numeric type. The assertion
                // below expects the grid's first row to be setpoint 1.
                grid.Rows[0].Cells.Cast<DataGridViewCell>().Single(c => c.OwningColumn.DataPropertyName == "VAL").Value = 33.0;

                // Commits the parameter and setpoint edits in one click. The two asserts read back
                // what reached the database, cast to double, so VAL must come back as a float
                // column.
                Field<RibbonButton>(form, "ribbonButtonCommit").PerformClick();

                Assert.Equal(42.0, (double)_Db.Scalar("SELECT VAL FROM BC_PARAMS WHERE ID = 1"));
                Assert.Equal(33.0, (double)_Db.Scalar("SELECT VAL FROM BC_STEP_SETPOINTS WHERE ID = 1"));
            }
            finally
            {
                // Disposed even on failure, which also disposes the watchdog through the Disposed
                // handler set in StartEditor.
                form.Dispose();
            }
        }

        /// <summary>
        /// Walks the tree in pre-order (each node before its children). Each node is cast to
        /// CustomTreeNode, so a plain TreeNode anywhere in the tree throws InvalidCastException.
        /// </summary>
        private static IEnumerable<CustomTreeNode> AllNodes(TreeNodeCollection nodes)
        {
            foreach (CustomTreeNode node in nodes)
            {
                yield return node;
                foreach (CustomTreeNode child in AllNodes(node.Nodes)) yield return child;
            }
        }

        [Fact]
        public void EveryKindOfNodeOpensItsView()
        {
            AddUser(4, "viewer", "pw", 0x3);
            MainForm form = StartEditor();
            try
            {
                Login(form, "viewer", "pw");
                form.tvMain.ExpandAll();
                var opened = new HashSet<Type>();
                // ToArray walks the tree once up front, so changes the selections make to node
                // collections cannot disturb the lazy iterator.
                foreach (CustomTreeNode node in AllNodes(form.tvMain.Nodes).ToArray())
                {
                    if (node.DetailViewType == null) continue;
                    form.tvMain.SelectedNode = node;
                    Application.DoEvents();
                    // IsType demands the exact type, so a view deriving from the expected one
                    // fails.
                    Assert.IsType(node.DetailViewType, form.GetDetailView());
                    opened.Add(node.DetailViewType);
                }
                // Each of these eleven view types must have opened at least once. Views opened
                // beyond this list do not fail the test.
                foreach (Type view in new[] { typeof(DvArea), typeof(DvAreas), typeof(DvPhases), typeof(DvProperty), typeof(DvEnum), typeof(DvModuleList), typeof(DvAct), typeof(DvRecipes), typeof(DvBxStation), typeof(DvProjectInformation), typeof(DvDetailUnit) })
                    Assert.Contains(view, opened);
            }
            finally
            {
                form.Dispose();
            }
        }

        /// <summary>
        /// Selects a node, enters the value into the view and commits at once, so each call is a
        /// separate save. A bound text box is preferred. Otherwise the first grid with rows is
        /// used, either directly in the view or one level down, and the column is set in its first
        /// row.
        /// </summary>
        private void EditAndSave(MainForm form, Type nodeType, DataRow row, string column, string value)
        {
            Select(form, nodeType, row);
            DvBase view = form.GetDetailView();
            TextBox text = BoundTextBox(view, column);
            if (text != null)
            {
                text.Focus();
                text.Text = value;
            }
            else
            {
                // The view's own grids come before those inside its child controls. First throws
                // if no grid at either level has a row.
                DataGridView grid = view.Controls.OfType<DataGridView>().Concat(view.Controls.Cast<Control>().SelectMany(c => c.Controls.OfType<DataGridView>())).First(g => g.Rows.Count > 0);
                // Writes the value as a string; conversion to the column's type is left to the
                // grid.
                grid.Rows[0].Cells.Cast<DataGridViewCell>().Single(c => c.OwningColumn.DataPropertyName == column).Value = value;
            }
            Field<RibbonButton>(form, "ribbonButtonCommit").PerformClick();
        }

        [Fact]
        public void EditsInAreaPhasePropertyAndModuleViewsAreSaved()
        {
            AddUser(5, "editor", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "editor", "pw");
                BatchConfigDataSet data = form.tvMain.Data;
                // Class, property and PLC rows select the nodes, but the later asserts read phase
                // 1 and analog input 1 of PLC 1. So for the phases and analog views, the edit
                // lands in the first row of the grid the node shows.
                EditAndSave(form, typeof(AreaTreeNode), data.BC_AREAS.FindByNO(1), "TEXT_2", "Production hall");
                EditAndSave(form, typeof(PhasesTreeNode), data.BC_CLASSES.FindByNO(1), "COMMENT", "doses the batch");
                EditAndSave(form, typeof(PropertyTreeNode), data.BC_PROPERTIES.FindByID(1), "COMMENT", "read daily");
                EditAndSave(form, typeof(HwAInTreeNode), data.BC_PLCS.FindByNO(1), "COMMENT", "level probe");

                Assert.Equal("Production hall", (string)_Db.Scalar("SELECT TEXT_2 FROM BC_AREAS WHERE NO = 1"));
                Assert.Equal("doses the batch", (string)_Db.Scalar("SELECT COMMENT FROM BC_PHASES WHERE ID = 1"));
                Assert.Equal("read daily", (string)_Db.Scalar("SELECT COMMENT FROM BC_PROPERTIES WHERE ID = 1"));
                Assert.Equal("level probe", (string)_Db.Scalar("SELECT COMMENT FROM BC_AIN WHERE BC_PLC_NO = 1 AND NO = 1"));
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void PhasesGridAddsARowThroughTheNavigatorOnly()
        {
            AddUser(8, "adder", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "adder", "pw");
                Select(form, typeof(PhasesTreeNode), form.tvMain.Data.BC_CLASSES.FindByNO(1));
                Control view = form.GetDetailView();
                DataGridView grid = view.Controls.OfType<DataGridView>().Single();
                // Counted before any edit, so the assert can demand exactly one new phase.
                int phases = (int)_Db.Scalar("SELECT COUNT(*) FROM BC_PHASES");
                grid.CurrentCell = grid[0, grid.Rows.Count - 1];
                // Sends a Down key to the last row through the protected OnKeyDown. Because the
                // count may grow by only one, the key alone must not add a row; only the
                // navigator's add button may.
                typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(grid, new object[] { new KeyEventArgs(Keys.Down) });
                // Adds the new phase row through the navigator's add button.
                view.Controls.OfType<BindingNavigator>().Single().AddNewItem.PerformClick();
                grid.CurrentCell = grid.Rows[grid.Rows.Count - 1].Cells.Cast<DataGridViewCell>().Single(c => c.OwningColumn.DataPropertyName == "TEXT_0");
                grid.CurrentCell.Value = "Stirring";
                // Moving the current cell back to row 0 leaves the new row, so its edit is ended
                // before the commit click.
                grid.CurrentCell = grid[0, 0];
                Field<RibbonButton>(form, "ribbonButtonCommit").PerformClick();

                Assert.Equal(phases + 1, (int)_Db.Scalar("SELECT COUNT(*) FROM BC_PHASES"));
                // Assumes the new phase received the highest ID.
                Assert.Equal("Stirring", (string)_Db.Scalar("SELECT TEXT_0 FROM BC_PHASES WHERE ID = (SELECT MAX(ID) FROM BC_PHASES)"));
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void PhaseNodeListsAndAddsThePhasesOfItsClass()
        {
            AddUser(20, "phaser", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "phaser", "pw");
                Select(form, typeof(PhaseTreeNode), form.tvMain.Data.BC_PHASES.FindByID(2));
                Control view = form.GetDetailView();
                DataGridView grid = view.Controls.OfType<DataGridView>().Single();
                // The grid is expected to list exactly the phases whose BC_CLASS_NO is 1.
                Assert.Equal((int)_Db.Scalar("SELECT COUNT(*) FROM BC_PHASES WHERE BC_CLASS_NO = 1"), grid.Rows.Count);
                view.Controls.OfType<BindingNavigator>().Single().AddNewItem.PerformClick();
                grid.CurrentCell = grid.Rows[grid.Rows.Count - 1].Cells.Cast<DataGridViewCell>().Single(c => c.OwningColumn.DataPropertyName == "TEXT_0");
                grid.CurrentCell.Value = "Cooling";
                grid.CurrentCell = grid[0, 0];
                Field<RibbonButton>(form, "ribbonButtonCommit").PerformClick();

                // The test never sets BC_CLASS_NO, so the view must fill in the class when it adds
                // the row.
                Assert.Equal(1, (int)_Db.Scalar("SELECT BC_CLASS_NO FROM BC_PHASES WHERE TEXT_0 = 'Cooling'"));
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void PhaseAddedThroughTheNavigatorShowsInTheTree()
        {
            AddUser(26, "treewatcher", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "treewatcher", "pw");
                Select(form, typeof(PhasesTreeNode), form.tvMain.Data.BC_CLASSES.FindByNO(1));
                Control view = form.GetDetailView();
                DataGridView grid = view.Controls.OfType<DataGridView>().Single();
                view.Controls.OfType<BindingNavigator>().Single().AddNewItem.PerformClick();
                grid.CurrentCell = grid.Rows[grid.Rows.Count - 1].Cells.Cast<DataGridViewCell>().Single(c => c.OwningColumn.DataPropertyName == "TEXT_0");
                // BeginEdit, typing into the editing control and EndEdit follow the same path a
                // user's keystrokes take, unlike setting Value directly.
                grid.BeginEdit(true);
                grid.EditingControl.Text = "Mixing";
                grid.EndEdit();

                // No commit is made: the new node must appear from the in-memory data set alone.
                // Single throws unless exactly one phase has this text.
                DataRow phase = form.tvMain.Data.BC_PHASES.Single(p => p.TEXT_0 == "Mixing");
                Assert.NotNull(form.tvMain.FindNodeByRowAndNodeType(form.tvMain.Nodes, typeof(PhaseTreeNode), phase));
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void MaterialParameterShowsItsMaterialAndStoresTheOneBrowsedFor()
        {
            AddUser(21, "brewer", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "brewer", "pw");
                Select(form, typeof(ParamTreeNode), form.tvMain.Data.BC_PARAMS.FindByID(3));
                // The material editor sits inside the private panelValueControl of the parameter
                // view. The three boxes show the names of parameter 3's stored material.
                DvParam_Material material = Field<Panel>(form.GetDetailView(), "panelValueControl").Controls.OfType<DvParam_Material>().Single();
                Assert.Equal("Dark malt", Field<TextBox>(material, "textBoxMaterial").Text);
                Assert.Equal("Barley malt", Field<TextBox>(material, "textBoxMaterialType").Text);
                Assert.Equal("Grain", Field<TextBox>(material, "textBoxBaseMaterial").Text);

                // Armed before the browse click because the selection dialog appears during it.
                // SelectByValue(3) picks material 3 before accepting.
                WhenShown<MaterialTreeSelectionDialog>(dialog =>
                {
                    dialog.SelectByValue(3);
                    ((Button)dialog.AcceptButton).PerformClick();
                });
                Field<Button>(material, "buttonBrowse").PerformClick();
                // The view updates its text as soon as the dialog returns, before any commit.
                Assert.Equal("Soft water", Field<TextBox>(material, "textBoxMaterial").Text);
                Field<RibbonButton>(form, "ribbonButtonCommit").PerformClick();

                // VAL holds the chosen material's number, and the two other columns are filled
                // from that material as part of the same commit.
                Assert.Equal(3.0, (double)_Db.Scalar("SELECT VAL FROM BC_PARAMS WHERE ID = 3"));
                Assert.Equal(2, (int)_Db.Scalar("SELECT M_MATERIAL_TYPE FROM BC_PARAMS WHERE ID = 3"));
                Assert.Equal(2, (int)_Db.Scalar("SELECT M_MATERIAL_BASIC FROM BC_PARAMS WHERE ID = 3"));
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void UnitAddedWithTheNavigatorIsCommittedAtOnce()
        {
            AddUser(9, "unitadder", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "unitadder", "pw");
                // Engineering units have a tree node but no row, hence the null.
                Select(form, typeof(EngUnitsTreeNode), null);
                Control view = form.GetDetailView();
                DataGridView grid = view.Controls.OfType<DataGridView>().Single();
                view.Controls.OfType<BindingNavigator>().Single().AddNewItem.PerformClick();
                // Edits the first column of the new last row.
                grid.CurrentCell = grid[0, grid.Rows.Count - 1];
                grid.BeginEdit(true);
                grid.EditingControl.Text = "bar";
                grid.EndEdit();
                Field<RibbonButton>(form, "ribbonButtonCommit").PerformClick();

                // Exactly one unit named 'bar' must exist after the commit.
                Assert.Equal(1, (int)_Db.Scalar("SELECT COUNT(*) FROM BC_ENG_UNITS WHERE TEXT_0 = 'bar'"));
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void ModuleViewsShowTheRowsIoAddressAndUnit()
        {
            AddUser(7, "looker", "pw", 0x3);
            MainForm form = StartEditor();
            try
            {
                Login(form, "looker", "pw");
                BatchConfigDataSet data = form.tvMain.Data;
                // One node type serves both modules; the row's table (BC_ACT here, BC_AIN next)
                // decides which view appears.
                Select(form, typeof(HwControlModuleTreeNode), data.BC_ACT.FindByBC_PLC_NONO(1, 1));
                Assert.Equal("E1.0", BoundTextBox(form.GetDetailView(), "IO_ADRESS").Text);
                Select(form, typeof(HwControlModuleTreeNode), data.BC_AIN.FindByBC_PLC_NONO(1, 1));
                // Reads the private comboBox1 through DvDetailAnalog, so GetValue throws if the
                // shown view is not a DvDetailAnalog.
                var unit = (ComboBox)typeof(DvDetailAnalog).GetField("comboBox1", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form.GetDetailView());
                Assert.Equal("kg", unit.Text);
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void ConfigurationCheckCloses()
        {
            AddUser(6, "checker", "pw", 0x3);
            MainForm form = StartEditor();
            try
            {
                Login(form, "checker", "pw");
                Field<RibbonButton>(form, "ribbonButtonCheckConfiguration").PerformClick();
                // Looked up right after the click returns, so the dialog is expected to be open
                // without blocking the test.
                var check = Application.OpenForms.OfType<BatchConfigConsistencyDialog>().Single();
                Field<Button>(check, "buttonClose").PerformClick();
                Application.DoEvents();
                // Both checks are needed: not visible, and gone from OpenForms, so merely hiding
                // the dialog is not enough.
                Assert.False(check.Visible);
                Assert.Empty(Application.OpenForms.OfType<BatchConfigConsistencyDialog>());
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void UserWithoutTheRightCannotEditParameters()
        {
            AddUser(2, "operator", "op", 0x2);
            MainForm form = StartEditor();
            try
            {
                Login(form, "operator", "op");
                CustomTreeNode node = Select(form, typeof(ParamTreeNode), form.tvMain.Data.BC_PARAMS.FindByID(1));

                // With flags 0x2 the node refuses edits, the value box is read-only and text
                // replacement is disabled.
                Assert.False(node.CanEdit());
                Assert.True(BoundTextBox(form.GetDetailView(), "VAL").ReadOnly);
                Assert.False(Field<RibbonButton>(form, "ribbonButtonReplaceTexts").Enabled);
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void ReplaceTextChangesTheTexts()
        {
            AddUser(3, "author", "pw", 0x1);
            MainForm form = StartEditor();
            try
            {
                Login(form, "author", "pw");
                Field<RibbonButton>(form, "ribbonButtonReplaceTexts").PerformClick();
                ReplaceTextForm replace = Application.OpenForms.OfType<ReplaceTextForm>().Single();
                Field<TextBox>(replace, "tbFindText").Text = "Dosing";
                Field<Button>(replace, "buttonSearch").PerformClick();
                Field<TextBox>(replace, "tbReplaceText").Text = "Filling";
                Field<RadioButton>(replace, "radioButtonReplaceMatch").Checked = true;
                // Answers the confirmation box by setting DialogResult, which closes a modal form
                // and makes its caller see Yes.
                WhenShown<Form>(box => box.DialogResult = DialogResult.Yes, box => box.GetType().Name.Contains("MessageBox"));
                Field<Button>(replace, "buttonReplace").PerformClick();
                // Closed before committing so the replacement reaches the database through the
                // main form's commit.
                replace.Close();

                Field<RibbonButton>(form, "ribbonButtonCommit").PerformClick();

                Assert.Equal("Filling", (string)_Db.Scalar("SELECT TEXT_0 FROM BC_PHASES WHERE ID = 1"));
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void ReplaceAfterSearchByNumberWithoutFindTextKeepsTheTexts()
        {
            AddUser(3, "author", "pw", 0x1);
            MainForm form = StartEditor();
            try
            {
                Login(form, "author", "pw");
                DataRow phase = form.tvMain.Data.BC_PHASES.FindByID(2);
                string before = (string)phase["TEXT_0"];
                Field<RibbonButton>(form, "ribbonButtonReplaceTexts").PerformClick();
                ReplaceTextForm replace = Application.OpenForms.OfType<ReplaceTextForm>().Single();
                // Tab 1 searches by number; switching back to tab 0 leaves the find text empty
                // while the number search's hits stay selected.
                Field<TabControl>(replace, "tabControlFindBy").SelectedIndex = 1;
                Field<TextBox>(replace, "textBoxNumber").Text = "2";
                Field<Button>(replace, "buttonFindByNumber").PerformClick();
                Field<TabControl>(replace, "tabControlFindBy").SelectedIndex = 0;
                Field<TextBox>(replace, "tbReplaceText").Text = "X";
                // Armed in case a confirmation appears. The assert checks the in-memory row, so no
                // commit is made.
                WhenShown<Form>(box => box.DialogResult = DialogResult.Yes, box => box.GetType().Name.Contains("MessageBox"));
                Field<Button>(replace, "buttonReplace").PerformClick();
                replace.Close();

                Assert.Equal(before, (string)phase["TEXT_0"]);
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void RefusedDeleteLeavesTheTreeShowingTheSelectedNodesView()
        {
            AddUser(22, "deleter", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "deleter", "pw");
                BatchConfigDataSet data = form.tvMain.Data;
                Select(form, typeof(PhaseTreeNode), data.BC_PHASES.FindByID(1));
                // Two answers are armed before the delete: the confirmation is accepted, and the
                // error dialog raised by the refusal is closed.
                WhenShown<WeldeNia.Tree_View.DeleteTreeNodeDialogcs>(dialog => ((Button)dialog.AcceptButton).PerformClick());
                WhenShown<Form>(error => error.Close(), f => f.GetType().Name == "ExceptionDialog");
                // phase 1 is used by the recipe's step, so the data set refuses to delete it
                ToolStripItem delete = Field<ToolStripItem>(form.tvMain, "toolStripMenuItemDelete");
                // Calls the protected ToolStrip.OnItemClicked so the menu's ItemClicked handler
                // runs as if the item were clicked, without opening the menu.
                typeof(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(delete.Owner, new object[] { new ToolStripItemClickedEventArgs(delete) });
                // The row must still be Unchanged, not Deleted. Selecting another node afterwards
                // checks that the tree still swaps views.
                Assert.Equal(DataRowState.Unchanged, data.BC_PHASES.FindByID(1).RowState);

                Select(form, typeof(PropertyTreeNode), data.BC_PROPERTIES.FindByID(1));
                Assert.IsType<DvProperty>(form.GetDetailView());
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void EnumerationViewOpensOnceTheClassOfAPropertyUsingItIsDeleted()
        {
            AddUser(23, "classdeleter", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "classdeleter", "pw");
                BatchConfigDataSet data = form.tvMain.Data;
                DataRow cls = data.BC_CLASSES.NewRow();
                // Copies class 1 and property 1 through ItemArray, then changes their keys so the
                // copies can be added without clashing.
                cls.ItemArray = data.BC_CLASSES.FindByNO(1).ItemArray;
                cls["NO"] = 2;
                data.BC_CLASSES.Rows.Add(cls);
                DataRow property = data.BC_PROPERTIES.NewRow();
                property.ItemArray = data.BC_PROPERTIES.FindByID(1).ItemArray;
                property["ID"] = 2;
                property["BC_CLASS_NO"] = 2;
                data.BC_PROPERTIES.Rows.Add(property);
                // a class without phases may be deleted; its properties stay
                cls.Delete();

                Select(form, typeof(EnumTreeNode), data.BC_ENUMS.FindByNO(1));
                Assert.IsType<DvEnum>(form.GetDetailView());
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void ModuleIsAssignedToAUnitAfterAnotherModulesViewWasShown()
        {
            AddUser(24, "assigner", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "assigner", "pw");
                BatchConfigDataSet data = form.tvMain.Data;
                // Shows an actuator's view first; the assignment is then made from the digital
                // input's view.
                Select(form, typeof(HwControlModuleTreeNode), data.BC_ACT.FindByBC_PLC_NONO(1, 1));
                Select(form, typeof(HwControlModuleTreeNode), data.BC_DIN.FindByBC_PLC_NONO(1, 1));
                var assign = (ToolStripDropDownButton)typeof(DvDetailDigital).GetField("toolStripDropDownButtonAssignToUnit", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form.GetDetailView());
                // Invokes the private DropDownOpening handler directly so the menu is filled as it
                // would be when the user opens it.
                typeof(DvDetailDigital).GetMethod("toolStripDropDownButtonAssignToUnit_DropDownOpening", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form.GetDetailView(), new object[] { assign, EventArgs.Empty });
                // Clicks the first item in the submenu of the first entry under the first area.
                var area = (ToolStripMenuItem)assign.DropDownItems[0];
                ((ToolStripMenuItem)area.DropDownItems[0]).DropDownItems[0].PerformClick();

                // The data set started with no unit assignments, so one row means exactly one was
                // made. The view's own binding source must list it too.
                Assert.Equal(1, data.BC_UNIT_CM.Rows.Count);
                Assert.Equal(1, ((BindingSource)typeof(DvDetailDigital).GetField("bc_CM_bindingSource", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form.GetDetailView())).Count);
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void ExitAsksAboutUnsavedChangesAndCancelKeepsTheEditorOpen()
        {
            AddUser(25, "leaver", "pw", 0xB);
            MainForm form = StartEditor();
            try
            {
                Login(form, "leaver", "pw");
                // Changes a row without saving, so exiting has something to ask about.
                form.tvMain.Data.BC_PARAMS.FindByID(1).COMMENT = "not saved yet";
                bool asked = false;
                // Records that the box appeared and answers Cancel. The exit click returns only
                // after the box closes, so asked is already set when the asserts run.
                WhenShown<Form>(box => { asked = true; box.DialogResult = DialogResult.Cancel; }, box => box.GetType().Name.Contains("MessageBox"));
                Field<RibbonOrbMenuItem>(form, "ribbonOrbMenuItemExit").PerformClick();

                Assert.True(asked);
                Assert.False(form.IsDisposed);
                Assert.True(form.Visible);
            }
            finally
            {
                form.Dispose();
            }
        }

        private static int ChangedRows(DataSet data)
        {
            // Counts Added, Modified and Deleted rows in every table; detached rows are not in
            // Rows and are not counted.
            return data.Tables.Cast<DataTable>().Sum(t => t.Rows.Cast<DataRow>().Count(r => r.RowState != DataRowState.Unchanged));
        }

        [Fact]
        public void ExportedWorkbookIsImportedUnchangedAndChanged()
        {
            // Works on a freshly loaded BatchConfig data set, with no editor or login involved.
            var config = new BatchConfig();
            config.Load();
            // The "N" format gives 32 hex digits without dashes, so each run writes its own
            // temporary workbook.
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xlsx");
            try
            {
                ImportExportDialog.Export(config.DataSet, file);
                ImportExportDialog.Import(config.DataSet, file);
                // Importing the just-exported workbook must leave every row Unchanged, so import
                // may not mark rows whose values are equal.
                Assert.Equal(0, ChangedRows(config.DataSet));

                using (var package = new ExcelPackage(new FileInfo(file)))
                {
                    ExcelWorksheet sheet = package.Workbook.Worksheets["BC_PHASES"];
                    // Row 1 holds the column names, so this finds the TEXT_1 column and writes to
                    // row 2, the first data row. Single throws if the header is missing or
                    // repeated.
                    sheet.Cells[2, Enumerable.Range(1, sheet.Dimension.End.Column).Single(c => sheet.Cells[1, c].Text == "TEXT_1")].Value = "Abfüllen";
                    package.Save();
                }
                ImportExportDialog.Import(config.DataSet, file);

                // Expects row 2 to hold phase 1, and only that one row to change.
                Assert.Equal("Abfüllen", config.DataSet.BC_PHASES.FindByID(1).TEXT_1);
                Assert.Equal(1, ChangedRows(config.DataSet));
            }
            finally
            {
                // Removes the temporary workbook whether or not the asserts passed.
                File.Delete(file);
            }
        }
    }
}
