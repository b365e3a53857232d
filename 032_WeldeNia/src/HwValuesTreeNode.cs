/*
 * Tree node under a PLC row that lists that PLC's BC_VALUES rows as HwControlModuleTreeNode
 * children, with DvValues as its detail view.
 */
using System.Linq;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    public class HwValuesTreeNode : CustomTreeNode
    {
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            // Only rows whose BC_PLC_NO equals this PLC's NO are shown, sorted by NO.
            BatchConfigDataSet.BC_PLCSRow PlcRow = (BatchConfigDataSet.BC_PLCSRow)Row;
            TableToNodes(Data.BC_VALUES.Select("BC_PLC_NO = " + PlcRow.NO.ToString(), "NO"), typeof(HwControlModuleTreeNode));
        }

        public override void Init(string Text, System.Data.DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvValues);
        }

    }
}
