/*
 * Tree node for the collection of areas. It builds one AreaTreeNode child per BC_AREAS row, sorted
 * by the current language column, and accepts only a dropped AreaTreeNode, importing its area row
 * into this node's config data set.
 */
using System.Linq;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;

namespace WeldeNia
{
    public class AreasTreeNode : CustomTreeNode
    {
		public override bool AcceptsNode(CustomTreeNode srcn)
		{
			// The type must match exactly, so subclasses of AreaTreeNode are refused.
			return (srcn.GetType() == typeof(AreaTreeNode));
		}

		public override void CopyNode(CustomTreeNode srcn, CustomTreeNode destn)
		{
			BatchConfigDataSet.BC_AREASRow AreaRow = (BatchConfigDataSet.BC_AREASRow)srcn.Row;
			BatchConfigImporter imp = new BatchConfigImporter(ConfigDataSet);
			imp.ImportBatchArea(AreaRow);
		}

        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            if (Data == null)
                return;
            System.Data.DataRow[] DataRows = Data.BC_AREAS.Select(null, LanguageHelper.LanguageFieldName);
            TableToNodes(DataRows, typeof(AreaTreeNode));
        }

        public override void Init(string Text, System.Data.DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvAreas);
        }
    }
}
