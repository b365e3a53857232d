// Stand-in for the Office-style Ribbon control library for Windows Forms, written from its callers.
// This file: the Ribbon control (docked at the top; paints its tab strip, switches ActiveTab on a click, shows the
// active tab's panels with real child controls for their items, opens the orb menu from an orb button), the orb
// drop-down, the colour table, the enums and the collection type of tabs, panels and items.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;

namespace System.Windows.Forms
{
    public enum RibbonArrowDirection { Down, Left }
    public enum RibbonButtonStyle { Normal, DropDown }
    public enum RibbonElementSizeMode { Compact, Medium, Large }
    public enum RibbonOrbStyle { Office_2007, Office_2013 }
    public enum RibbonPanelFlowDirection { Bottom, Right }
    public enum RibbonTheme { Blue, Office_2010_Black }

    /// <summary>Colours the ribbon paints with (an Office 2013 / Windows 8 look).</summary>
    public class RibbonProfesionalRendererColorTableWindows8
    {
        public Color TabStrip = Color.White;
        public Color PanelArea = Color.FromArgb(248, 248, 248);
        public Color Border = Color.FromArgb(212, 212, 212);
        public Color Text = Color.FromArgb(68, 68, 68);
        public Color Orb = Color.FromArgb(25, 121, 202);
        public Color Checked = Color.FromArgb(205, 230, 247);
        public Color CheckedBorder = Color.FromArgb(146, 192, 224);
    }

    public static class Theme
    {
        public static RibbonProfesionalRendererColorTableWindows8 ColorTable { get; set; } = new RibbonProfesionalRendererColorTableWindows8();
    }

    /// <summary>Tabs, panels and items of the ribbon; reports each change to its owner.</summary>
    public class RibbonCollection<T> : Collection<T>
    {
        private readonly Action _changed;
        private readonly Action<T, bool> _attach;
        internal RibbonCollection(Action changed, Action<T, bool> attach = null) { _changed = changed; _attach = attach; }
        public T[] ToArray() { var a = new T[Count]; CopyTo(a, 0); return a; }
        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); _attach?.Invoke(item, true); _changed(); }
        protected override void SetItem(int index, T item) { _attach?.Invoke(this[index], false); base.SetItem(index, item); _attach?.Invoke(item, true); _changed(); }
        protected override void RemoveItem(int index) { var old = this[index]; base.RemoveItem(index); _attach?.Invoke(old, false); _changed(); }
        protected override void ClearItems() { var old = ToArray(); base.ClearItems(); foreach (var o in old) _attach?.Invoke(o, false); _changed(); }
    }

    /// <summary>The menu behind the orb button: MenuItems, then OptionItems, shown as a context menu.</summary>
    public class RibbonOrbDropDown : Component
    {
        private readonly ContextMenuStrip _menu = new ContextMenuStrip();
        public RibbonCollection<RibbonItem> MenuItems { get; } = new RibbonCollection<RibbonItem>(() => { });
        public RibbonCollection<RibbonItem> OptionItems { get; } = new RibbonCollection<RibbonItem>(() => { });
        public int BorderRoundness { get; set; }
        public int ContentButtonsMinWidth { get; set; }
        public int ContentRecentItemsMinWidth { get; set; }
        public Point Location { get; set; }
        public Size Size { get; set; }
        public int TabIndex { get; set; }
        public string Name { get; set; }

        internal void Show(Control orb)
        {
            var items = new List<RibbonItem>(MenuItems);
            if (OptionItems.Count > 0) { items.Add(new RibbonSeparator()); items.AddRange(OptionItems); }
            RibbonItem.FillMenu(_menu, items);
            _menu.MinimumSize = new Size(ContentButtonsMinWidth, 0);
            _menu.Show(orb, new Point(0, orb.Height));
        }

        protected override void Dispose(bool disposing) { if (disposing) _menu.Dispose(); base.Dispose(disposing); }
    }

    public class Ribbon : Control
    {
        internal const int ContentHeight = 66;
        private const int StripHeight = 26, PanelsHeight = ContentHeight + 28;
        private readonly Panel _panels = new Panel { Dock = DockStyle.Bottom, Height = PanelsHeight, AutoScroll = true };
        private readonly Button _orb = new Button { FlatStyle = FlatStyle.Flat, ForeColor = Color.White, Location = new Point(0, 0), Height = StripHeight - 2 };
        internal readonly ToolTip Tips = new ToolTip();
        private readonly List<RibbonItem> _built = new List<RibbonItem>();
        private RibbonTab _activeTab;
        private bool _minimized, _orbVisible = true, _buildPending;
        private string _orbText;
        private Image _orbImage;
        private Font _tabFont;
        private Padding _tabsMargin = new Padding(12, 2, 20, 0);

        public event EventHandler ActiveTabChanged;

        public Ribbon()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            Tabs = new RibbonCollection<RibbonTab>(TabsChanged, (t, added) => t.Owner = added ? this : (t.Owner == this ? null : t.Owner));
            Dock = DockStyle.Top;
            _orb.FlatAppearance.BorderSize = 0;
            _orb.Click += (s, e) => OrbDropDown.Show(_orb);
            Controls.Add(_panels);
            Controls.Add(_orb);
            UpdateOrb();
        }

        public RibbonCollection<RibbonTab> Tabs { get; }
        public RibbonOrbDropDown OrbDropDown { get; } = new RibbonOrbDropDown();
        public bool CaptionBarVisible { get; set; }
        public RibbonOrbStyle OrbStyle { get; set; }
        public RibbonTheme ThemeColor { get; set; }
        public string OrbText { get => _orbText; set { _orbText = value; UpdateOrb(); } }
        public Image OrbImage { get => _orbImage; set { _orbImage = value; UpdateOrb(); } }
        public bool OrbVisible { get => _orbVisible; set { _orbVisible = value; UpdateOrb(); } }
        public Padding TabsMargin { get => _tabsMargin; set { _tabsMargin = value; Invalidate(); } }
        public Font RibbonTabFont { get => _tabFont ?? Font; set { _tabFont = value; Invalidate(); } }

        /// <summary>A minimized ribbon shows only its tab strip.</summary>
        public bool Minimized
        {
            get => _minimized;
            set { _minimized = value; _panels.Visible = !value; Height = 0; ScheduleBuild(); }
        }

        /// <summary>The tab whose panels are shown. Every assignment raises ActiveTabChanged.</summary>
        public RibbonTab ActiveTab
        {
            get => _activeTab;
            set { _activeTab = value; ScheduleBuild(); ActiveTabChanged?.Invoke(this, EventArgs.Empty); }
        }

        private void TabsChanged()
        {
            if (_activeTab == null || !Tabs.Contains(_activeTab))
            {
                RibbonTab first = null;
                foreach (var t in Tabs) if (t.Visible) { first = t; break; }
                if (_activeTab != null && first != null) ActiveTab = first;  // the active tab was removed
                else _activeTab = first;                                     // first tab of an empty ribbon, or none
            }
            ScheduleBuild();
        }

        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            base.SetBoundsCore(x, y, width, StripHeight + (_minimized ? 0 : PanelsHeight), specified);
        }

        private void UpdateOrb()
        {
            _orb.Visible = _orbVisible;
            _orb.Text = string.IsNullOrEmpty(_orbText) ? "File" : _orbText;
            _orb.Image = _orbImage;
            _orb.TextImageRelation = TextImageRelation.ImageBeforeText;
            _orb.Width = Math.Max(50, TextRenderer.MeasureText(_orb.Text, Font).Width + (_orbImage?.Width ?? 0) + 16);
            Invalidate();
        }

        /// <summary>Rebuilds the panel controls of the active tab once the handle exists (after the current event).</summary>
        internal void ScheduleBuild()
        {
            Invalidate();
            if (!IsHandleCreated || IsDisposed || _buildPending) return;
            _buildPending = true;
            BeginInvoke((MethodInvoker)Build);
        }

        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); Build(); }

        private void Build()
        {
            _buildPending = false;
            if (IsDisposed) return;
            _panels.SuspendLayout();
            foreach (var it in _built) it.Detach();
            _built.Clear();
            while (_panels.Controls.Count > 0) _panels.Controls[0].Dispose();
            var colors = Theme.ColorTable;
            BackColor = colors.TabStrip;
            _panels.BackColor = colors.PanelArea;
            _orb.BackColor = colors.Orb;
            if (_activeTab != null && !_minimized)
                foreach (var p in _activeTab.Panels)
                {
                    if (!p.Visible) continue;
                    var box = new Panel { Tag = p, Enabled = p.Enabled, ForeColor = colors.Text };
                    var caption = new Label { Text = p.Text, Dock = DockStyle.Bottom, Height = 18, TextAlign = ContentAlignment.MiddleCenter, ForeColor = Color.Gray };
                    EventHandler click = (s, e) => p.PerformClick();
                    box.Click += click;
                    caption.Click += click;
                    box.Paint += (s, e) => { using (var pen = new Pen(colors.Border)) e.Graphics.DrawLine(pen, box.Width - 1, 4, box.Width - 1, box.Height - 4); };
                    box.Controls.Add(caption);
                    p.Owner = this;
                    foreach (var item in p.Items)
                    {
                        var c = item.Attach(this);
                        if (c == null) continue;
                        _built.Add(item);
                        box.Controls.Add(c);
                    }
                    _panels.Controls.Add(box);
                }
            LayoutPanels();
            _panels.ResumeLayout();
            Invalidate();
        }

        /// <summary>Places the items inside each panel (in columns, or in rows for FlowsTo Right) and the panels side by side.</summary>
        internal void LayoutPanels()
        {
            int px = 2 - _panels.HorizontalScroll.Value;
            foreach (Control box in _panels.Controls)
            {
                var p = (RibbonPanel)box.Tag;
                bool rows = p.FlowsTo == RibbonPanelFlowDirection.Right;
                int x = 3, y = 3, line = 0, right = 0, rowWidth = 100;
                foreach (var item in p.Items)
                    if (item.Host != null && rows) rowWidth = Math.Max(rowWidth, item.Host.Width);
                foreach (var item in p.Items)
                {
                    var c = item.Host;
                    if (c == null || c.Parent != box) continue;
                    if (rows)
                    {
                        if (x > 3 && x + c.Width > rowWidth + 3) { x = 3; y += line + 2; line = 0; }
                        c.Location = new Point(x, y);
                        x += c.Width + 2; line = Math.Max(line, c.Height); right = Math.Max(right, x);
                    }
                    else
                    {
                        if (y > 3 && y + c.Height > ContentHeight + 3) { x += line + 2; y = 3; line = 0; }
                        c.Location = new Point(x, y);
                        y += c.Height + 2; line = Math.Max(line, c.Width); right = Math.Max(right, x + line + 2);
                    }
                }
                int captionWidth = TextRenderer.MeasureText(p.Text ?? "", Font).Width + 12;
                box.Bounds = new Rectangle(px, 2, Math.Max(right + 2, captionWidth), ContentHeight + 24);
                px += box.Width + 2;
            }
        }

        private IEnumerable<KeyValuePair<RibbonTab, Rectangle>> TabBounds()
        {
            int x = (_orbVisible ? _orb.Right : 0) + _tabsMargin.Left;
            foreach (var t in Tabs)
            {
                if (!t.Visible) continue;
                int w = TextRenderer.MeasureText(t.Text ?? "", RibbonTabFont).Width + 16;
                yield return new KeyValuePair<RibbonTab, Rectangle>(t, new Rectangle(x, _tabsMargin.Top, w, StripHeight - _tabsMargin.Top));
                x += w + 2;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var colors = Theme.ColorTable;
            e.Graphics.Clear(colors.TabStrip);
            using (var pen = new Pen(colors.Border))
            {
                e.Graphics.DrawLine(pen, 0, StripHeight - 1, Width, StripHeight - 1);
                e.Graphics.DrawLine(pen, 0, Height - 1, Width, Height - 1);
                foreach (var tb in TabBounds())
                {
                    var r = tb.Value;
                    bool active = tb.Key == _activeTab;
                    if (active)
                    {
                        using (var fill = new SolidBrush(colors.PanelArea)) e.Graphics.FillRectangle(fill, r.X, r.Y, r.Width, r.Height);
                        e.Graphics.DrawLines(pen, new[] { new Point(r.X, r.Bottom), new Point(r.X, r.Y), new Point(r.Right, r.Y), new Point(r.Right, r.Bottom) });
                    }
                    TextRenderer.DrawText(e.Graphics, tb.Key.Text, RibbonTabFont, r, active ? colors.Orb : colors.Text,
                        TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
                }
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            foreach (var tb in TabBounds())
                if (tb.Value.Contains(e.Location)) { ActiveTab = tb.Key; return; }
        }

        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); UpdateOrb(); ScheduleBuild(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing) { foreach (var it in _built) it.Detach(); _built.Clear(); Tips.Dispose(); OrbDropDown.Dispose(); }
            base.Dispose(disposing);
        }
    }
}
