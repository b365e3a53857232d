/*
 * Binds a numeric parameter row to editable text boxes for minimum, maximum, default value and
 * format, and to a drop-down of engineering units drawn from BC_ENG_UNITS.
 */
using System.Data;
using System.Windows.Forms;

using SeldaRio.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    public partial class DvParam_Value : UserControl
    {
        #region constructors
        public DvParam_Value()
        {
            InitializeComponent();
        }
		public DvParam_Value(BatchConfigDataSet Ds, DataRow Row)
        {
            InitializeComponent();

            this.bCENGUNITSBindingSource.DataSource = Ds;
            this.bCENGUNITSBindingSource.DataMember = "BC_ENG_UNITS";
            this.bC_ENG_UNIT_TEXTComboBox.DataSource = this.bCENGUNITSBindingSource;
            // TEXT_0 serves as both value and display, so the row's BC_ENG_UNIT_TEXT column stores
            // the unit text itself rather than a key. The three unit labels are bound to that same
            // column and show the text.
            this.bC_ENG_UNIT_TEXTComboBox.ValueMember = "TEXT_0";
            this.bC_ENG_UNIT_TEXTComboBox.DisplayMember = "TEXT_0";
            this.bC_ENG_UNIT_TEXTComboBox.DataBindings.Add("SelectedValue", Row, "BC_ENG_UNIT_TEXT");
            this.labelUoM1.DataBindings.Add("Text", Row, "BC_ENG_UNIT_TEXT");
            this.labelUoM2.DataBindings.Add("Text", Row, "BC_ENG_UNIT_TEXT");
            this.labelUoM3.DataBindings.Add("Text", Row, "BC_ENG_UNIT_TEXT");
            this.mIN_VALTextBox.DataBindings.Add("Text", Row, "MIN_VAL");
            this.mAX_VALTextBox.DataBindings.Add("Text", Row, "MAX_VAL");
            this.vALTextBox.DataBindings.Add("Text", Row, "VAL");
            this.textBoxFormat.DataBindings.Add("Text", Row, "FORMAT");
        }
        #endregion
    }
}
