/*
 * Holds two UI pieces over the batch configuration data set. The first is a dialog whose two
 * checked lists offer recipe steps of one phase and that phase's parameters; after it closes with
 * OK, the caller reads the choice back through SelectedStepPhases and SelectedParameters. Both
 * dialog constructors funnel into Init, which fills the lists with every entry checked and then
 * builds the layout. The second is a context menu for data grids inside a detail view: it finds
 * the tree node of the grid's current row and selects it.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    /// <summary>
    /// Chooses recipe steps that use a phase and parameters of that phase, e.g. to copy setpoints to them.
    /// Opened for a parameter, it offers every step of that phase and only that parameter; opened for a
    /// step, it offers the other steps of its phase and all the phase's parameters.
    /// </summary>
    public class RecipePhaseSelectionDialog : Form
    {
        private readonly CheckedListBox listSteps = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
        private readonly CheckedListBox listParameters = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };

        public RecipePhaseSelectionDialog(BatchConfigDataSet.BC_PHASESRow phaseRow, BatchConfigDataSet.BC_PARAMSRow paramRow)
        {
            // Passing null as the step to leave out keeps every step in the list, because no step
            // row equals null.
            Init(phaseRow, null, new[] { paramRow });
        }

        public RecipePhaseSelectionDialog(BatchConfigDataSet.BC_STEP_PHASESRow stepPhaseRow)
        {
            // The step the dialog was opened for is left out of the list, and all parameters of
            // its phase are offered.
            Init(stepPhaseRow.BC_PHASESRow, stepPhaseRow, stepPhaseRow.BC_PHASESRow.GetBC_PARAMSRows());
        }

        private void Init(BatchConfigDataSet.BC_PHASESRow phaseRow, BatchConfigDataSet.BC_STEP_PHASESRow except, BatchConfigDataSet.BC_PARAMSRow[] parameters)
        {
            // The language field name picks the column holding the phase name in the current
            // language; for example, phase 12 named "Heat" gives the title "12: Heat".
            Text = string.Format("{0}: {1}", phaseRow.NO, phaseRow[LanguageHelper.LanguageFieldName]);
            Size = new Size(600, 450);
            StartPosition = FormStartPosition.CenterParent;
            // Steps are sorted by recipe number, then by step number. The second argument of Add
            // checks each entry, so a plain OK selects everything offered.
            foreach (BatchConfigDataSet.BC_STEP_PHASESRow step in phaseRow.GetBC_STEP_PHASESRows().Where(s => s != except).OrderBy(s => s.BC_RECIPESRow.BC_RECIPE_NO).ThenBy(s => s.NO))
                listSteps.Items.Add(new StepItem(step), true);
            // Every parameter passed in is listed checked, so with OK and no changes
            // SelectedParameters returns the whole array.
            foreach (BatchConfigDataSet.BC_PARAMSRow p in parameters)
                listParameters.Items.Add(new ParamItem(p), true);
            var split = new SplitContainer { Dock = DockStyle.Fill };
            split.Panel1.Controls.Add(listSteps);
            split.Panel2.Controls.Add(listParameters);
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            var cancel = new Button { Text = LanguageHelper.GetLocalizedText("Cancel"), DialogResult = DialogResult.Cancel };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            // The flow runs right to left, so Cancel, added first, sits at the right edge and OK
            // sits to its left.
            buttons.Controls.Add(cancel);
            buttons.Controls.Add(ok);
            // The bottom panel is added after the fill control, so it is docked first and the
            // split container fills only the space above it.
            Controls.Add(split);
            Controls.Add(buttons);
            // Enter presses OK and Esc presses Cancel; each button's DialogResult closes the
            // dialog with that result.
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public BatchConfigDataSet.BC_STEP_PHASESRow[] SelectedStepPhases
        {
            // Returns the checked rows in list order, or an empty array when nothing is checked.
            get { return listSteps.CheckedItems.Cast<StepItem>().Select(i => i.Row).ToArray(); }
        }

        public BatchConfigDataSet.BC_PARAMSRow[] SelectedParameters
        {
            get { return listParameters.CheckedItems.Cast<ParamItem>().Select(i => i.Row).ToArray(); }
        }

        private class StepItem
        {
            public readonly BatchConfigDataSet.BC_STEP_PHASESRow Row;
            public StepItem(BatchConfigDataSet.BC_STEP_PHASESRow row) { Row = row; }
            public override string ToString()
            {
                BatchConfigDataSet.BC_RECIPE_TEXTRow text = Row.BC_RECIPESRow.GetRecipeText();
                // Shows recipe number, localized recipe text and step number, e.g. "5 Mash, step
                // 3". A recipe without a text row gives "5 , step 3".
                return string.Format("{0} {1}, step {2}", Row.BC_RECIPESRow.BC_RECIPE_NO, text == null ? "" : text[LanguageHelper.LanguageFieldName], Row.NO);
            }
        }

        private class ParamItem
        {
            public readonly BatchConfigDataSet.BC_PARAMSRow Row;
            public ParamItem(BatchConfigDataSet.BC_PARAMSRow row) { Row = row; }
            public override string ToString() { return string.Format("{0}: {1}", Row.NO, Row[LanguageHelper.LanguageFieldName]); }
        }
    }

    /// <summary>Context menu of the control-module grids: selects the module's node in the tree.</summary>
    public class CMListContextMenu : ContextMenuStrip
    {
        private readonly ToolStripMenuItem itemShowInTree = new ToolStripMenuItem();

        public CMListContextMenu()
        {
            itemShowInTree.Text = LanguageHelper.GetLocalizedText("Show in tree");
            itemShowInTree.Click += (s, e) => ShowInTree();
            Items.Add(itemShowInTree);
        }

        private void ShowInTree()
        {
            // Walks up the parents from the grid to the nearest DvBase, whose tree node gives
            // access to the tree.
            var grid = SourceControl as DataGridView;
            Control view = grid;
            while (view != null && !(view is DvBase)) view = view.Parent;
            // Does nothing when the menu was not opened on a grid, the grid is not inside a
            // DvBase, there is no current row, or the row is not bound to a DataRowView.
            if (grid == null || view == null || grid.CurrentRow == null || !(grid.CurrentRow.DataBoundItem is System.Data.DataRowView)) return;
            CustomTreeView tree = ((DvBase)view).Node.CustomTreeView;
            // Searches the whole tree for a control-module node whose row is the grid's current
            // data row.
            CustomTreeNode node = tree.FindNodeByRowAndNodeType(tree.Nodes, typeof(HwControlModuleTreeNode), ((System.Data.DataRowView)grid.CurrentRow.DataBoundItem).Row);
            // The selection is left unchanged when no node matches.
            if (node != null) tree.SelectedNode = node;
        }
    }
}
