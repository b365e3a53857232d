// Stand-in for the Office-style Ribbon control library for Windows Forms, written from its callers.
// This file: the ribbon items. Each item, while its tab is shown, is backed by a real control (a Button for buttons,
// a ComboBox for combo boxes, a Label for labels and separators, the hosted control for RibbonHost) that shows its
// text, image, Enabled and Checked state. A click on the control raises the item's Click (PerformClick does the same
// from code); drop-down items open in a context menu.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace System.Windows.Forms
{
    public class RibbonItemEventArgs : EventArgs
    {
        public RibbonItemEventArgs(RibbonItem item) { Item = item; }
        public RibbonItem Item { get; }
    }

    public class RibbonItem : Component
    {
        private string _text, _toolTip;
        private Image _image, _smallImage;
        private bool _enabled = true, _checked;
        private RibbonElementSizeMode _maxSizeMode = RibbonElementSizeMode.Large;

        public string Text { get => _text; set { _text = value; Changed(); } }
        public Image Image { get => _image; set { _image = value; Changed(); } }
        public Image SmallImage { get => _smallImage; set { _smallImage = value; Changed(); } }
        public bool Enabled { get => _enabled; set { _enabled = value; Changed(); } }
        public bool Checked { get => _checked; set { _checked = value; Changed(); } }
        public string ToolTip { get => _toolTip; set { _toolTip = value; Changed(); } }
        public RibbonElementSizeMode MaxSizeMode { get => _maxSizeMode; set { _maxSizeMode = value; Changed(); } }
        public RibbonElementSizeMode MinSizeMode { get; set; } = RibbonElementSizeMode.Compact;
        public object Tag { get; set; }
        public string Value { get; set; }

        public event EventHandler Click;

        /// <summary>Raises Click, as a click on the item does; does nothing while the item is disabled.</summary>
        public virtual void PerformClick()
        {
            if (Enabled) Click?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>The control that shows this item, while its ribbon shows it.</summary>
        internal Control Host { get; private set; }
        internal Ribbon Owner { get; private set; }

        internal Control Attach(Ribbon owner)
        {
            Owner = owner;
            Host = CreateHost();
            if (Host != null) UpdateHost();
            return Host;
        }

        internal virtual void Detach() { Host = null; Owner = null; }
        internal virtual Control CreateHost() => null;
        internal virtual void UpdateHost() { Host.Enabled = Enabled; }

        /// <summary>Shows a changed property on the item's control and lays its ribbon out again.</summary>
        internal void Changed()
        {
            if (Host == null || Host.IsDisposed) return;
            UpdateHost();
            Owner.LayoutPanels();
        }

        internal static void FillMenu(ToolStripDropDown menu, IEnumerable<RibbonItem> items)
        {
            var old = new ToolStripItem[menu.Items.Count];
            menu.Items.CopyTo(old, 0);
            menu.Items.Clear();
            foreach (var o in old) o.Dispose();
            foreach (var it in items) menu.Items.Add(MenuEntry(it));
        }

        private static ToolStripItem MenuEntry(RibbonItem it)
        {
            if (it is RibbonSeparator) return new ToolStripSeparator();
            var entry = new ToolStripMenuItem(it.Text, it.SmallImage ?? it.Image) { Checked = it.Checked, Enabled = it.Enabled, ToolTipText = it.ToolTip };
            if (it is RibbonButton b)
                foreach (var sub in b.DropDownItems) entry.DropDownItems.Add(MenuEntry(sub));
            entry.Click += (s, e) => it.PerformClick();
            return entry;
        }
    }

    public class RibbonButton : RibbonItem
    {
        private RibbonButtonStyle _style;
        private Size _minimumSize;
        private ContextMenuStrip _dropDown;

        public RibbonCollection<RibbonItem> DropDownItems { get; } = new RibbonCollection<RibbonItem>(() => { });
        public RibbonButtonStyle Style { get => _style; set { _style = value; Changed(); } }
        public RibbonArrowDirection DropDownArrowDirection { get; set; }
        public Size MinimumSize { get => _minimumSize; set { _minimumSize = value; Changed(); } }
        public bool CheckOnClick { get; set; }

        /// <summary>Toggles Checked when CheckOnClick is set, then raises Click.</summary>
        public override void PerformClick()
        {
            if (Enabled && CheckOnClick) Checked = !Checked;
            base.PerformClick();
        }

        /// <summary>Opens the drop-down items in a menu under (or, for arrow direction Left, beside) the button.</summary>
        public void ShowDropDown()
        {
            if (Host == null || Host.IsDisposed || DropDownItems.Count == 0 || (_dropDown != null && _dropDown.Visible)) return;
            if (_dropDown == null) _dropDown = new ContextMenuStrip();
            FillMenu(_dropDown, DropDownItems);
            _dropDown.Show(Host, DropDownArrowDirection == RibbonArrowDirection.Left ? new Point(Host.Width, 0) : new Point(0, Host.Height));
        }

        internal override Control CreateHost()
        {
            var b = new Button { FlatStyle = FlatStyle.Flat, UseVisualStyleBackColor = false };
            b.Click += (s, e) =>
            {
                PerformClick();
                if (Style == RibbonButtonStyle.DropDown || DropDownItems.Count > 0) ShowDropDown();
            };
            return b;
        }

        internal override void UpdateHost()
        {
            base.UpdateHost();
            var b = (Button)Host;
            var colors = Theme.ColorTable;
            b.BackColor = Checked ? colors.Checked : colors.PanelArea;
            b.FlatAppearance.BorderSize = Checked ? 1 : 0;
            b.FlatAppearance.BorderColor = colors.CheckedBorder;
            b.FlatAppearance.MouseOverBackColor = colors.Checked;
            string text = Style == RibbonButtonStyle.DropDown ? Text + " \u25BE" : Text;
            var textSize = TextRenderer.MeasureText(text ?? "", b.Font);
            if (MaxSizeMode == RibbonElementSizeMode.Large)
            {
                b.Image = Image ?? SmallImage;
                b.Text = text;
                b.TextImageRelation = TextImageRelation.ImageAboveText;
                b.ImageAlign = ContentAlignment.TopCenter;
                b.TextAlign = ContentAlignment.BottomCenter;
                b.Size = new Size(Math.Max(Math.Max(textSize.Width, b.Image?.Width ?? 0) + 12, 40), Ribbon.ContentHeight);
            }
            else
            {
                b.Image = SmallImage ?? Image;
                bool showText = MaxSizeMode == RibbonElementSizeMode.Medium || b.Image == null;
                b.Text = showText ? text : "";
                b.TextImageRelation = TextImageRelation.ImageBeforeText;
                b.ImageAlign = ContentAlignment.MiddleLeft;
                b.TextAlign = ContentAlignment.MiddleLeft;
                b.Size = new Size((showText ? textSize.Width + 6 : 0) + (b.Image?.Width ?? 0) + 10, 22);
            }
            b.Width = Math.Max(b.Width, MinimumSize.Width);
            Owner.Tips.SetToolTip(b, ToolTip ?? (b.Text == "" ? Text : null));
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _dropDown?.Dispose();
            base.Dispose(disposing);
        }
    }

    public class RibbonOrbMenuItem : RibbonButton { }
    public class RibbonOrbOptionButton : RibbonButton { }
    public class RibbonOrbRecentItem : RibbonButton { }

    /// <summary>A vertical line between items (a line in the orb menu).</summary>
    public class RibbonSeparator : RibbonItem
    {
        internal override Control CreateHost() => new Label { BorderStyle = BorderStyle.Fixed3D, Size = new Size(2, Ribbon.ContentHeight) };
    }

    public class RibbonLabel : RibbonItem
    {
        private int _labelWidth;
        public int LabelWidth { get => _labelWidth; set { _labelWidth = value; Changed(); } }

        internal override Control CreateHost() => new Label { AutoSize = false, TextAlign = ContentAlignment.MiddleLeft };

        internal override void UpdateHost()
        {
            base.UpdateHost();
            Host.Text = Text;
            Host.Size = new Size(_labelWidth > 0 ? _labelWidth : TextRenderer.MeasureText(Text ?? "", Host.Font).Width + 6, 22);
        }
    }

    /// <summary>A caption and a ComboBox listing the drop-down items; picking one selects it and raises its Click and DropDownItemClicked.</summary>
    public class RibbonComboBox : RibbonItem
    {
        private RibbonItem _selectedItem;
        private string _textBoxText = "";
        private int _textBoxWidth = 100;
        private bool _allowTextEdit = true, _updating;

        public RibbonComboBox()
        {
            DropDownItems = new RibbonCollection<RibbonItem>(Changed, (it, added) =>
            {
                if (added) it.Click += ItemClicked; else it.Click -= ItemClicked;
            });
        }

        public RibbonCollection<RibbonItem> DropDownItems { get; }
        public event EventHandler<RibbonItemEventArgs> DropDownItemClicked;
        public RibbonItem SelectedItem { get => _selectedItem; set { _selectedItem = value; _textBoxText = value?.Text ?? ""; Changed(); } }
        public string TextBoxText { get => _textBoxText; set { _textBoxText = value ?? ""; Changed(); } }
        public int TextBoxWidth { get => _textBoxWidth; set { _textBoxWidth = value; Changed(); } }
        public bool AllowTextEdit { get => _allowTextEdit; set { _allowTextEdit = value; Changed(); } }

        private void ItemClicked(object sender, EventArgs e)
        {
            SelectedItem = (RibbonItem)sender;
            DropDownItemClicked?.Invoke(this, new RibbonItemEventArgs(SelectedItem));
        }

        internal override Control CreateHost()
        {
            var box = new Panel();
            var caption = new Label { AutoSize = false, TextAlign = ContentAlignment.MiddleLeft, Location = new Point(0, 0) };
            var combo = new ComboBox { Location = new Point(0, 0) };
            combo.SelectionChangeCommitted += (s, e) =>
            {
                if (combo.SelectedIndex >= 0 && combo.SelectedIndex < DropDownItems.Count) DropDownItems[combo.SelectedIndex].PerformClick();
            };
            combo.TextChanged += (s, e) => { if (!_updating) _textBoxText = combo.Text; };
            box.Controls.Add(caption);
            box.Controls.Add(combo);
            return box;
        }

        internal override void UpdateHost()
        {
            base.UpdateHost();
            var caption = (Label)Host.Controls[0];
            var combo = (ComboBox)Host.Controls[1];
            _updating = true;
            caption.Text = Text;
            caption.Width = string.IsNullOrEmpty(Text) ? 0 : TextRenderer.MeasureText(Text, caption.Font).Width + 6;
            combo.DropDownStyle = _allowTextEdit ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
            combo.Items.Clear();
            foreach (var it in DropDownItems) combo.Items.Add(it.Text ?? "");
            combo.SelectedIndex = _selectedItem == null ? -1 : DropDownItems.IndexOf(_selectedItem);
            if (_allowTextEdit) combo.Text = _textBoxText;
            combo.Left = caption.Width;
            combo.Width = _textBoxWidth;
            caption.Height = combo.Height;
            Host.Size = new Size(combo.Right, combo.Height);
            _updating = false;
        }
    }

    /// <summary>Shows a control of the program's own (HostedControl) inside a panel.</summary>
    public class RibbonHost : RibbonItem
    {
        private Control _hostedControl;

        public Control HostedControl
        {
            get => _hostedControl;
            set
            {
                if (_hostedControl != null && Host == _hostedControl) _hostedControl.Parent?.Controls.Remove(_hostedControl);
                _hostedControl = value;
                Owner?.ScheduleBuild();
            }
        }

        internal override Control CreateHost() => _hostedControl;

        internal override void UpdateHost() { Host.Height = Math.Min(Host.Height, Ribbon.ContentHeight); }

        internal override void Detach()
        {
            if (Host != null) Host.Parent?.Controls.Remove(Host);
            base.Detach();
        }
    }
}
