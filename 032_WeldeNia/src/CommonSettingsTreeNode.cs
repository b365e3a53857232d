/*
 * Fills a settings node with five fixed child nodes in a set order, each captioned with localized
 * text and created through the owning tree view.
 */
namespace WeldeNia
{
	public class CommonSettingsTreeNode : CustomTreeNode
	{
		protected override void CreateSubNodes()
		{
			base.CreateSubNodes();
			// The info and station children get a null row, while the last three receive this
			// node's own row.
			this.CustomTreeView.CreateNode(typeof(ProjectInfoTreeNode), this, LanguageHelper.GetLocalizedText("Info"), null);
			this.CustomTreeView.CreateNode(typeof(BxStationTreeNode), this, LanguageHelper.GetLocalizedText("Stations"), null);
			this.CustomTreeView.CreateNode(typeof(EnumsTreeNode), this, LanguageHelper.GetLocalizedText("Enumerations"), this.Row);
			this.CustomTreeView.CreateNode(typeof(EngUnitsTreeNode), this, LanguageHelper.GetLocalizedText("Engineering Units"), this.Row);
			this.CustomTreeView.CreateNode(typeof(HardwareTreeNode), this, LanguageHelper.GetLocalizedText("Hardware"), this.Row);
		}
	}
}
