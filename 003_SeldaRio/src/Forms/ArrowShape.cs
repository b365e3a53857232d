/*
 * Draws one arrow, a straight shaft plus two angled head strokes, across the control's client area
 * in its ForeColor. Direction, head size and stroke width live in fields that the constructor sets
 * and the properties change. Each setter, and each change of size or fore colour, calls Invalidate
 * so that OnPaint redraws from the current values. All geometry is worked out again on every paint
 * from Width and Height, so the arrow follows the control as it resizes.
 */
namespace SeldaRio.Forms
{
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;

    public class ArrowShape : Control
    {
        /// <summary>
        /// How far, in pixels, each head stroke reaches back along the shaft and out to either side
        /// of it; defaults to 10.
        /// </summary>
        private int _ArrowHeadSize;
        private ArrowDirection _ArrowDirection;
        /// <summary>
        /// Pen width for the shaft and head; it also sets the x1/x2 insets in OnPaint. Defaults to
        /// 5.
        /// </summary>
        private int _LineWidth;
        public ArrowDirection ArrowDirection
        {
            get
            {
                return this._ArrowDirection;
            }

            set
            {
                this._ArrowDirection = value;
                // Invalidate only queues a repaint, so the new direction shows at the next
                // OnPaint.
                this.Invalidate();
            }
        }

        public int ArrowHeadSize
        {
            get
            {
                return this._ArrowHeadSize;
            }

            set
            {
                this._ArrowHeadSize = value;
                this.Invalidate();
            }
        }

        public int LineWidth
        {
            get
            {
                return this._LineWidth;
            }

            set
            {
                this._LineWidth = value;
                this.Invalidate();
            }
        }

        public ArrowShape()
        {
            this._ArrowHeadSize = 10;
            this._ArrowDirection = ArrowDirection.Down;
            this._LineWidth = 5;
            // Allows a BackColor with alpha, so only the strokes cover what lies behind the
            // control.
            this.SetStyle(ControlStyles.SupportsTransparentBackColor, value: true);
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            // Arrow positions come from Width and Height, so a resize must force a full repaint.
            this.Invalidate();
        }

        protected override void OnForeColorChanged(EventArgs e)
        {
            base.OnForeColorChanged(e);
            this.Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var thePen = new Pen(this.ForeColor, this.LineWidth);
            // x1 and x2 are small insets around half the pen width that pull wide strokes in from
            // the edges. Math.Round rounds halves to even: LineWidth 5 gives 1.5→2 and 3.5→4, so
            // x1 = 2 and x2 = 4; LineWidth 1 gives x1 = 0 and x2 = 2. The checked casts throw
            // OverflowException instead of wrapping.
            int x1 = checked((int)Math.Round(unchecked((double)this.LineWidth / 2.0 - 1.0)));
            int x2 = checked((int)Math.Round(unchecked((double)this.LineWidth / 2.0 + 1.0)));
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            switch (this._ArrowDirection)
            {
                case ArrowDirection.Left:
                    {
                        // Shaft along the vertical middle from x2 to the right edge; the head is
                        // at the left, with its tip inset by x1.
                        e.Graphics.DrawLine(thePen, x2, checked((int)Math.Round(unchecked((double)this.Height / 2.0))), this.Width, checked((int)Math.Round(unchecked((double)this.Height / 2.0))));
                        // Each head stroke ends x1 past the centre line on the opposite side, so
                        // the two strokes cross at the tip. With Height 40, size 10 and x1 2, the
                        // strokes are (12,10)→(2,22) and (12,30)→(2,18).
                        e.Graphics.DrawLine(thePen, checked(this._ArrowHeadSize + x1), checked((int)Math.Round(unchecked((double)this.Height / 2.0 - (double)this._ArrowHeadSize))), x1, checked((int)Math.Round(unchecked((double)this.Height / 2.0 + (double)x1))));
                        e.Graphics.DrawLine(thePen, checked(this._ArrowHeadSize + x1), checked((int)Math.Round(unchecked((double)this.Height / 2.0 + (double)this._ArrowHeadSize))), x1, checked((int)Math.Round(unchecked((double)this.Height / 2.0 - (double)x1))));
                        break;
                    }

                case ArrowDirection.Right:
                    {
                        // Same shaft as Left, from x2 to Width; the head mirrors Left, with its
                        // tip at Width - x1.
                        e.Graphics.DrawLine(thePen, x2, checked((int)Math.Round(unchecked((double)this.Height / 2.0))), this.Width, checked((int)Math.Round(unchecked((double)this.Height / 2.0))));
                        e.Graphics.DrawLine(thePen, checked(this.Width - this._ArrowHeadSize - x1), checked((int)Math.Round(unchecked((double)this.Height / 2.0 - (double)this._ArrowHeadSize))), checked(this.Width - x1), checked((int)Math.Round(unchecked((double)this.Height / 2.0 + (double)x1))));
                        e.Graphics.DrawLine(thePen, checked(this.Width - this._ArrowHeadSize - x1), checked((int)Math.Round(unchecked((double)this.Height / 2.0 + (double)this._ArrowHeadSize))), checked(this.Width - x1), checked((int)Math.Round(unchecked((double)this.Height / 2.0 - (double)x1))));
                        break;
                    }

                case ArrowDirection.Up:
                    {
                        // Shaft down the horizontal middle from x2 to the bottom edge; the head
                        // strokes start at y = x1 and cross just past the centre line, as in Left.
                        e.Graphics.DrawLine(thePen, checked((int)Math.Round(unchecked((double)this.Width / 2.0))), x2, checked((int)Math.Round(unchecked((double)this.Width / 2.0))), this.Height);
                        e.Graphics.DrawLine(thePen, checked((int)Math.Round(unchecked((double)this.Width / 2.0 + (double)x1))), x1, checked((int)Math.Round(unchecked((double)this.Width / 2.0 - (double)this._ArrowHeadSize))), checked(x1 + this._ArrowHeadSize));
                        e.Graphics.DrawLine(thePen, checked((int)Math.Round(unchecked((double)this.Width / 2.0 - (double)x1))), x1, checked((int)Math.Round(unchecked((double)this.Width / 2.0 + (double)this._ArrowHeadSize))), checked(x1 + this._ArrowHeadSize));
                        break;
                    }

                case ArrowDirection.Down:
                    {
                        // Shaft from the top edge to Height - x2; the head strokes run from Height
                        // - size out to Height - x1 and cross at the tip.
                        e.Graphics.DrawLine(thePen, checked((int)Math.Round(unchecked((double)this.Width / 2.0))), 0, checked((int)Math.Round(unchecked((double)this.Width / 2.0))), checked(this.Height - x2));
                        e.Graphics.DrawLine(thePen, checked((int)Math.Round(unchecked((double)this.Width / 2.0 - (double)this._ArrowHeadSize))), checked(this.Height - this._ArrowHeadSize), checked((int)Math.Round(unchecked((double)this.Width / 2.0 + (double)x1))), checked(this.Height - x1));
                        e.Graphics.DrawLine(thePen, checked((int)Math.Round(unchecked((double)this.Width / 2.0 + (double)this._ArrowHeadSize))), checked(this.Height - this._ArrowHeadSize), checked((int)Math.Round(unchecked((double)this.Width / 2.0 - (double)x1))), checked(this.Height - x1));
                        break;
                    }
            }
        }
    }
}
