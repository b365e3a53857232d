using System.Data;
using System.Drawing.Printing;
using System.Windows.Forms;
using SeldaRio.Forms.Printing;

namespace WeldeNia
{
    /// <summary>
    /// A detail view that lists the rows of one table in a grid, filtered to the selected node; new rows get
    /// the next free number and the node's key.
    /// </summary>
    public class DvGrid : DvBase
    {
        protected readonly BindingSource gridBindingSource = new BindingSource();
        protected readonly DataGridView grid = new DataGridView { Dock = DockStyle.Fill };
        private DataTable table;

        public DvGrid()
        {
            grid.DataSource = gridBindingSource;
            Controls.Add(grid);
            grid.BringToFront();
        }

        /// <summary>The listed table; by default the one of the control-module group node.</summary>
        protected virtual string TableName { get { return ((HwModuleGroupTreeNode)Node).Table.TableName; } }

        /// <summary>The row filter; by default the rows of the node's controller.</summary>
        protected virtual string Filter { get { return "BC_PLC_NO = " + Node.Row["NO"]; } }

        /// <summary>Fills the keys of a row added in the grid.</summary>
        protected virtual void OnNewRow(DataRow row)
        {
            row["NO"] = ConfigDataSetHelper.GetNextNumber(gridBindingSource, "NO");
            if (row.Table.Columns.Contains("BC_PLC_NO")) row["BC_PLC_NO"] = Node.Row["NO"];
        }

        public override bool CanPrint { get { return true; } }

        public override PrintDocument PrintDocument { get { return PrintHelper.PrintDataGridView(grid, Node.Text); } }

        public override void Init(CustomTreeNode node)
        {
            base.Init(node);
            table = batchConfigDataSet.Tables[TableName];
            gridBindingSource.DataSource = batchConfigDataSet;
            gridBindingSource.DataMember = TableName;
            gridBindingSource.Filter = Filter;
            table.TableNewRow += Table_TableNewRow;
            grid.AutoResizeColumns();
        }

        /// <summary>Sizes the columns to the shown cells once the grid shows its rows (before, Mono has no cells to measure).</summary>
        protected override void OnLoad(System.EventArgs e)
        {
            base.OnLoad(e);
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
        }

        private void Table_TableNewRow(object sender, DataTableNewRowEventArgs e)
        {
            OnNewRow(e.Row);
        }

        public override void SaveChanges()
        {
            if (ReadOnly) return;
            grid.EndEdit();
            gridBindingSource.EndEdit();
        }

        protected override void Cleanup()
        {
            base.Cleanup();
            if (table != null) table.TableNewRow -= Table_TableNewRow;
        }
    }

    /// <summary>The control modules of one group of a controller (analog/digital inputs, switches, counters).</summary>
    public class DvModuleList : DvGrid { }

    public class DvAct : DvGrid { protected override string TableName { get { return "BC_ACT"; } } }

    public class DvMsg : DvGrid { protected override string TableName { get { return "BC_MSG"; } } }

    public class DvPID : DvGrid { protected override string TableName { get { return "BC_PID"; } } }

    public class DvValues : DvGrid { protected override string TableName { get { return "BC_VALUES"; } } }

    public class DvModuleX : DvGrid { protected override string TableName { get { return "BC_MODULX"; } } }

    public class DvFrequenceConverter : DvGrid { protected override string TableName { get { return "BC_FC"; } } }

    /// <summary>The operator stations (BC_STATIONS).</summary>
    public class DvBxStation : DvGrid
    {
        protected override string TableName { get { return "BC_STATIONS"; } }
        protected override string Filter { get { return null; } }
        protected override void OnNewRow(DataRow row) { row["ID"] = ConfigDataSetHelper.GetNextNumber(row.Table, "ID"); }
    }

    /// <summary>The project information entries (PROJECT_INFORMATION).</summary>
    public class DvProjectInformation : DvGrid
    {
        protected override string TableName { get { return "PROJECT_INFORMATION"; } }
        protected override string Filter { get { return null; } }
        // the KEY is the user's to enter
        protected override void OnNewRow(DataRow row) { }
    }

    /// <summary>The enumerations (BC_ENUMS).</summary>
    public class DvEnums : DvGrid
    {
        protected override string TableName { get { return "BC_ENUMS"; } }
        protected override string Filter { get { return null; } }
        protected override void OnNewRow(DataRow row) { row["NO"] = ConfigDataSetHelper.GetNextNumber(row.Table, "NO"); }
    }

    /// <summary>The recipes of a class (BC_RECIPES); the node's row is the class.</summary>
    public class DvRecipes : DvGrid
    {
        protected override string TableName { get { return "BC_RECIPES"; } }
        protected override string Filter { get { return "BC_CLASS_NO = " + Node.Row["NO"]; } }
        protected override void OnNewRow(DataRow row)
        {
            row["ID"] = ConfigDataSetHelper.GetNextNumber(row.Table, "ID");
            row["BC_CLASS_NO"] = Node.Row["NO"];
        }
    }

    /// <summary>One unit (BC_UNITS row): all its fields in one grid row.</summary>
    public class DvDetailUnit : DvGrid
    {
        protected override string TableName { get { return "BC_UNITS"; } }
        protected override string Filter { get { return string.Format("BC_PLC_NO = {0} AND NO = {1}", Node.Row["BC_PLC_NO"], Node.Row["NO"]); } }
        public override void Init(CustomTreeNode node)
        {
            grid.AllowUserToAddRows = false; // before base.Init, which gives a grid that adds rows the navigator's Add new
            base.Init(node);
        }
    }
}
