using System.ComponentModel;
using System.Windows.Forms;

namespace WeldeNia
{
    partial class BatchConfigTreeView
    {
        private IContainer components;
        private ImageList ilMedium;
        private ImageList ilTree;
        private ToolStripMenuItem toolStripMenuItemEdit;
        private ToolStripMenuItem toolStripMenuItemDelete;
        private ContextMenuStrip contextMenuStrip;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem toolStripMenuItemCollapseAll;
        private ToolStripMenuItem toolStripMenuItemCollapseBelow;
        private ToolStripMenuItem toolStripMenuItemExpandBelow;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem toolStripMenuItemFindNode;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BatchConfigTreeView));
            this.contextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItemCollapseAll = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemCollapseBelow = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemExpandBelow = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItemFindNode = new System.Windows.Forms.ToolStripMenuItem();
            this.ilMedium = new System.Windows.Forms.ImageList(this.components);
            this.ilTree = new System.Windows.Forms.ImageList(this.components);
            this.contextMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuStrip
            // 
            this.contextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemEdit,
            this.toolStripMenuItemDelete,
            this.toolStripSeparator1,
            this.toolStripMenuItemCollapseAll,
            this.toolStripMenuItemCollapseBelow,
            this.toolStripMenuItemExpandBelow,
            this.toolStripSeparator2,
            this.toolStripMenuItemFindNode});
            this.contextMenuStrip.Name = "contextMenuStrip1";
            resources.ApplyResources(this.contextMenuStrip, "contextMenuStrip");
            this.contextMenuStrip.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip_Opening);
            this.contextMenuStrip.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.contextMenuStrip_ItemClicked);
            // 
            // toolStripMenuItemEdit
            // 
            this.toolStripMenuItemEdit.Name = "toolStripMenuItemEdit";
            resources.ApplyResources(this.toolStripMenuItemEdit, "toolStripMenuItemEdit");
            // 
            // toolStripMenuItemDelete
            // 
            this.toolStripMenuItemDelete.Name = "toolStripMenuItemDelete";
            resources.ApplyResources(this.toolStripMenuItemDelete, "toolStripMenuItemDelete");
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // toolStripMenuItemCollapseAll
            // 
            this.toolStripMenuItemCollapseAll.Name = "toolStripMenuItemCollapseAll";
            resources.ApplyResources(this.toolStripMenuItemCollapseAll, "toolStripMenuItemCollapseAll");
            // 
            // toolStripMenuItemCollapseBelow
            // 
            this.toolStripMenuItemCollapseBelow.Name = "toolStripMenuItemCollapseBelow";
            resources.ApplyResources(this.toolStripMenuItemCollapseBelow, "toolStripMenuItemCollapseBelow");
            // 
            // toolStripMenuItemExpandBelow
            // 
            this.toolStripMenuItemExpandBelow.Name = "toolStripMenuItemExpandBelow";
            resources.ApplyResources(this.toolStripMenuItemExpandBelow, "toolStripMenuItemExpandBelow");
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // toolStripMenuItemFindNode
            // 
            this.toolStripMenuItemFindNode.Name = "toolStripMenuItemFindNode";
            resources.ApplyResources(this.toolStripMenuItemFindNode, "toolStripMenuItemFindNode");
            // 
            // ilMedium
            // 
            this.ilMedium.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilMedium.ImageStream")));
            this.ilMedium.TransparentColor = System.Drawing.Color.Transparent;
            this.ilMedium.Images.SetKeyName(0, "Default");
            this.ilMedium.Images.SetKeyName(1, "BatchArea");
            this.ilMedium.Images.SetKeyName(2, "Class.png");
            this.ilMedium.Images.SetKeyName(3, "BatchAreas");
            this.ilMedium.Images.SetKeyName(4, "Basic Settings.png");
            this.ilMedium.Images.SetKeyName(5, "EUnit.png");
            this.ilMedium.Images.SetKeyName(6, "Enumerations.png");
            this.ilMedium.Images.SetKeyName(7, "Enumeration.png");
            this.ilMedium.Images.SetKeyName(8, "ControlModules Small.png");
            this.ilMedium.Images.SetKeyName(9, "packing.png");
            this.ilMedium.Images.SetKeyName(10, "product-icon.png");
            this.ilMedium.Images.SetKeyName(11, "Phases.png");
            this.ilMedium.Images.SetKeyName(12, "Phase.png");
            this.ilMedium.Images.SetKeyName(13, "Parameter.png");
            this.ilMedium.Images.SetKeyName(14, "Properties.png");
            this.ilMedium.Images.SetKeyName(15, "Property.png");
            this.ilMedium.Images.SetKeyName(16, "Recipes.png");
            this.ilMedium.Images.SetKeyName(17, "RecipesText.png");
            this.ilMedium.Images.SetKeyName(18, "Recipe.png");
            this.ilMedium.Images.SetKeyName(19, "Information.ico");
            this.ilMedium.Images.SetKeyName(20, "PLC.png");
            this.ilMedium.Images.SetKeyName(21, "Actuators Small.png");
            this.ilMedium.Images.SetKeyName(22, "Analog Input Small.png");
            this.ilMedium.Images.SetKeyName(23, "Counter Small.png");
            this.ilMedium.Images.SetKeyName(24, "Digital Input Small.png");
            this.ilMedium.Images.SetKeyName(25, "Message Small.png");
            this.ilMedium.Images.SetKeyName(26, "Polygon Table Small.png");
            this.ilMedium.Images.SetKeyName(27, "Regulator Small.png");
            this.ilMedium.Images.SetKeyName(28, "Switch Small.png");
            this.ilMedium.Images.SetKeyName(29, "Unit");
            this.ilMedium.Images.SetKeyName(30, "Frequency Converter small.png");
            this.ilMedium.Images.SetKeyName(31, "product-icon.png");
            this.ilMedium.Images.SetKeyName(32, "Value Small.png");
            this.ilMedium.Images.SetKeyName(33, "Computer.png");
            this.ilMedium.Images.SetKeyName(34, "Recipe.png");
            this.ilMedium.Images.SetKeyName(35, "RecipeCIP.png");
            this.ilMedium.Images.SetKeyName(36, "RecipeSteri.png");
            // 
            // ilTree
            // 
            this.ilTree.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilTree.ImageStream")));
            this.ilTree.TransparentColor = System.Drawing.Color.Transparent;
            this.ilTree.Images.SetKeyName(0, "Default");
            this.ilTree.Images.SetKeyName(1, "BatchArea.png");
            this.ilTree.Images.SetKeyName(2, "Class.png");
            this.ilTree.Images.SetKeyName(3, "BatchAreas.png");
            this.ilTree.Images.SetKeyName(4, "Common Settings");
            this.ilTree.Images.SetKeyName(5, "EUnit.png");
            this.ilTree.Images.SetKeyName(6, "Enumerations.png");
            this.ilTree.Images.SetKeyName(7, "Enumeration.png");
            this.ilTree.Images.SetKeyName(8, "Hardware");
            this.ilTree.Images.SetKeyName(9, "Materials");
            this.ilTree.Images.SetKeyName(10, "Material");
            this.ilTree.Images.SetKeyName(11, "Phases.png");
            this.ilTree.Images.SetKeyName(12, "Phase");
            this.ilTree.Images.SetKeyName(13, "Parameter");
            this.ilTree.Images.SetKeyName(14, "Properties.png");
            this.ilTree.Images.SetKeyName(15, "Property.png");
            this.ilTree.Images.SetKeyName(16, "Recipes.png");
            this.ilTree.Images.SetKeyName(17, "RecipeTexts.png");
            this.ilTree.Images.SetKeyName(18, "RecipeName");
            this.ilTree.Images.SetKeyName(19, "Information.ico");
            this.ilTree.Images.SetKeyName(20, "PLC.png");
            this.ilTree.Images.SetKeyName(21, "Actuators Small.png");
            this.ilTree.Images.SetKeyName(22, "Analog Input Small.png");
            this.ilTree.Images.SetKeyName(23, "Counter Small.png");
            this.ilTree.Images.SetKeyName(24, "Digital Input Small.png");
            this.ilTree.Images.SetKeyName(25, "Message Small.png");
            this.ilTree.Images.SetKeyName(26, "Polygon Table Small.png");
            this.ilTree.Images.SetKeyName(27, "Regulator Small.png");
            this.ilTree.Images.SetKeyName(28, "Switch Small.png");
            this.ilTree.Images.SetKeyName(29, "Unit");
            this.ilTree.Images.SetKeyName(30, "Frequency Converter small.png");
            this.ilTree.Images.SetKeyName(31, "product-icon.png");
            this.ilTree.Images.SetKeyName(32, "Value Small.png");
            this.ilTree.Images.SetKeyName(33, "Computer.png");
            this.ilTree.Images.SetKeyName(34, "Recipe");
            this.ilTree.Images.SetKeyName(35, "RecipeCIP");
            this.ilTree.Images.SetKeyName(36, "RecipeSteril");
            this.ContextMenuStrip = this.contextMenuStrip;
            this.contextMenuStrip.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
