/*
 * Two detail views that each list rows tied to the selected node in a grid bound through a
 * filtered binding source. DvRecipe picks its table from the type of the node's row: a
 * BC_RECIPE_TEXT row is shown as itself, found by ID, and any other row gets the BC_STEP_PHASES
 * rows whose BC_RECIPE_ID matches its ID. DvStepPhase lists the BC_STEP_SETPOINTS of one step and
 * leaves only VAL editable. Both call base.Init first, so batchConfigDataSet is already the node's
 * data set when their binding sources are pointed at it.
 */
using System.Windows.Forms;

namespace WeldeNia
{
    /// <summary>
    /// A recipe of a class (BC_RECIPES row): its steps (BC_STEP_PHASES) in a grid, with the recipe ribbon; a recipe of an
    /// area (BC_RECIPE_TEXT row): its number, texts, version, status and type.
    /// </summary>
    public class DvRecipe : DvRecipeBase
    {
        private readonly BindingSource stepsBindingSource = new BindingSource();
        private readonly DataGridView grid = new DataGridView { Dock = DockStyle.Fill, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells };

        public DvRecipe()
        {
            grid.DataSource = stepsBindingSource;
            Controls.Add(grid);
            grid.BringToFront();
        }

        public override bool CanPrint { get { return true; } }

        public override System.Drawing.Printing.PrintDocument PrintDocument { get { return SeldaRio.Forms.Printing.PrintHelper.PrintDataGridView(grid, Node.Text); } }

        public override void Init(CustomTreeNode node)
        {
            base.Init(node);
            stepsBindingSource.DataSource = batchConfigDataSet;
            bool recipeText = node.Row is SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_RECIPE_TEXTRow;
            stepsBindingSource.DataMember = recipeText ? "BC_RECIPE_TEXT" : "BC_STEP_PHASES";
            // Example: a recipe row with ID 7 gives the filter "BC_RECIPE_ID = 7", while a recipe
            // text row with ID 7 gives "ID = 7", which lists only that row.
            stepsBindingSource.Filter = (recipeText ? "ID = " : "BC_RECIPE_ID = ") + node.Row["ID"];
            grid.AllowUserToAddRows = false;
            if (ReadOnly) grid.ReadOnly = true;
        }

        public override void SaveChanges()
        {
            base.SaveChanges();
            // The grid commits the cell being typed in to its row first, then the binding source
            // ends the row edit, so the typed value is part of the ended row.
            grid.EndEdit();
            stepsBindingSource.EndEdit();
        }
    }

    /// <summary>A recipe step (BC_STEP_PHASES row): the setpoints of its parameters (BC_STEP_SETPOINTS.VAL).</summary>
    public class DvStepPhase : DvParameterBase
    {
        private readonly BindingSource setpointsBindingSource = new BindingSource();
        private readonly DataGridView grid = new DataGridView { Dock = DockStyle.Fill, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells };

        public DvStepPhase()
        {
            grid.DataSource = setpointsBindingSource;
            Controls.Add(grid);
            grid.BringToFront();
        }

        public override bool CanPrint { get { return true; } }

        public override System.Drawing.Printing.PrintDocument PrintDocument { get { return SeldaRio.Forms.Printing.PrintHelper.PrintDataGridView(grid, Node.Text); } }

        public override void Init(CustomTreeNode node)
        {
            // Setting this first keeps the navigator's Add new from being offered for the
            // setpoints.
            grid.AllowUserToAddRows = false; // before base.Init, which gives a grid that adds rows the navigator's Add new
            base.Init(node);
            setpointsBindingSource.DataSource = batchConfigDataSet;
            setpointsBindingSource.DataMember = "BC_STEP_SETPOINTS";
            setpointsBindingSource.Filter = "BC_STEP_PHASE_ID = " + node.Row["ID"];
            grid.AllowUserToDeleteRows = false;
            // Only the column bound to VAL stays writable, so just setpoint values can be typed.
            foreach (DataGridViewColumn c in grid.Columns) c.ReadOnly = c.DataPropertyName != "VAL";
            if (ReadOnly) grid.ReadOnly = true;
        }

        public override void SaveChanges()
        {
            base.SaveChanges();
            grid.EndEdit();
            setpointsBindingSource.EndEdit();
        }
    }
}
