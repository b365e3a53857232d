using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;

namespace SeldaRio.Forms.Charting
{
    /// <summary>
    /// A chart that the user zooms with the mouse: the wheel zooms in and out around the mouse position (while the
    /// modifier key is held), a dragged rectangle zooms to its range, a double click shows all again. Zooming acts on
    /// the axes of the first chart area that EnableMouseZoomingX/Y allow. A horizontal ruler (a vertical line at an X
    /// value, labelled with that value) can be shown.
    /// </summary>
    public class AdvancedChart : Chart
    {
        private const double WheelZoomFactor = 0.8;

        private Point? _dragStart;
        private Rectangle _dragRectangle;

        public AdvancedChart()
        {
            HorizontalRulerPosition = double.NaN;
            HorizontalRulerXValueFormat = "{0:F2}";
        }

        [DefaultValue(false)]
        public bool EnableMouseWheelZoom { get; set; }

        [DefaultValue(false)]
        public bool EnableMouseZoomingX { get; set; }

        [DefaultValue(false)]
        public bool EnableMouseZoomingY { get; set; }

        /// <summary>The key that must be held while the wheel zooms (Keys.None: none).</summary>
        [DefaultValue(Keys.None)]
        public Keys MouseWheelZoomModifier { get; set; }

        /// <summary>The X value at which the ruler stands (NaN: nowhere).</summary>
        public double HorizontalRulerPosition
        {
            get { return _HorizontalRulerPosition; }
            set
            {
                _HorizontalRulerPosition = value;
                Invalidate();
            }
        }
        private double _HorizontalRulerPosition;

        [DefaultValue(false)]
        public bool HorizontalRulerVisible
        {
            get { return _HorizontalRulerVisible; }
            set
            {
                _HorizontalRulerVisible = value;
                Invalidate();
            }
        }
        private bool _HorizontalRulerVisible;

        /// <summary>The composite format of the ruler's label, e.g. "{0:F2}".</summary>
        public string HorizontalRulerXValueFormat { get; set; }

        private Axis ZoomAxisX
        {
            get { return ChartAreas.Count > 0 && EnableMouseZoomingX ? ChartAreas[0].AxisX : null; }
        }

        private Axis ZoomAxisY
        {
            get { return ChartAreas.Count > 0 && EnableMouseZoomingY ? ChartAreas[0].AxisY : null; }
        }

        /// <summary>Sets the axis' range to the values at the two pixel positions.</summary>
        private static void ZoomAxis(Axis axis, double position1, double position2)
        {
            if (axis == null || position1 == position2)
                return;
            double value1 = axis.PixelPositionToValue(position1);
            double value2 = axis.PixelPositionToValue(position2);
            axis.Minimum = Math.Min(value1, value2);
            axis.Maximum = Math.Max(value1, value2);
        }

        /// <summary>Shows the whole range of the points again.</summary>
        private void ResetZoom()
        {
            foreach (ChartArea area in ChartAreas)
            {
                area.AxisX.Minimum = area.AxisX.Maximum = double.NaN;
                area.AxisY.Minimum = area.AxisY.Maximum = double.NaN;
            }
            Invalidate();
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!EnableMouseWheelZoom || ModifierKeys != MouseWheelZoomModifier)
                return;
            // Each notch shrinks (or widens) the range shown, the value under the mouse staying where it is.
            double factor = e.Delta > 0 ? WheelZoomFactor : 1 / WheelZoomFactor;
            ZoomAround(ZoomAxisX, e.X, factor);
            ZoomAround(ZoomAxisY, e.Y, factor);
            Invalidate();
        }

        private static void ZoomAround(Axis axis, double position, double factor)
        {
            if (axis == null)
                return;
            double value = axis.PixelPositionToValue(position);
            axis.Minimum = value - (value - axis.ScaleView.ViewMinimum) * factor;
            axis.Maximum = value + (axis.ScaleView.ViewMaximum - value) * factor;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left && (ZoomAxisX != null || ZoomAxisY != null))
                _dragStart = e.Location;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (_dragStart == null)
                return;
            Point start = _dragStart.Value;
            _dragRectangle = Rectangle.FromLTRB(Math.Min(start.X, e.X), Math.Min(start.Y, e.Y), Math.Max(start.X, e.X), Math.Max(start.Y, e.Y));
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (_dragStart == null)
                return;
            Point start = _dragStart.Value;
            _dragStart = null;
            _dragRectangle = Rectangle.Empty;
            // A click without a drag zooms nothing.
            if (Math.Abs(start.X - e.X) > 3 || Math.Abs(start.Y - e.Y) > 3)
            {
                if (Math.Abs(start.X - e.X) > 3)
                    ZoomAxis(ZoomAxisX, start.X, e.X);
                if (Math.Abs(start.Y - e.Y) > 3)
                    ZoomAxis(ZoomAxisY, start.Y, e.Y);
            }
            Invalidate();
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (ZoomAxisX != null || ZoomAxisY != null)
                ResetZoom();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (HorizontalRulerVisible && !double.IsNaN(HorizontalRulerPosition) && ChartAreas.Count > 0)
            {
                float x = (float)ChartAreas[0].AxisX.ValueToPixelPosition(HorizontalRulerPosition);
                e.Graphics.DrawLine(Pens.Red, x, 0, x, Height);
                e.Graphics.DrawString(string.Format(HorizontalRulerXValueFormat, HorizontalRulerPosition), Font, Brushes.Red, x + 2, 2);
            }
            if (!_dragRectangle.IsEmpty)
            {
                using (Pen pen = new Pen(Color.Gray) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dash })
                    e.Graphics.DrawRectangle(pen, _dragRectangle);
            }
        }
    }
}
