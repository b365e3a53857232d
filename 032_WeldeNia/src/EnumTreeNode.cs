/*
 * Tree node for one enumeration row, using the enumeration detail view.
 */
using System.Data;

namespace WeldeNia
{
	public class EnumTreeNode : CustomTreeNode
	{
		public override void Init(string Text, DataRow Row)
		{
			base.Init(Text, Row);
			this.DetailViewType = typeof(DvEnum);
		}
	}
}
