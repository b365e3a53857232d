// Stand-in for the FastColoredTextBox AutocompleteMenu (not served by the registry): a drop-down under the caret
// listing the items whose text starts with the word being typed; Enter (or Tab) puts the chosen item's text in
// place of that word. Written from the callers in 011; only the members they use.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace FastColoredTextBoxNS
{
    public class AutocompleteItem
    {
        public AutocompleteItem()
        {
            ImageIndex = -1;
        }

        public AutocompleteItem(string text) : this()
        {
            Text = text;
        }

        public string Text { get; set; }
        public string MenuText { get; set; }
        public int ImageIndex { get; set; }
        public string ToolTipText { get; set; }
        public string ToolTipTitle { get; set; }
        public object Tag { get; set; }

        public override string ToString()
        {
            return MenuText ?? Text;
        }
    }

    /// <summary>The list inside the menu: every item given, of which the matching ones are shown.</summary>
    public class AutocompleteListView : ListBox
    {
        private List<AutocompleteItem> _SourceItems = new List<AutocompleteItem>();

        public AutocompleteListView()
        {
            DrawMode = DrawMode.OwnerDrawFixed;
            ItemHeight = 18;
            IntegralHeight = false;
        }

        public ImageList ImageList { get; set; }

        public void SetAutocompleteItems(IEnumerable<AutocompleteItem> items)
        {
            _SourceItems = new List<AutocompleteItem>(items);
        }

        internal int ShowMatching(string fragment)
        {
            BeginUpdate();
            Items.Clear();
            foreach (AutocompleteItem item in _SourceItems)
            {
                if (item.Text != null && item.Text.StartsWith(fragment, StringComparison.OrdinalIgnoreCase)) Items.Add(item);
            }
            if (Items.Count > 0) SelectedIndex = 0;
            EndUpdate();
            return Items.Count;
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= Items.Count) return;
            AutocompleteItem item = (AutocompleteItem)Items[e.Index];
            int x = e.Bounds.X + 2;
            if (ImageList != null && item.ImageIndex >= 0 && item.ImageIndex < ImageList.Images.Count)
            {
                e.Graphics.DrawImage(ImageList.Images[item.ImageIndex], x, e.Bounds.Y + 1);
            }
            x += 20;
            TextRenderer.DrawText(e.Graphics, item.ToString(), e.Font, new Point(x, e.Bounds.Y + 2), e.ForeColor);
        }
    }

    public class AutocompleteMenu : ToolStripDropDown
    {
        private readonly FastColoredTextBox _tb;
        private readonly ToolStripControlHost _Host;
        private readonly ToolTip _ToolTip = new ToolTip();
        private int _FragmentStart;
        private bool _Detached;

        /// <summary>Attaches the menu to the text box, in place of a menu attached before.</summary>
        public AutocompleteMenu(FastColoredTextBox tb)
        {
            _tb = tb;
            AutoClose = false;
            AutoSize = false;
            Padding = Padding.Empty;
            MinFragmentLength = 2;
            Items = new AutocompleteListView { Font = tb.Font };
            Items.ItemHeight = Math.Max(18, tb.Font.Height + 4);
            _Host = new ToolStripControlHost(Items) { AutoSize = false, Margin = Padding.Empty, Padding = Padding.Empty };
            base.Items.Add(_Host);
            // The list is the drop-down's first control (callers size it through Controls[0]).
            if (!Controls.Contains(Items)) Controls.Add(Items);

            if (tb.CurrentAutocompleteMenu != null) tb.CurrentAutocompleteMenu.Detach();
            tb.CurrentAutocompleteMenu = this;
            tb.TextChanged += TextBox_TextChanged;
            tb.KeyDown += TextBox_KeyDown;
            tb.LostFocus += TextBox_LostFocus;
            Items.KeyDown += TextBox_KeyDown;
            Items.DoubleClick += (s, e) => InsertSelected();
            Items.SelectedIndexChanged += (s, e) => ShowToolTip();
        }

        public new AutocompleteListView Items { get; }

        public int MinFragmentLength { get; set; }

        public bool AllowTabKey { get; set; }

        public ImageList ImageList
        {
            get { return Items.ImageList; }
            set { Items.ImageList = value; }
        }

        private void Detach()
        {
            _Detached = true;
            _tb.TextChanged -= TextBox_TextChanged;
            _tb.KeyDown -= TextBox_KeyDown;
            _tb.LostFocus -= TextBox_LostFocus;
            Close();
        }

        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (_Detached) return;
            string text = _tb.Text;
            int caret = Math.Min(_tb.SelectionStart, text.Length);
            int start = caret;
            while (start > 0 && (char.IsLetterOrDigit(text[start - 1]) || text[start - 1] == '_')) start--;
            string fragment = text.Substring(start, caret - start);
            if (fragment.Length < MinFragmentLength || Items.ShowMatching(fragment) == 0)
            {
                Close();
                return;
            }
            _FragmentStart = start;
            int width = Math.Max(250, Items.MinimumSize.Width);
            int height = Math.Min(Items.Items.Count, 10) * Items.ItemHeight + 4;
            _Host.Size = new Size(width, height);
            Items.Size = _Host.Size;
            Size = new Size(width + 2, height + 2);
            Point position = _tb.GetPositionFromCharIndex(caret);
            Show(_tb, new Point(position.X, position.Y + _tb.Font.Height + 2));
            Items.Location = Point.Empty;
            _tb.Focus();
        }

        private void TextBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (!Visible) return;
            switch (e.KeyCode)
            {
                case Keys.Down:
                    if (Items.SelectedIndex < Items.Items.Count - 1) Items.SelectedIndex++;
                    break;
                case Keys.Up:
                    if (Items.SelectedIndex > 0) Items.SelectedIndex--;
                    break;
                case Keys.Enter:
                    InsertSelected();
                    break;
                case Keys.Tab:
                    if (!AllowTabKey) return;
                    InsertSelected();
                    break;
                case Keys.Escape:
                    Close();
                    break;
                default:
                    return;
            }
            e.Handled = true;
            e.SuppressKeyPress = true;
        }

        private void TextBox_LostFocus(object sender, EventArgs e)
        {
            if (!Items.Focused) Close();
        }

        private void InsertSelected()
        {
            AutocompleteItem item = Items.SelectedItem as AutocompleteItem;
            Close();
            _ToolTip.Hide(Items);
            if (item == null) return;
            int caret = Math.Min(_tb.SelectionStart, _tb.Text.Length);
            _tb.Select(_FragmentStart, Math.Max(0, caret - _FragmentStart));
            _tb.SelectedText = item.Text;
            _tb.Focus();
        }

        private void ShowToolTip()
        {
            AutocompleteItem item = Items.SelectedItem as AutocompleteItem;
            if (item == null || string.IsNullOrEmpty(item.ToolTipText) || !Visible)
            {
                _ToolTip.Hide(Items);
                return;
            }
            _ToolTip.ToolTipTitle = item.ToolTipTitle ?? "";
            _ToolTip.Show(item.ToolTipText, Items, Items.Width + 3, 0, 5000);
        }
    }
}
