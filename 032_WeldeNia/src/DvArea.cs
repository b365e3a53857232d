/*
 * Shows one area row for editing on the first tab and lists the class rows of that area in a grid
 * on the second tab, labelling each text field and column with a system culture's native name.
 * Init binds the area fields to the node's row and filters and sorts the class rows by the area
 * number. It also subscribes to new rows of the class table so they are numbered and linked to
 * this area, and Cleanup removes that subscription.
 */
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Data;
using SeldaRio.Forms.Printing;
namespace WeldeNia {
    public partial class DvArea : DvBase {

        public override bool CanPrint {
            get {
                return true;
            }
        }

        public override PrintDocument PrintDocument {
            get {
                return PrintHelper.PrintControl(this, Node.Text);
            }
        }


        public DvArea() {
            InitializeComponent();

            // The TEXT_0, TEXT_1 and TEXT_2 fields bound in the designer are labelled in the same
            // order as system cultures 0, 1 and 2.
            labelText0.Text = LanguageHelper.SystemCulture0.NativeName;
            labelText1.Text = LanguageHelper.SystemCulture1.NativeName;
            labelText2.Text = LanguageHelper.SystemCulture2.NativeName;

            dataGridViewTextBoxColumn3.HeaderText = LanguageHelper.SystemCulture0.NativeName;
            dataGridViewTextBoxColumn4.HeaderText = LanguageHelper.SystemCulture1.NativeName;
            dataGridViewTextBoxColumn5.HeaderText = LanguageHelper.SystemCulture2.NativeName;

        }

        public override void Init(CustomTreeNode node) {
            base.Init(node);
            bC_AREASBindingSource.DataSource = node.Row;
            bC_CLASSESBindingSource.DataSource = batchConfigDataSet;
            bC_CLASSESBindingSource.Sort = "NO";
            Node.ConfigDataSet.BC_CLASSES.TableNewRow += BC_CLASSES_TableNewRow;
            // Only classes of this area are listed: an area with NO 3 gives the filter "BC_AREA_NO
            // = 3".
            bC_CLASSESBindingSource.Filter = string.Format("BC_AREA_NO = {0}", Node.Row["NO"]);
        }

        /// <summary>
        /// The handler is on the table, so it fires for every row created in BC_CLASSES while
        /// subscribed. It numbers the row through GetNextNumber and gives it this area's NO, which
        /// keeps the row inside the grid's filter.
        /// </summary>
        void BC_CLASSES_TableNewRow(object sender, DataTableNewRowEventArgs e) {
            e.Row["NO"] = ConfigDataSetHelper.GetNextNumber(e.Row.Table, "NO");
            e.Row["BC_AREA_NO"] = Node.Row["NO"];
        }

        protected override void Cleanup() {

            base.Cleanup();

            // Without this, a closed view would still stamp its area number on class rows created
            // later.
            Node.ConfigDataSet.BC_CLASSES.TableNewRow -= BC_CLASSES_TableNewRow;
        } 
    }
}
