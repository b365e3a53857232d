/*
 * Lists engineering units in a grid as a DvBase view, showing only the TEXT_0 column of the
 * BC_ENG_UNITS table. Unlike a single-record view, Init binds the grid to the whole config dataset
 * rather than to a node row.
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
	//========================
	public partial class DvEngUnits : DvBase
	//========================
	{
		#region Constructor
		//------------------------------------------------------------
		public DvEngUnits()
		//------------------------------------------------------------
		{
			InitializeComponent();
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
		public override PrintDocument PrintDocument
		//---------------------------------------
		{
			get
			{
				// Only the grid is printed, with the tree node's text as the title.
				return PrintHelper.PrintDataGridView(bC_ENG_UNITSDataGridView, Node.Text);
			}
		}
		// ------------------------------------------------------------
		public override void Init(CustomTreeNode node)
		// ------------------------------------------------------------
		{
			base.Init(node);
			// The designer keeps the BC_ENG_UNITS member, so this binding lists every unit row,
			// whichever node opened the view.
			this.bC_ENG_UNITSBindingSource.DataSource = batchConfigDataSet;
		}
		#endregion
	}
}
