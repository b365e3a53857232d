// Stand-in for the Office-style Ribbon control library for Windows Forms, written from its callers.
// This file: RibbonTab (a page of the ribbon holding panels) and RibbonPanel (a captioned group of items). A change
// of their contents or visibility makes the ribbon that shows them lay itself out again.
using System.ComponentModel;

namespace System.Windows.Forms
{
    public class RibbonTab : Component
    {
        private string _text;
        private bool _visible = true;

        public RibbonTab() { Panels = new RibbonCollection<RibbonPanel>(() => Owner?.ScheduleBuild()); }

        internal Ribbon Owner { get; set; }
        public RibbonCollection<RibbonPanel> Panels { get; }
        public string Text { get => _text; set { _text = value; Owner?.ScheduleBuild(); } }
        public bool Visible { get => _visible; set { _visible = value; Owner?.ScheduleBuild(); } }
        public string Value { get; set; }
    }

    public class RibbonPanel : Component
    {
        private string _text;
        private bool _visible = true, _enabled = true;
        private RibbonPanelFlowDirection _flowsTo;

        public RibbonPanel() { Items = new RibbonCollection<RibbonItem>(() => Owner?.ScheduleBuild()); }

        /// <summary>The ribbon that last showed this panel.</summary>
        internal Ribbon Owner { get; set; }
        public RibbonCollection<RibbonItem> Items { get; }
        public string Text { get => _text; set { _text = value; Owner?.ScheduleBuild(); } }
        public bool Visible { get => _visible; set { _visible = value; Owner?.ScheduleBuild(); } }
        public bool Enabled { get => _enabled; set { _enabled = value; Owner?.ScheduleBuild(); } }
        public RibbonPanelFlowDirection FlowsTo { get => _flowsTo; set { _flowsTo = value; Owner?.ScheduleBuild(); } }
        public bool ButtonMoreVisible { get; set; } = true;
        public bool ButtonMoreEnabled { get; set; } = true;

        /// <summary>Raised by a click on the panel's background or caption.</summary>
        public event EventHandler Click;
        internal void PerformClick() => Click?.Invoke(this, EventArgs.Empty);
    }
}
