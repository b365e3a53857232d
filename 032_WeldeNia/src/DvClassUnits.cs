/*
 * Lists the units belonging to one class node in a grid where rows can't be added or deleted, and
 * lets that grid be printed. The constructor relabels the three text columns with culture names
 * and points both lookup combos at the language field. Init then rebinds the three binding sources
 * to the dataset and filters units by the node's NO.
 */
using System;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia {
    public partial class DvClassUnits {
        public override bool CanPrint {
            get { return true; }
        }

        public override System.Drawing.Printing.PrintDocument PrintDocument {
            get {
                // Each read builds a print document from the grid as shown now, titled with the
                // node's text.
                return SeldaRio.Forms.Printing.PrintHelper.PrintDataGridView(bC_UNITSDataGridView, Node.Text);
            }
        }

        #region COMMONS

        public DvClassUnits() {
            InitializeComponent();
            //
            // init column headers based on current culture
            //
            dataGridViewTextBoxColumn4.HeaderText = LanguageHelper.SystemCulture0.NativeName;
            dataGridViewTextBoxColumn5.HeaderText = LanguageHelper.SystemCulture1.NativeName;
            dataGridViewTextBoxColumn6.HeaderText = LanguageHelper.SystemCulture2.NativeName;

            // Lookup combos show the active language's text column instead of the designer's
            // TEXT_0.
            dataGridViewTextBoxColumn2.DisplayMember = LanguageHelper.LanguageFieldName;
            BC_PLC_NO.DisplayMember = LanguageHelper.LanguageFieldName;
        }

        protected override void Cleanup() {
            base.Cleanup();
        }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion COMMONS

        #region DATA

        public override void Init(CustomTreeNode node) {
            base.Init(node);
            
            bC_UNITSBindingSource.DataSource = batchConfigDataSet;
            bCCLASSESBindingSource.DataSource = batchConfigDataSet;
            bCPLCBindingSource.DataSource = batchConfigDataSet;

            // For a node whose NO is 7, the filter becomes "BC_CLASS_NO = 7", so only that class's
            // units appear.
            bC_UNITSBindingSource.Filter = String.Format("BC_CLASS_NO = {0}", Node.Row["NO"]);

            Navigator.Enabled = false;
        }

        #endregion DATA

        private void bCCLASSESBindingSource_BindingComplete(object sender, BindingCompleteEventArgs e) {
            // Column widths are refitted once class binding completes, so the looked-up class
            // names fit.
            bC_UNITSDataGridView.AutoResizeColumns();
        }
    }
}
