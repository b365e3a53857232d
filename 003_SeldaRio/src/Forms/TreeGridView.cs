namespace SeldaRio.Forms
{
    using System.Windows.Forms;

    /// <summary>
    /// A tree with a grid beside it: each TreeGridNode owns one row (its SubItems) in the grid, shown while the
    /// node is visible and as high as a tree item, so that the rows line up with the nodes.
    /// </summary>
    public class TreeGridView : SplitContainer
    {
        private readonly AdvancedTreeView _TreeView = new AdvancedTreeView();
        private readonly DataGridView _SubItems = new DataGridView();

        public TreeGridView()
        {
            _TreeView.Dock = DockStyle.Fill;
            _TreeView.Scrollable = false;
            _SubItems.Dock = DockStyle.Fill;
            _SubItems.AllowUserToAddRows = false;
            _SubItems.RowHeadersVisible = false;
            _SubItems.ColumnHeadersVisible = false;
            _SubItems.Columns.Add("Text", "");
            Panel1.Controls.Add(_TreeView);
            Panel2.Controls.Add(_SubItems);
        }

        public AdvancedTreeView TreeView
        {
            get { return _TreeView; }
        }

        public DataGridView SubItems
        {
            get { return _SubItems; }
        }

        public TreeGridNodeCollection Nodes
        {
            get { return new TreeGridNodeCollection(_TreeView.Nodes, this); }
        }
    }
}
