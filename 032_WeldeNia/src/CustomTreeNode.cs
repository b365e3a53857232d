/*
 * Base tree node that binds a node to a row of the configuration dataset and reaches that dataset
 * through its tree view. Init sets the caption, takes the key from the row's ID or NO column, sets
 * the image, and then runs BeforeCreateSubNodes, CreateSubNodes and AfterCreateSubNodes in that
 * order. Subclasses override CreateSubNodes and call TableToNodes or StandardTableToNodes, which
 * create one child per row through the tree view. The before and after steps use SortID to drop
 * stale children and reorder the rest.
 */
using System;
using System.Collections;
using System.Data;
using SeldaRio.BatchXpert.DataBase;
namespace WeldeNia
{
    public class CustomTreeNode : System.Windows.Forms.TreeNode
    {
        private int _Key;
        private string _KeyField;
        /// <summary>
        /// Cleared for every child by BeforeCreateSubNodes; a child still null after CreateSubNodes
        /// is removed.
        /// </summary>
        private int? _SortID;
        private DataRow _Row;

        private Type _DetailViewType;

        public BatchConfigDataSet ConfigDataSet {
            get {
                return Data;
            }
        }

        public CustomTreeNode CustomParentNode {
            get {
                // The cast throws if the parent is not a CustomTreeNode, and a root node gives
                // null.
                return (CustomTreeNode)Parent;
            }
        }

        public CustomTreeView CustomTreeView {
            get {
                // Null until the node is attached to a tree, so Data and the image lookup in Init
                // need an attached node.
                return (CustomTreeView)TreeView;
            }
        }

        public BatchConfigDataSet Data {
            get {
                return CustomTreeView.Data;
            }
        }

        public Type DetailViewType {
            get {
                return _DetailViewType;
            }
            set {
                _DetailViewType = value;
            }
        }

        public int Key {
            get {
                return _Key;
            }
            set {
                _Key = value;
            }
        }

        public string KeyField {
            get {
                return _KeyField;
            }
            set {
                _KeyField = value;
            }
        }

        public DataRow Row {
            get {
                return _Row;
            }
            set {
                _Row = value;
            }
        }


        public int? SortID {
            get {
                return _SortID;
            }
            set {
                _SortID = value;
            }
        }

        public virtual bool AcceptsNode(CustomTreeNode srcn)
        {
            return false;
        }

        protected virtual void AfterCreateSubNodes()
        {
            // Hier sorgen wir dafür, dass die Nodes in der Reihenfolge erscheinen, in der sie in der Config-DB stehen.
            // Zuerst kommen alle Nodes weg, die kein SortID haben (Elemente, die es nicht mehr gibt)
            for (int i = Nodes.Count - 1; i >= 0; i--)
            {
                if (((CustomTreeNode)Nodes[i]).SortID == null) Nodes.Remove(Nodes[i]);
            }

            // dann prüfen wir, ob es überhaupt nötig ist, die Nodes umzusortieren, das ist der Fall, wenn
            // die SortIDs nicht aufsteigend angeordnet sind.
            bool OutOfSort = false;
            int? lastSortID = null;
            SortedList nl = new SortedList();
            foreach (CustomTreeNode ctn in Nodes)
            {
                // Duplicate SortIDs make SortedList.Add throw, so siblings must carry distinct
                // values.
                nl.Add(ctn.SortID, ctn);
                if (ctn.SortID != lastSortID)
                {
                    // die SortIDs sind out of sort, wenn sie nicht ansteigend sind
                    if ((ctn.SortID == null) || (ctn.SortID < lastSortID))
                    {
                        OutOfSort = true;
                    }
                }
                lastSortID = ctn.SortID;
            }
            // Example: SortIDs 2, 5, 3 are out of sort and get re-appended as 2, 3, 5, while 2, 3,
            // 5 leave the collection untouched.
            if (OutOfSort)
            {
                // jetzt holen wir die Nodes aus der sortierten Liste und hängen sie alle der Reihe nach ans Ende der richtigen Liste
                // dann sind alle schön sortiert
                foreach (object idx in nl.Keys)
                {
                    // Removing a node and adding it again moves it to the end, so taking the nodes
                    // in key order leaves them in ascending SortID.
                    CustomTreeNode ctn = (CustomTreeNode)nl[idx];
                    Nodes.Remove(ctn);
                    Nodes.Add(ctn);
                }
            }
        }

        protected virtual void BeforeCreateSubNodes()
        {
            foreach (CustomTreeNode ctn in Nodes)
            {
                ctn.SortID = null;
            }
        }

        public bool CanEdit()
        {
            // Editing needs a right registered for this exact runtime type that the current user
            // holds.
            return LoginHelper.HasTypeRight(GetType());
        }

        /// <summary>
        /// Row, key and key field are carried over explicitly on top of the base clone.
        /// </summary>
        public override object Clone()
        {
            CustomTreeNode Result = (CustomTreeNode)base.Clone();
            Result.Row = Row;
            Result.Key = Key;
            Result.KeyField = KeyField;
            return Result;
        }

        /// <summary>
        /// Two null rows match and a single null row does not; otherwise the given row's KeyField
        /// column is compared, as an int, with Key.
        /// </summary>
        public virtual bool CompareRow(DataRow Row)
        {
            if (Row == null && this.Row == null)
            {
                return true;
            }
            else if (Row == null && this.Row != null || Row != null && this.Row == null)
            {
                return false;
            }
            else
            {
                return (int)Row[KeyField] == Key;
            }
        }

        public virtual void CopyNode(CustomTreeNode srcn, CustomTreeNode destn)
        {

        }

        protected virtual void CreateSubNodes()
        {
        }

        /// <summary>
        /// The caption comes from the current language's text column, for example TEXT_1 when
        /// LanguageID is 1.
        /// </summary>
        protected virtual string GetNodeText(DataRow row)
        {
            return string.Format("{0}", row[LanguageHelper.LanguageFieldName]);
        }

        /// <summary>
        /// An empty Text takes the caption from GetNodeText, which needs a row. ID wins over NO
        /// when a table has both, and with neither, Key and KeyField keep their earlier values.
        /// </summary>
        public virtual void Init(string Text, DataRow Row)
        {
            _Row = Row;
            if (Text != "")
            {
                this.Text = Text;
            }
            else
            {
                this.Text = GetNodeText(Row);
            }
            if (Row != null && Row.Table.Columns.IndexOf("ID") >= 0)
            {
                _Key = (int)Row["ID"];
                _KeyField = "ID";
            }
            else if (Row != null && Row.Table.Columns.IndexOf("NO") >= 0)
            {
                _Key = (int)Row["NO"];
                _KeyField = "NO";
            }
            int iImg = CustomTreeView.GetImage(GetType());
            ImageIndex = iImg;
            SelectedImageIndex = iImg;
            // Clearing SortIDs must come before creation and the cleanup after it, or stale
            // children would not be dropped.
            BeforeCreateSubNodes();
            CreateSubNodes();
            AfterCreateSubNodes();
        }

        /// <summary>
        /// Selects rows whose LookupForeignKeyColumn equals this row's NO, sorted by NO.
        /// </summary>
        protected virtual void StandardTableToNodes(DataTable Table, string LookupForeignKeyColumn, Type NodeType)
        {
            StandardTableToNodes(Table, "NO", "NO", LookupForeignKeyColumn, NodeType);
        }

        protected virtual void StandardTableToNodes(DataTable Table, string PrimaryKeyColumn, string LookupPrimaryKeyColumn,
            string LookupForeignKeyColumn, Type NodeType, string Sort)
        {
            // The filter puts this row's value in unquoted, for example 'BC_PLC_NO = 12', and the
            // sort falls back to LookupPrimaryKeyColumn when the table has no Sort column.
            string foreignkeyvalue = Row[PrimaryKeyColumn].ToString();
            string s = Table.Columns.Contains(Sort) ? Sort : LookupPrimaryKeyColumn;
            DataRow[] rows = Table.Select(string.Format("{0} = {1}", LookupForeignKeyColumn, foreignkeyvalue), s);
            TableToNodes(rows, NodeType);
        }

        protected virtual void StandardTableToNodes(DataTable Table, string PrimaryKeyColumn, string LookupPrimaryKeyColumn,
            string LookupForeignKeyColumn, Type NodeType)
        {
            StandardTableToNodes(Table, PrimaryKeyColumn, LookupPrimaryKeyColumn, LookupForeignKeyColumn, NodeType, "NO");
        }

        /// <summary>
        /// Each row is passed to CreateNode with an empty caption, in array order.
        /// </summary>
        protected virtual void TableToNodes(DataRow[] rows, Type NodeType)
        {
            foreach (DataRow Row in rows)
            {
                CustomTreeView.CreateNode(NodeType, this, "", Row);
            }
        }
    }
}
