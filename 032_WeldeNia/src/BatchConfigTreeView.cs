/*
 * Shows a BatchConfigDataSet as a tree and keeps it in step with the data. Assigning Data hooks
 * the tables' row and column events, and those handlers rebuild the whole tree through
 * FillTreeView. FillTreeView builds the two root nodes, expands them and restores the previous
 * selection, but returns at once while a bulk update is active. Callers therefore wrap multi-row
 * changes in BeginBulkDataUpdate and EndBulkDataUpdate, which give one refill at the end and raise
 * begin and end events. Dragging a CustomTreeNode onto a node that accepts it copies it there.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using WeldeNia.Tree_View;
using WeldeNia.UI;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.Forms;
using SeldaRio.Forms;
using SeldaRio.Logging;

namespace WeldeNia
{
    public partial class BatchConfigTreeView : CustomTreeView
    {
        /// <summary>
        /// One logger is shared by all instances.
        /// </summary>
        private static Logger Log = new Logger("BatchConfigTreeView");
        public event EventHandler BeginBulkUpdateEvent;

        public event EventHandler EndBulkUpdateEvent;

        private bool _InternalDragDropHandling;

        /// <summary>
        /// Handlers are attached only on a false-to-true change and detached only on true-to-false,
        /// so setting the same value twice never adds or removes a handler twice.
        /// </summary>
        public bool InternalDragDropHandling
        {
            get { return _InternalDragDropHandling; }
            set
            {
                if (value && !_InternalDragDropHandling)
                {
                    DragDrop += On_DragDrop;
                    DragEnter += On_DragEnter;
                    DragOver += On_DragOver;
                    ItemDrag += On_ItemDrag;
                }
                else if (!value && _InternalDragDropHandling)
                {
                    DragDrop -= On_DragDrop;
                    DragEnter -= On_DragEnter;
                    DragOver -= On_DragOver;
                    ItemDrag -= On_ItemDrag;
                }
                _InternalDragDropHandling = value;
            }
        }

        /// <summary>
        /// The old data set is unhooked before the new one is stored and hooked; a null on either
        /// side skips that step.
        /// </summary>
        public override BatchConfigDataSet Data
        {
            get
            {
                return base.Data;
            }
            set
            {
                if (base.Data != null) { RemoveTableEvents(); }
                base.Data = value;
                if (base.Data != null) { AddTableEvents(); }
            }
        }

        /// <summary>
        /// Only ilMedium reads as Medium; any other list, including ilTree, reads as Small. Any
        /// value other than Medium selects ilTree.
        /// </summary>
        public IconSizeType iconSize
        {
            get
            {
                if (ImageList.Equals(ilMedium))
                {
                    return IconSizeType.Medium;
                }
                return IconSizeType.Small;
            }
            set
            {
                if (value == IconSizeType.Medium)
                {
                    ImageList = ilMedium;
                    return;
                }
                ImageList = ilTree;
            }
        }

        /// <summary>
        /// InitializeComponent must run first because it creates the image lists assigned below;
        /// HideSelection false keeps the selection highlighted when the tree loses focus.
        /// </summary>
        public BatchConfigTreeView()
        {
            InitializeComponent();
            AllowDrop = true;
            InitTreeImageMap();
            InternalDragDropHandling = true;
            ImageList = ilTree;
            HideSelection = false;
        }

        /// <summary>
        /// Each value is an index into the active ImageList; ilTree and ilMedium both define
        /// indices 0 to 36, so a mapping works with either size. Several types share an index, for
        /// example ClassTreeNode and UnitRecipeTreeNode both use 2, and HwModuleXTreeNode and
        /// HwControlModuleTreeNode both use 0, which is keyed "Default".
        /// </summary>
        private void InitTreeImageMap()
        {
            ImageMap.Add(typeof(CommonSettingsTreeNode), 4);
            ImageMap.Add(typeof(EnumsTreeNode), 6);
            ImageMap.Add(typeof(EnumTreeNode), 7);
            ImageMap.Add(typeof(EngUnitsTreeNode), 5);
            ImageMap.Add(typeof(ProjectInfoTreeNode), 19);
            ImageMap.Add(typeof(BxStationTreeNode), 33);

            ImageMap.Add(typeof(HardwareTreeNode), 8);

            ImageMap.Add(typeof(PlcTreeNode), 20);
            ImageMap.Add(typeof(UnitsTreeNode), 29);

            //Acts
            ImageMap.Add(typeof(HwAInTreeNode), 22);
            ImageMap.Add(typeof(HwDInTreeNode), 24);

            ImageMap.Add(typeof(HwSwitchTreeNode), 28);
            ImageMap.Add(typeof(HwCounterTreeNode), 23);
            ImageMap.Add(typeof(HwPIDTreeNode), 27);
            ImageMap.Add(typeof(HwActTreeNode), 21);
            ImageMap.Add(typeof(HwMsgTreeNode), 25);
            ImageMap.Add(typeof(HwValuesTreeNode), 32);
            ImageMap.Add(typeof(HwFrequenceConverterTreeNode), 30);
            ImageMap.Add(typeof(HwModuleXTreeNode), 0);
            ImageMap.Add(typeof(HwMMTreeNode), 31);
            ImageMap.Add(typeof(HwPolygonTableTreeNode), 26);
            ImageMap.Add(typeof(HwControlModuleTreeNode), 0);

            ImageMap.Add(typeof(AreasTreeNode), 3);

            //Areas
            ImageMap.Add(typeof(AreaTreeNode), 1);
            ImageMap.Add(typeof(RecipeTextsTreeNode), 17);
            ImageMap.Add(typeof(RecipeTextTreeNode), 34);

            //Classen
            ImageMap.Add(typeof(ClassTreeNode), 2);
            ImageMap.Add(typeof(UnitRecipeTreeNode), 2);

            ImageMap.Add(typeof(PropertiesTreeNode), 14);
            ImageMap.Add(typeof(PropertyTreeNode), 15);

            ImageMap.Add(typeof(PhasesTreeNode), 11);
            ImageMap.Add(typeof(PhaseTreeNode), 12);
            ImageMap.Add(typeof(ParamTreeNode), 13);
            ImageMap.Add(typeof(RecipesTreeNode), 17);
            ImageMap.Add(typeof(RecipeTreeNode), 34);
            ImageMap.Add(typeof(StepPhaseTreeNode), 12);
            ImageMap.Add(typeof(ClassUnitsTreeNode),29);
        }

        /// <summary>
        /// Every table gets the row and column handlers; BC_UNITS also gets Unit_ColumnChanged for
        /// class reassignment.
        /// </summary>
        private void AddTableEvents()
        {
            foreach (DataTable dt in Data.Tables)
            {
                dt.RowChanged += dt_RowChanged;
                dt.RowDeleted += dt_RowDeleted;
                dt.ColumnChanged += dt_ColumnChanged;
            }
            Data.BC_UNITS.ColumnChanged += Unit_ColumnChanged;
        }

        private void RemoveTableEvents()
        {
            foreach (DataTable dt in Data.Tables)
            {
                dt.RowChanged -= dt_RowChanged;
                dt.RowDeleted -= dt_RowDeleted;
            }
            Data.BC_UNITS.ColumnChanged -= Unit_ColumnChanged;
        }

        private void dt_RowDeleted(object sender, DataRowChangeEventArgs e)
        {
            FillTreeView();
        }

        /// <summary>
        /// Only added rows trigger a rebuild; changes to existing rows reach the tree only through
        /// the column handlers.
        /// </summary>
        private void dt_RowChanged(object sender, DataRowChangeEventArgs e)
        {
            if (e.Action == DataRowAction.Add)
                FillTreeView();
        }

        private void dt_ColumnChanged(object sender, DataColumnChangeEventArgs e)
        {
            // The match is case-sensitive, so "TEXT1" triggers a rebuild while "CODE" or "text"
            // does not.
            if (e.Column.ColumnName.StartsWith("TEXT", StringComparison.InvariantCulture))
            {
                FillTreeView();
            }
        }

        private void Unit_ColumnChanged(object sender, DataColumnChangeEventArgs e)
        {
            // A new BC_CLASS_NO changes which ClassUnitsTreeNode lists the unit, so the tree is
            // rebuilt.
            if (e.Column.ColumnName == "BC_CLASS_NO")
            {
                FillTreeView();
            }
        }

        protected override void OnNodeMouseClick(TreeNodeMouseClickEventArgs e)
        {
            // A right-click selects the node first, so the context menu acts on the node under the
            // cursor.
            if (e.Button == MouseButtons.Right)
                SelectedNode = e.Node;
            base.OnNodeMouseClick(e);
        }

        public void BeginBulkDataUpdate()
        {
            // There is no nesting counter: a second Begin is ignored and the first End ends bulk
            // mode.
            if (isBulkUpdating)
                return;
            isBulkUpdating = true;
            if (BeginBulkUpdateEvent != null)
                BeginBulkUpdateEvent(this, EventArgs.Empty);
        }

        public void EndBulkDataUpdate()
        {
            if (!isBulkUpdating)
                return;
            isBulkUpdating = false;
            // The refill happens before EndBulkUpdateEvent, so listeners already see the rebuilt
            // tree.
            FillTreeView();
            if (EndBulkUpdateEvent != null)
                EndBulkUpdateEvent(this, EventArgs.Empty);
        }

        private bool isBulkUpdating;

        public void FillTreeView()
        {
            if (ImageMap.Count == 0)
                InitTreeImageMap();

            if (isBulkUpdating)
                return;

            // BeginUpdate and EndUpdate keep the tree from redrawing while nodes are created; the
            // finally block ends the update even if creation throws.
            BeginUpdate();

            try
            {
                var selNode = SelectedNode;
                
                // A null parent makes both nodes top-level.
                CreateNode(typeof(CommonSettingsTreeNode), null, LanguageHelper.GetLocalizedText("Common Settings"));
                CreateNode(typeof(AreasTreeNode), null, LanguageHelper.GetLocalizedText("Areas"));
                
                foreach (TreeNode node in Nodes)
                {
                    node.Expand();
                }
                try
                {
                    // A failure while restoring the selection is only logged, so the refill still
                    // ends normally.
                    if (selNode != null)
                        SelectedNode = selNode;
                }
                catch (Exception e)
                {
                    Log.Error(e);
                }
            }
            finally
            {
                EndUpdate();
            }
        }

        #region Drag&Drop

        /// <summary>
        /// The dragged node is copied, not moved, onto the drop target. Limit validation is turned
        /// off for the copy and restored to its earlier value in finally. Bulk mode makes the
        /// FillTreeView inside return at once, so EndBulkDataUpdate does the single refill.
        /// </summary>
        private void On_DragDrop(object sender, DragEventArgs e)
        {
            Point p = PointToClient(new Point(e.X, e.Y));
            var DropNode = (CustomTreeNode)GetNodeAt(p);
            CustomTreeNode DragNode = GetDraggedNode(e.Data);
            if (DropNode != null && DragNode != null && DropNode.AcceptsNode(DragNode))
            {
                bool limitValidationDisabled = Data.LimitValidationDisabled;
                try
                {
                    BeginBulkDataUpdate();
                    Data.LimitValidationDisabled = true;
                    DropNode.CopyNode(DragNode, DropNode);
                    FillTreeView();
                }
                catch (Exception ex)
                {
                    HandleError(string.Format("error during DragDrop of Node {0} on {1}", DragNode, DropNode), ex);
                }
                finally
                {
                    Data.LimitValidationDisabled = limitValidationDisabled;
                    EndBulkDataUpdate();
                }
            }
        }

        private void On_DragEnter(object sender, DragEventArgs e)
        {
        }

        private void On_DragOver(object sender, DragEventArgs e)
        {
            Point p = PointToClient(new Point(e.X, e.Y));
            var DropNode = (CustomTreeNode)GetNodeAt(p);
            CustomTreeNode DragNode = GetDraggedNode(e.Data);
            // The Copy cursor appears only over an editable node that accepts the dragged node;
            // anywhere else shows None.
            if (DropNode != null && DragNode != null && DropNode.CanEdit() && DropNode.AcceptsNode(DragNode))
                e.Effect = DragDropEffects.Copy;
            else
                e.Effect = DragDropEffects.None;
        }

        private void On_ItemDrag(object sender, ItemDragEventArgs e)
        {
            // The TreeNode itself is the drag payload, so its data formats are type names that
            // GetDraggedNode can resolve.
            DoDragDrop(e.Item, DragDropEffects.Copy);
        }

        #endregion

        #region Drag&Drop-Util's

        /// <summary>
        /// Tries each format as a type name and returns the payload of the first type strictly
        /// derived from CustomTreeNode, since IsSubclassOf excludes CustomTreeNode itself; returns
        /// null when none matches.
        /// </summary>
        private CustomTreeNode GetDraggedNode(IDataObject dataobj)
        {
            foreach (string format in dataobj.GetFormats())
            {
                Type t = Type.GetType(format);
                if (t != null && t.IsSubclassOf(typeof(CustomTreeNode)))
                {
                    return (CustomTreeNode)dataobj.GetData(t);
                }
            }
            return null;
        }

        #endregion

        /// <summary>
        /// Logs first, then blocks on a modal dialog until the user closes it.
        /// </summary>
        private void HandleError(Exception ex)
        {
            Log.Error(ex);
            var err = new ExceptionDialog(ex);
            err.ShowDialog();
        }

        private void HandleError(string message, Exception ex)
        {
            Log.Error(ex);
            var err = new ExceptionDialog(ex, message);
            err.ShowDialog();
        }
    }
}
