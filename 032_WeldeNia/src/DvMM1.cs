/*
 * Lists the BC_MM rows of one node in a grid. Init binds the source, subscribes to TableNewRow on
 * BC_MM and filters on the node's NO; Cleanup removes that subscription. Each new row gets a NO
 * and the node's NO as BC_PLC_NO.
 */
using System.Data;
using System.Drawing.Printing;
using System.Windows.Forms;
using SeldaRio.Forms.Printing;

namespace WeldeNia
{
  public partial class DvMM : DvBase
  {
    private void BC_MM_TableNewRow( object sender, DataTableNewRowEventArgs e )
    {
      // Setting BC_PLC_NO to the node's NO lets the new row pass the filter set in Init, so it
      // stays in view.
      e.Row["NO"] = ConfigDataSetHelper.GetNextNumber( bC_MMBindingSource, "NO" );
      e.Row["BC_PLC_NO"] = Node.Row["NO"];
    }

    protected override void Cleanup()
    {
      base.Cleanup();
      // A new delegate for the same method equals the one added in Init, so this removes it.
      Node.ConfigDataSet.BC_MM.TableNewRow -= new DataTableNewRowEventHandler( BC_MM_TableNewRow );
    }

    public override bool CanPrint
    {
      get { return true; }
    }

    public override PrintDocument PrintDocument
    {
      get { return PrintHelper.PrintDataGridView( bC_MSGDataGridView, Node.Text ); }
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

      bC_MMBindingSource.DataSource = batchConfigDataSet;
      Node.ConfigDataSet.BC_MM.TableNewRow += new DataTableNewRowEventHandler( BC_MM_TableNewRow );
      // With a node NO of 7 the filter reads "BC_PLC_NO = 7", so only that node's rows show.
      bC_MMBindingSource.Filter = string.Format( "BC_PLC_NO = {0}", Node.Row["NO"] );
    }

    protected override bool isControlModuleList { get { return true; } }

    public DvMM()
    {
      InitializeComponent();

      // The three text columns are titled with the cultures' native names; the third column shows
      // TEXT_2.
      tEXT0DataGridViewTextBoxColumn.HeaderText = LanguageHelper.SystemCulture0.NativeName;
      tEXT1DataGridViewTextBoxColumn.HeaderText = LanguageHelper.SystemCulture1.NativeName;
      tEXT3DataGridViewTextBoxColumn.HeaderText = LanguageHelper.SystemCulture2.NativeName;
    }
  }
}
