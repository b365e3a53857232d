/*
 * Provides a tool-strip item that paints its text on one line, cut off with an ellipsis when it
 * does not fit, and that can stretch to fill the strip. With Spring on, CalculateOwnWidth sets its
 * width to the strip's width minus the widths of the other visible, non-overflow items. That
 * calculation reruns when the strip resizes, lays out, or gains or loses items, and when this
 * item's text or visibility changes. OnParentChanged moves those event subscriptions from the old
 * strip to the new one.
 */
using System.Windows.Forms;
using System.Windows.Forms.Design;


namespace SeldaRio.Forms
{
    [ToolStripItemDesignerAvailabilityAttribute(ToolStripItemDesignerAvailability.ToolStrip)]
    public class ToolStripAutoElipsisLabel : ToolStripButton
    {
        private bool _Spring;
        /// <summary>
        /// Changing Spring does not resize the item at once; the new value applies on the next
        /// recalculation.
        /// </summary>
        public bool Spring
        {
            get { return _Spring; }
            set { _Spring = value; }
        }

        public ToolStripAutoElipsisLabel()
        {
            _Spring = false;
            // Auto-sizing is off so that the width set by CalculateOwnWidth is kept.
            AutoSize = false;
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            TextFormatFlags flags = System.Windows.Forms.TextFormatFlags.EndEllipsis | System.Windows.Forms.TextFormatFlags.SingleLine;
            // Maps each of the nine ContentAlignment values to one vertical and one horizontal
            // flag, added to the single-line and end-ellipsis flags.
            switch (TextAlign)
            {
                case System.Drawing.ContentAlignment.TopLeft:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.Top | System.Windows.Forms.TextFormatFlags.Left;
                        break;
                    }
                case System.Drawing.ContentAlignment.TopCenter:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.Top | System.Windows.Forms.TextFormatFlags.HorizontalCenter;
                        break;
                    }
                case System.Drawing.ContentAlignment.TopRight:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.Top | System.Windows.Forms.TextFormatFlags.Right;
                        break;
                    }
                case System.Drawing.ContentAlignment.MiddleLeft:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.VerticalCenter | System.Windows.Forms.TextFormatFlags.Left;
                        break;
                    }
                case System.Drawing.ContentAlignment.MiddleCenter:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.VerticalCenter | System.Windows.Forms.TextFormatFlags.HorizontalCenter;
                        break;
                    }
                case System.Drawing.ContentAlignment.MiddleRight:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.VerticalCenter | System.Windows.Forms.TextFormatFlags.Right;
                        break;
                    }
                case System.Drawing.ContentAlignment.BottomLeft:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.Bottom | System.Windows.Forms.TextFormatFlags.Left;
                        break;
                    }
                case System.Drawing.ContentAlignment.BottomCenter:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.Bottom | System.Windows.Forms.TextFormatFlags.HorizontalCenter;
                        break;
                    }
                case System.Drawing.ContentAlignment.BottomRight:
                    {
                        flags |= System.Windows.Forms.TextFormatFlags.Bottom | System.Windows.Forms.TextFormatFlags.Right;
                        break;
                    }
            }
            // Starts at 0,0 with the item's own width and height, so the text is laid out over the
            // whole item.
            System.Drawing.Rectangle r = new System.Drawing.Rectangle(0, 0, Bounds.Width, Bounds.Height);
            TextRenderer.DrawText(e.Graphics, this.Text, this.Font, r, this.ForeColor, flags);
        }

        //Called when control is added to or removed from parent controls 
        protected override void OnParentChanged(ToolStrip oldParent, ToolStrip newParent)
        {
            base.OnParentChanged(oldParent, newParent);
            // Detaching from the old strip stops its events from resizing an item it no longer
            // holds.
            if (oldParent != null)
            {
                oldParent.SizeChanged -= OnParentSizeChanged;
                oldParent.ItemAdded -= OnParentItemAdded;
                oldParent.ItemRemoved -= OnParentItemRemoved;
                oldParent.Layout -= OnParentItemLayout;
            }
            if (newParent != null)
            {
                newParent.SizeChanged += OnParentSizeChanged;
                newParent.ItemAdded += OnParentItemAdded;
                newParent.ItemRemoved += OnParentItemRemoved;
                newParent.Layout += OnParentItemLayout;
                // Sizes the item at once for its new strip.
                CalculateOwnWidth();
            }
        }

        private void OnParentSizeChanged(object sender, System.EventArgs e)
        {
            CalculateOwnWidth(); 
        }

        private void OnParentItemAdded(object sender, System.EventArgs e)
        {
            CalculateOwnWidth();
        }
        private void OnParentItemRemoved(object sender, System.EventArgs e)
        {
            CalculateOwnWidth();
        }
        private void OnParentItemLayout(object sender, System.EventArgs e)
        {
            CalculateOwnWidth();
        }
        protected override void OnTextChanged(System.EventArgs e)
        {
            // The width is recalculated before TextChanged listeners run.
            CalculateOwnWidth();
            base.OnTextChanged(e);
        }
        private void CalculateOwnWidth()
        {
            if (Spring && Parent != null)
            {
                int nonSpringWidth = 0;
                foreach (ToolStripItem item in Parent.Items)
                {
                    // Only items that take up room on the strip count; this item and any hidden or
                    // overflowed items are left out.
                    if (!ReferenceEquals(item, this) && item.Visible && !item.IsOnOverflow)
                    {
                        nonSpringWidth += item.Width;
                    }
                }
                // Example: a 500 px strip with other items of 120 and 80 px gives 500 - 200 - 5 =
                // 295 px.
                Width = Parent.Width - nonSpringWidth -5;
            }
        }
        //Called when control is hidden or shown 
        protected override void OnVisibleChanged(System.EventArgs e)
        {
            CalculateOwnWidth();
            base.OnVisibleChanged(e);
        }
    }
}
