/*
 * Shows and edits one BC_ACT row, with its maintenance counters and two IO address fields bound
 * through bc_BindingSource; Init points that source at the node's row.
 */
using System.Drawing.Printing;
using System.Windows.Forms;

using WeldeNia;
using SeldaRio.Forms.Printing;

namespace WeldeNia
{
  public partial class DvDetailAct : DvDetailDigitalWithIO
  {
    public DvDetailAct()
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
        // The control's Text is taken from the node before PrintControl receives the control.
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
      // Replacing the designer's data set source with node.Row makes the bound fields show and
      // edit just this row.
      bc_BindingSource.DataSource = node.Row;
    }
  }
}
