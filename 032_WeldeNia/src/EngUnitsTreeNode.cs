/*
 * Tree node that opens the engineering-units detail view after base initialization.
 */
using System.Data;

namespace WeldeNia
{
	public class EngUnitsTreeNode : CustomTreeNode
	{
		public override void Init(string Text, DataRow Row)
		{
			base.Init(Text, Row);
			this.DetailViewType = typeof(DvEngUnits);
		}
	}
}
