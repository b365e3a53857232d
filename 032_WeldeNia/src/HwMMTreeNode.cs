/*
 * Groups one PLC's BC_MM rows: its row is read as a BC_PLCS row, and each BC_MM row with that PLC
 * NO, sorted by NO, becomes a HwControlModuleTreeNode.
 */
using System.Data;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    public class HwMMTreeNode : CustomTreeNode
    {
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            var pt_plc = (BatchConfigDataSet.BC_PLCSRow)Row;

            TableToNodes(Data.BC_MM.Select("BC_PLC_NO = " + pt_plc.NO.ToString(), "NO"), typeof(HwControlModuleTreeNode));
        }

        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvMM);
        }
    }
}
