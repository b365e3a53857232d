using System;
using System.ComponentModel;
using System.Data;
using System.Drawing.Printing;
using System.Reflection;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    /// <summary>
    /// Base of every detail view: a UserControl that edits the rows behind one tree node.
    /// </summary>
    public class DvBase : UserControl
    {
        protected BatchConfigDataSet batchConfigDataSet = new BatchConfigDataSet();
        protected BindingNavigator Navigator = new BindingNavigator(true) { Dock = DockStyle.Top, Visible = false };
        private CustomTreeNode _Node;

        public DvBase()
        {
            Controls.Add(Navigator);
        }

        public CustomTreeNode Node { get { return _Node; } }

        public virtual bool CanPrint { get { return false; } }

        public virtual PrintDocument PrintDocument { get { return null; } }

        public virtual RibbonPanel[] EditRibbonPanels { get { return null; } }

        public virtual RibbonTab RibbonTab { get { return null; } }

        protected virtual bool isControlModuleList { get { return false; } }

        /// <summary>True while the logged-in user lacks the right for the node's type.</summary>
        public bool ReadOnly { get; private set; }

        /// <summary>
        /// Binds the view to the node's data set (binding sources that still point at the designer's empty
        /// data set follow it) and locks the editors when the user may not edit this node type.
        /// </summary>
        public virtual void Init(CustomTreeNode node)
        {
            _Node = node;
            BatchConfigDataSet designerDataSet = batchConfigDataSet;
            batchConfigDataSet = node.ConfigDataSet;
            foreach (BindingSource bs in GetBindingSources())
            {
                if (bs.DataSource == designerDataSet) bs.DataSource = batchConfigDataSet;
            }
            UseNavigatorForNewRows(this);
            ReadOnly = !node.CanEdit();
            if (ReadOnly)
            {
                foreach (Control c in Controls) Lock(c);
                ControlAdded += (s, e) => Lock(e.Control);
            }
        }

        /// <summary>Makes the control and its children (also those added later, e.g. value editors) read-only.</summary>
        private static void Lock(Control c)
        {
            if (c is TextBoxBase) ((TextBoxBase)c).ReadOnly = true;
            else if (c is DataGridView)
            {
                var grid = (DataGridView)c;
                grid.ReadOnly = true;
                grid.AllowUserToAddRows = false;
                grid.AllowUserToDeleteRows = false;
            }
            else if (c is ComboBox || c is CheckBox || c is NumericUpDown || c is ButtonBase || c is ToolStrip || c is DateTimePicker)
                c.Enabled = false;
            else
            {
                foreach (Control child in c.Controls) Lock(child);
                c.ControlAdded += (s, e) => Lock(e.Control);
            }
        }

        /// <summary>
        /// Mono's grid stores a blank row when its own new row is entered and leaves the typed one unsaved: a grid
        /// that would have one gets the navigator, bound to its rows, whose Add new adds the row to type into.
        /// </summary>
        private void UseNavigatorForNewRows(Control parent)
        {
            foreach (Control c in parent.Controls)
            {
                var grid = c as DataGridView;
                if (grid == null) UseNavigatorForNewRows(c);
                else if (grid.AllowUserToAddRows && grid.DataSource is BindingSource)
                {
                    var bs = (BindingSource)grid.DataSource;
                    grid.AllowUserToAddRows = false;
                    Navigator.BindingSource = bs;
                    Navigator.Visible = true;
                    // an added row joins its table as soon as a cell of it is written, not only once it is left: until
                    // then the data set has no changes, so Commit stays disabled
                    grid.CellEndEdit += (s, e) => { if (bs.Current is DataRowView && ((DataRowView)bs.Current).IsNew) bs.EndEdit(); };
                    // Mono's list reports an added row a second time once it is ended, and the grid then shows an
                    // extra empty row until it is reset (which moves its current cell to the first column: it is put back)
                    bs.ListChanged += (s, e) =>
                    {
                        if (e.ListChangedType == ListChangedType.ItemAdded && grid.IsHandleCreated && bs[e.NewIndex] is DataRowView && !((DataRowView)bs[e.NewIndex]).IsNew)
                            grid.BeginInvoke((MethodInvoker)(() => { var cell = grid.CurrentCellAddress; bs.ResetBindings(false); if (cell.Y >= 0) grid.CurrentCell = grid[cell.X, cell.Y]; }));
                    };
                }
            }
        }

        private BindingSource[] GetBindingSources()
        {
            var list = new System.Collections.Generic.List<BindingSource>();
            for (Type t = GetType(); t != typeof(DvBase).BaseType; t = t.BaseType)
            {
                foreach (FieldInfo f in t.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
                {
                    if (typeof(BindingSource).IsAssignableFrom(f.FieldType) && f.GetValue(this) != null)
                        list.Add((BindingSource)f.GetValue(this));
                }
            }
            return list.ToArray();
        }

        /// <summary>Writes pending edits of the bound controls into the data set.</summary>
        public virtual void SaveChanges()
        {
            if (ReadOnly) return;
            Validate();
            // The focused editor has not been left yet, so its value may not have reached the row (Mono's
            // Validate does not push it).
            Control active = ActiveControl;
            while (active is ContainerControl && ((ContainerControl)active).ActiveControl != null) active = ((ContainerControl)active).ActiveControl;
            if (active != null)
            {
                foreach (Binding binding in active.DataBindings) binding.WriteValue();
            }
            foreach (BindingSource bs in GetBindingSources())
            {
                try { bs.EndEdit(); }
                catch (Exception ex) { MessageBox.Show(ex.Message); }
            }
        }

        protected void ResetBindingSources()
        {
            foreach (BindingSource bs in GetBindingSources()) bs.ResetBindings(false);
        }

        /// <summary>Unhooks the view from the data set; runs once when the view is disposed.</summary>
        protected virtual void Cleanup()
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && _Node != null)
            {
                Cleanup();
                _Node = null;
            }
            base.Dispose(disposing);
        }
    }
}
