/*
 * Base view for recipe nodes, with an Edit ribbon panel to copy or delete a recipe and to set its
 * status. The constructor adds one status drop-down item per EnumRecipeStatus value. It keeps the
 * designer's panels for EditRibbonPanels and removes them from the ribbon tab outside design mode.
 * Init finds the recipe text row for the node and enables the buttons by the node's edit right. It
 * then follows STATUS changes on that row until Cleanup detaches the handler.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;
using SeldaRio.Localization;
using System.Data;

namespace WeldeNia {
    public partial class DvRecipeBase : DvBase {

        public DvRecipeBase() {
            InitializeComponent();

            // Needs InitializeComponent first, because it adds items to ribbonButtonStatus.
            fillStatusDropDownItems();

            // The panels are saved before Clear, so EditRibbonPanels still returns them after they
            // leave the tab.
            _EditRibbonPanels = ribbonTabEdit.Panels.ToArray();

            if (!DesignMode)
                ribbonTabEdit.Panels.Clear();
        }


        /// <summary>
        /// Stays null when the node's row is none of the three handled types, and then the copy,
        /// delete and status actions do nothing.
        /// </summary>
        BatchConfigDataSet.BC_RECIPE_TEXTRow _RecipeTextRow;

        public override void Init(CustomTreeNode node) {
            
            base.Init(node);

            if (node.Row is BatchConfigDataSet.BC_RECIPE_TEXTRow)
                _RecipeTextRow = (BatchConfigDataSet.BC_RECIPE_TEXTRow)node.Row;
            else if (node.Row is BatchConfigDataSet.BC_RECIPESRow)
                _RecipeTextRow = ((BatchConfigDataSet.BC_RECIPESRow)node.Row).GetRecipeText();
            else if (node.Row is BatchConfigDataSet.BC_STEP_PHASESRow)
                _RecipeTextRow = ((BatchConfigDataSet.BC_STEP_PHASESRow)node.Row).BC_RECIPESRow.GetRecipeText();

            this.ribbonButtonRemoveRecipe.Enabled = node.CanEdit();
            this.ribbonButtonStatus.Enabled = node.CanEdit();
            this.ribbonButtonCopyRecipe.Enabled = node.CanEdit();

            if(_RecipeTextRow == null)
                return;

            this.refreshCurrentRecipeStatus();

            // The delegate is kept in a field so Cleanup can detach the same instance. The table
            // raises the event for every row and column, so it reacts only to STATUS on this row.
            Columnchanged = delegate(object a, DataColumnChangeEventArgs b) {
                if (b.Row == _RecipeTextRow && b.Column.ColumnName == "STATUS")
                    this.refreshCurrentRecipeStatus();
            };

            _RecipeTextRow.Table.ColumnChanged += Columnchanged;

        }

        DataColumnChangeEventHandler Columnchanged;
        protected override void Cleanup() {
            base.Cleanup();
            if (_RecipeTextRow != null)
                _RecipeTextRow.Table.ColumnChanged -= Columnchanged;
        }


        RibbonPanel[] _EditRibbonPanels;
        public override RibbonPanel[] EditRibbonPanels { get { return _EditRibbonPanels; } }

        private void RibbonButtonCopyRecipe_Click(object sender, EventArgs e) {

            if (_RecipeTextRow == null)
                return;

            EnterNumberForm f = new EnterNumberForm();
            // Proposes the next number, so copying recipe 12 suggests 13.
            f.udNumber.Value = _RecipeTextRow.NO + 1;
            f.laValueDesc.Text = "Please select new Recipe Number";

            if(f.ShowDialog() == DialogResult.OK) {
                // A number already used by a recipe text in the same area is refused before
                // anything is copied.
                if(Node.Data.BC_RECIPE_TEXT.Select("NO=" + f.udNumber.Value + " AND BC_AREA_NO=" + _RecipeTextRow.BC_AREA_NO).Length > 0) {
                    MessageBox.Show("Recipe does already Exist");
                    return;
                }
                var importer = new BatchConfigImporter(Node.ConfigDataSet);
                ((BatchConfigTreeView)Node.CustomTreeView).BeginBulkDataUpdate();
                // TreeView.BeginUpdate stops redrawing while the copy adds rows, and the End calls
                // after the copy release both update modes.
                Node.CustomTreeView.BeginUpdate();
                importer.CopyRecipe(_RecipeTextRow, _RecipeTextRow.BC_AREASRow, (int)f.udNumber.Value);

                ((BatchConfigTreeView)Node.CustomTreeView).EndBulkDataUpdate();
                Node.CustomTreeView.EndUpdate();

            }

        }

        private void RibbonButtonRemoveRecipe_Click(object sender, EventArgs e) {
            // Deletion needs a Yes to the localized question and uses the same tree update
            // bracketing as copying.
            if (_RecipeTextRow != null && MessageBox.Show(ltRemoveRecipe.ToString(), "Delete", MessageBoxButtons.YesNo) == DialogResult.Yes) {
                ((BatchConfigTreeView)Node.CustomTreeView).BeginBulkDataUpdate();
                Node.CustomTreeView.BeginUpdate();
                _RecipeTextRow.Delete();
                ((BatchConfigTreeView)Node.CustomTreeView).EndBulkDataUpdate();
                Node.CustomTreeView.EndUpdate();
            }
        }

        private void fillStatusDropDownItems() {

            foreach (EnumRecipeStatus Stat in Enum.GetValues(typeof(EnumRecipeStatus))) {

                var btn = new RibbonButton();
                btn.Text = Stat.GetDisplayName();
                btn.Tag = Stat;
                // Stat is the foreach variable, so each handler captures its own status value. A
                // click writes that value into STATUS and refreshes the button.
                btn.Click += delegate(object a, EventArgs b) {
                    if (_RecipeTextRow == null)
                        return;
                    _RecipeTextRow.STATUS = (int)Stat;
                    this.refreshCurrentRecipeStatus();
                };

                this.ribbonButtonStatus.DropDownItems.Add(btn);

            }


        }

        private void refreshCurrentRecipeStatus() {
            if(_RecipeTextRow == null)
                return;
            // STATUS is cast without checking, so a number that is not an enum value falls through
            // to the default case below.
            var currentStatus = (EnumRecipeStatus)_RecipeTextRow.STATUS;
            // Only the item whose tag equals the current status stays checked.
            foreach (var item in this.ribbonButtonStatus.DropDownItems)
                item.Checked = (EnumRecipeStatus)item.Tag == currentStatus;

            this.ribbonButtonStatus.Text = currentStatus.GetDisplayName();

            ComponentResourceManager res = new ComponentResourceManager(typeof(DvRecipeBase));
            switch (currentStatus) {
                case EnumRecipeStatus.Inactive:
                    this.ribbonButtonStatus.Image = (Image)res.GetObject("RecipeStatusOnHold");
                    break;
                case EnumRecipeStatus.OutOfUse:
                    this.ribbonButtonStatus.Image = (Image)res.GetObject("RecipeStatusOutOfUse");
                    break;
                // Waiting for approval and editing share one image, and every released state as
                // well as any unlisted value uses the released image.
                case EnumRecipeStatus.WaitingForApproval:
                case EnumRecipeStatus.Editing:
                    this.ribbonButtonStatus.Image = (Image)res.GetObject("RecipeStatusEditing");
                    break;
                case EnumRecipeStatus.ReleasedForProduction:
                case EnumRecipeStatus.ReleasedForTesting:
                case EnumRecipeStatus.ReleasedForApproval:
                default:
                    this.ribbonButtonStatus.Image = (Image)res.GetObject("RecipeStatusReleased");
                    break;
            }
        }

      
    }
}
