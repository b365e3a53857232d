/*
 * Tree node under a PLC row that lists that PLC's BC_MODULX rows as HwControlModuleTreeNode
 * children, with DvModuleX as its detail view.
 */
using System.Linq;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    public class HwModuleXTreeNode : CustomTreeNode
    {
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            BatchConfigDataSet.BC_PLCSRow PlcRow = (BatchConfigDataSet.BC_PLCSRow)Row;
            // Rows are filtered on this PLC's NO and sorted by their own NO.
            TableToNodes(Data.BC_MODULX.Select("BC_PLC_NO = " + PlcRow.NO.ToString(), "NO"), typeof(HwControlModuleTreeNode));
        }
        public override void Init(string Text, System.Data.DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvModuleX);
        }
    }
}
