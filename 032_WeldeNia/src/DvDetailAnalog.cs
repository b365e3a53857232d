/*
 * Shows and edits one BC_AIN row: FORMAT is bound through bc_BindingSource, and the unit drop-down
 * lists BC_ENG_UNITS, showing and returning TEXT_0. Init points the source at the node's row.
 */
using System.Drawing.Printing;
using System.Windows.Forms;
using SeldaRio.Forms.Printing;
using SeldaRio.BatchXpert;

namespace WeldeNia
{
  public partial class DvDetailAnalog : DvDetailDigital
  {
    public DvDetailAnalog()
    {
      InitializeComponent();
    }

    public override bool CanPrint
    {
      get { return true; }
    }

    public override PrintDocument PrintDocument
    {
      get
      {
        Text = Node.Text;
        return PrintHelper.PrintControl( this );
      }
    }

    protected override void Dispose( bool disposing )
    {
      if ( disposing && ( components != null ) )
      {
        components.Dispose();
      }
      base.Dispose( disposing );
    }

    public override void Init( CustomTreeNode node )
    {
      base.Init( node );
      // This comes before the unit binding, so BC_ENG_UNIT_TEXT is read from this row and not from
      // the designer's data set.
      bc_BindingSource.DataSource = node.Row;
      // The unit is bound here, once the list is set, as the property view's lists are.
      this.comboBox1.DataBindings.Add(new System.Windows.Forms.Binding("SelectedValue", this.bc_BindingSource, "BC_ENG_UNIT_TEXT", true));
    }
  }
}
