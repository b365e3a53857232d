/*
 * Shows the BC_AREAS rows in an editable grid whose three text columns are titled with the native
 * names of three system cultures. Init binds the grid's source to batchConfigDataSet sorted by NO
 * and hooks new-row events on the node's config data set; Cleanup unhooks them. The grid can be
 * printed under the node's text.
 */
using System.Data;
using System.Drawing.Printing;
using System.Windows.Forms;

using SeldaRio.Forms.Printing;

namespace WeldeNia {
    /// <summary>
    /// Grid view for editing the areas.
    /// </summary>
    public partial class DvAreas : WeldeNia.DvBase {
        #region Constructors

        /// <summary>
        /// Default Constructor
        /// </summary>
        public DvAreas()
        {
            this.InitializeComponent();

            tEXT0DataGridViewTextBoxColumn.HeaderText = LanguageHelper.SystemCulture0.NativeName;
            tEXT1DataGridViewTextBoxColumn.HeaderText = LanguageHelper.SystemCulture1.NativeName;
            tEXT2DataGridViewTextBoxColumn.HeaderText = LanguageHelper.SystemCulture2.NativeName;
        }


        #endregion // Constructors

        #region DvBase overrides
        public override bool CanPrint {
            get { return true; }
        }

        public override PrintDocument PrintDocument {
            get { return PrintHelper.PrintDataGridView(this.bC_AREASDataGridView, this.Node.Text); }
        }
        #endregion // DvBase overrides

        private void BC_AREAS_TableNewRow(object sender, System.Data.DataTableNewRowEventArgs e) {
            // Each new row gets its NO from GetNextNumber over the table's NO column, so the
            // read-only NO column is never left for the user to fill.
            e.Row["NO"] = ConfigDataSetHelper.GetNextNumber(e.Row.Table, "NO");
        }

        protected override void Cleanup() {
            base.Cleanup();

            // Removes the handler added in Init; otherwise the table keeps a reference to this
            // view and keeps numbering rows for it.
            this.Node.ConfigDataSet.BC_AREAS.TableNewRow -= BC_AREAS_TableNewRow;
        }

        public override void Init(CustomTreeNode node) {
            base.Init(node);

            this.bC_AREASBindingSource.DataSource = this.batchConfigDataSet;
            // Sorting by NO keeps rows in number order whatever order they were added in.
            this.bC_AREASBindingSource.Sort = "NO";
            this.Node.ConfigDataSet.BC_AREAS.TableNewRow += new DataTableNewRowEventHandler(BC_AREAS_TableNewRow);

       }

        private void bC_AREASBindingSource_BindingComplete(object sender, BindingCompleteEventArgs e) {
            // Refits the column widths each time a binding completes, so changed text stays fully
            // visible.
            this.bC_AREASDataGridView.AutoResizeColumns();
        }
    }
}
