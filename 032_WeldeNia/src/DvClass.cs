/*
 * Shows and edits a single BC_CLASSES record as a DvBase view: a read-only NO box and three text
 * boxes bound to TEXT_0, TEXT_1 and TEXT_2. The constructor builds the designer controls, then
 * captions the three text labels with language names. Init points the shared binding source at the
 * tree node's row, and printing renders the whole control.
 */
using SeldaRio.BatchXpert;
using SeldaRio.BatchXpert.Utils;
using SeldaRio.Forms;
using System.Drawing.Printing;
using System.Data.SqlClient;
using System.Windows.Forms;
using SeldaRio.Forms.Printing;

namespace WeldeNia
{
	public partial class DvClass : DvBase
	{

		#region Constructor
		//------------------------------------------------------------
		public DvClass()
		//------------------------------------------------------------
		{
			InitializeComponent();
			// The captions come from LanguageHelper's three system cultures, so each box is
			// labelled with the language name of its text column rather than a fixed resource
			// string.
			labelText0.Text = LanguageHelper.SystemCulture0.NativeName;
			labelText1.Text = LanguageHelper.SystemCulture1.NativeName;
			labelText2.Text = LanguageHelper.SystemCulture2.NativeName;
		}
		#endregion

		#region Protected methods

		// ------------------------------------------------------------
		protected override void Dispose(bool disposing)
		// ------------------------------------------------------------
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}


		#endregion

		#region DvBase
		public override bool CanPrint
		{
			get { return true; }
		}
		//---------------------------------------
		public override PrintDocument PrintDocument
		//---------------------------------------
		{
			get 
			{
				// The whole control is printed, not only its data, and the tree node's text
				// becomes the printout title.
				return PrintHelper.PrintControl(this, Node.Text); 
			}
		}
		//------------------------------------------------------------
		public override void Init(CustomTreeNode node)
		//------------------------------------------------------------
		{
			base.Init(node);
			// This replaces the designer's binding to the dataset table, so the text boxes show
			// and edit only the row held by this tree node.
			this.bC_CLASSESBindingSource.DataSource = node.Row;
		}
		#endregion
	}
}
