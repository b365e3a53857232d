/*
 * Edits an enumeration-typed parameter row with two drop-downs. The first lists the data set's
 * BC_ENUMS table and writes the chosen NO into the row's BC_ENUM_NO. The second lists BC_ENUM_VALS
 * and writes the chosen default into the row's VAL. Changing the first selection narrows the
 * second list, through a binding-source filter, to the values of that enumeration.
 */
using System;
using System.Data;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    public partial class DvParam_Enumeration : UserControl
    {
		#region constructors
		public DvParam_Enumeration()
        {
            InitializeComponent();
        }
        public DvParam_Enumeration(BatchConfigDataSet Ds, DataRow Row)
        {
            InitializeComponent();

            this.bCENUMSBindingSource.DataSource = Ds;
            this.bCENUMSBindingSource.DataMember = "BC_ENUMS";
            this.bC_ENUM_VALSBindingSource.DataSource = Ds;
            this.bC_ENUM_VALSBindingSource.DataMember = "BC_ENUM_VALS";
            
            // configure enumeration combo
            this.bC_ENUM_NOComboBox.ValueMember = "NO";
            this.bC_ENUM_NOComboBox.DisplayMember = LanguageHelper.LanguageFieldName;
            this.bC_ENUM_NOComboBox.DataBindings.Add("SelectedValue", Row, "BC_ENUM_NO");
            // DataSource is assigned after ValueMember, DisplayMember and the row binding, so the
            // list fills with its columns already known and then takes its selection from
            // BC_ENUM_NO.
            this.bC_ENUM_NOComboBox.DataSource = bCENUMSBindingSource;
            // configure default value combo
            this.vALComboBox.ValueMember = "VAL";
            this.vALComboBox.DisplayMember = LanguageHelper.LanguageFieldName; 
            this.vALComboBox.DataBindings.Add("SelectedValue", Row, "VAL");
            this.vALComboBox.DataSource = this.bC_ENUM_VALSBindingSource;
        }
        #endregion

		#region -Events-
		/// <summary>
		/// A selected NO of 3 gives the filter "BC_ENUM_NO = 3". A null selection returns early and
		/// keeps whatever filter was set before.
		/// </summary>
		private void bC_ENUM_NOComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.bC_ENUM_NOComboBox.SelectedValue == null) return;
            string filter = string.Format("BC_ENUM_NO = {0}", this.bC_ENUM_NOComboBox.SelectedValue);
            this.bC_ENUM_VALSBindingSource.Filter = filter;
        }
        #endregion
    }
}
