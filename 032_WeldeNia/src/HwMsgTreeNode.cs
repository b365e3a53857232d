/*
 * Tree node under a PLC row whose children are the BC_MSG rows of that PLC, ordered by NO, each
 * shown as a HwControlModuleTreeNode.
 */
using System.Linq;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
	public class HwMsgTreeNode : CustomTreeNode
	{
		protected override void CreateSubNodes()
		{
			base.CreateSubNodes();
			BatchConfigDataSet.BC_PLCSRow PlcRow = (BatchConfigDataSet.BC_PLCSRow)Row;
			TableToNodes(Data.BC_MSG.Select("BC_PLC_NO = " + PlcRow.NO.ToString(), "NO"), typeof(HwControlModuleTreeNode));
		}
		public override void Init(string Text, System.Data.DataRow Row)
		{
			base.Init(Text, Row);
			DetailViewType = typeof(DvMsg);
		}
	}
}
