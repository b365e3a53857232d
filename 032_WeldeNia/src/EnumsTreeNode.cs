/*
 * Parent node for all enumerations: it lists one EnumTreeNode per BC_ENUMS row sorted by NO,
 * accepts only enumeration nodes, and imports a copied one into its own dataset.
 */
using System.Data;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;

namespace WeldeNia
{
	public class EnumsTreeNode : CustomTreeNode
	{
		public override bool AcceptsNode(CustomTreeNode srcn)
		{
			return srcn.GetType() == typeof(EnumTreeNode);
		}


		/// <summary>
		/// destn is ignored, and the source node's enumeration row is imported into this node's
		/// dataset.
		/// </summary>
		public override void CopyNode(CustomTreeNode srcn, CustomTreeNode destn)
		{
			var importer = new BatchConfigImporter(ConfigDataSet);
			importer.ImportEnumeration((BatchConfigDataSet.BC_ENUMSRow)srcn.Row);
		}


		protected override void CreateSubNodes()
		{
			base.CreateSubNodes();
			if (this.Data == null) return;
			TableToNodes(Data.BC_ENUMS.Select(null, "NO"), typeof(EnumTreeNode));
		}

		public override void Init(string Text, DataRow Row)
		{
			base.Init(Text, Row);
			this.DetailViewType = typeof(DvEnums);
		}
	}
}
