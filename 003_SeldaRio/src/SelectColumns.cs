/*
 * Lets the user show or hide the columns of a DataGridView through a checked list. When the form
 * loads, each column becomes a list item labelled with its header text, with the column object in
 * the item's Tag and its check box set from the column's visibility. Checking or unchecking an
 * item changes that column's Visible property at once. The OK button only closes the form, so
 * changes take effect as they are made, not on confirmation.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio
{

    [DesignerGenerated()]
    public class SelectColumns : Form
    {
        public SelectColumns()
        {
            Load += SelectColumns_Load;
            InitializeComponent();
        }

        /// <summary>
        /// The grid given here is the one whose columns are listed and changed; the parameterless
        /// constructor leaves it unset.
        /// </summary>
        public SelectColumns(DataGridView datagridview)
        {
            Load += SelectColumns_Load;
            InitializeComponent();
            _DGV = datagridview;
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SelectColumns));
            ListView = new ListView();
            ButtonOK = new Button();
            SuspendLayout();
            ListView.CheckBoxes = true;
            resources.ApplyResources(ListView, "ListView");
            ListView.Name = "ListView";
            ListView.UseCompatibleStateImageBehavior = false;
            ListView.View = View.List;
            resources.ApplyResources(ButtonOK, "ButtonOK");
            ButtonOK.Name = "ButtonOK";
            ButtonOK.UseVisualStyleBackColor = true;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(ButtonOK);
            Controls.Add(ListView);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "SelectColumns";
            ResumeLayout(false);
        }

        internal virtual ListView ListView
        {
            get
            {
                return _ListView;
            }

            // Detaches the ItemChecked handler from any previous list before attaching it to the
            // new one, so the handler is never subscribed twice.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ItemCheckedEventHandler value2 = new ItemCheckedEventHandler(ListView_ItemChecked);
                if (_ListView != null)
                {
                    _ListView.ItemChecked -= value2;
                }

                _ListView = value;
                if (_ListView != null)
                {
                    _ListView.ItemChecked += value2;
                }
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [AccessedThroughProperty("ListView")]
        private ListView _ListView;
        internal virtual Button ButtonOK
        {
            get
            {
                return _ButtonOK;
            }

            // Same detach-then-attach pattern, for the OK button's Click handler.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value2 = new EventHandler(ButtonOK_Click);
                if (_ButtonOK != null)
                {
                    _ButtonOK.Click -= value2;
                }

                _ButtonOK = value;
                if (_ButtonOK != null)
                {
                    _ButtonOK.Click += value2;
                }
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [AccessedThroughProperty("ButtonOK")]
        private Button _ButtonOK;
        private DataGridView _DGV;

        /// <summary>
        /// Clears the list first, so each load rebuilds it from the grid's current columns.
        /// </summary>
        private void InitView()
        {
            ListView.Items.Clear();
            foreach (DataGridViewColumn col in _DGV.Columns)
            {
                ListViewItem item = ListView.Items.Add(col.HeaderText);
                // Tag is set before Checked. If setting Checked raises ItemChecked here, the
                // handler can already find the column, and it only writes back the column's
                // current visibility.
                item.Tag = col;
                item.Checked = col.Visible;
            }
        }

        private void SelectColumns_Load(object sender, EventArgs e)
        {
            InitView();
        }

        private void ListView_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            // An item with no Tag casts to null and is ignored below.
            var col = (DataGridViewColumn)e.Item.Tag;
            if (col == null)
            {
            }
            else
            {
                col.Visible = e.Item.Checked;
            }
        }

        private void ButtonOK_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
