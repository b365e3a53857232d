// Stand-in for Steema TeeChart for .NET (commercial, not served): the Windows Forms chart control. It lays out
// header, legend, axes and line series and draws them with GDI+; left-drag zooms (right-to-left undoes), right-drag
// pans, the cursor tool follows the mouse and legend check boxes switch series on and off. Written from the callers.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Steema.TeeChart.Drawing;
using Steema.TeeChart.Styles;

namespace Steema.TeeChart
{
    public class TChart : Control
    {
        public Chart Chart { get; private set; }
        public bool AutoRepaint { get; set; }
        public Aspect Aspect { get; private set; }
        public ZoomSettings Zoom { get; private set; }
        public Panning Panning { get; private set; }
        public ToolsCollection Tools { get; private set; }
        public ChartExport Export { get; private set; }
        public ChartImport Import { get; private set; }
        public ChartPrinter Printer { get; private set; }

        public Axes Axes { get { return Chart.Axes; } }
        public SeriesCollection Series { get { return Chart.Series; } }
        public Legend Legend { get { return Chart.Legend; } }
        public ChartPanel Panel { get { return Chart.Panel; } }
        public ChartHeader Header { get { return Chart.Header; } }
        public Graphics3D Graphics3D { get { return Chart.Graphics3D; } }

        public event EventHandler Zoomed;
        public event EventHandler UndoneZoom;
        public new event EventHandler Scroll;
        public event PaintChartEventHandler AfterDraw;
        public event GetLegendTextEventHandler GetLegendText;

        Point? dragStart;
        Point dragNow;
        MouseButtons dragButton;

        public TChart()
        {
            Chart = new Chart(this);
            // View3D is set, but nothing here reads it, so the chart is always drawn flat;
            // TeeChart draws its series with 3D depth while View3D is on.
            Aspect = new Aspect { View3D = true };
            Zoom = new ZoomSettings(this);
            Panning = new Panning();
            Tools = new ToolsCollection(Chart);
            Export = new ChartExport(this);
            Import = new ChartImport(this);
            Printer = new ChartPrinter(this);
            AutoRepaint = true;
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            // the chart has its window from the start, so that callers may Invoke on it before it is shown
            CreateHandle();
        }

        internal void RaiseUndoneZoom() { if (UndoneZoom != null) UndoneZoom(this, EventArgs.Empty); }
        internal void RaiseScroll() { if (Scroll != null) Scroll(this, EventArgs.Empty); }

        protected override void OnPaint(PaintEventArgs e)
        {
            Draw(e.Graphics, ClientRectangle);
        }

        /// <summary>Lays the chart out and draws it onto g at the control's size.</summary>
        public void Draw(Graphics g)
        {
            Draw(g, new Rectangle(0, 0, Math.Max(Width, 1), Math.Max(Height, 1)));
        }

        internal void Draw(Graphics g, Rectangle bounds)
        {
            var g3 = new Graphics3D(g, Chart.Font);
            Chart.Graphics3D = g3;
            try
            {
                LayoutChart(g3, bounds);
                PaintChart(g3, bounds);
            }
            catch (ArgumentOutOfRangeException)
            {
                // series changed by another thread while drawing: the next refresh draws them
            }
            if (AfterDraw != null) AfterDraw(this, g3);
        }

        string LegendText(int index)
        {
            var e = new GetLegendTextEventArgs(index, Series[index].Title);
            if (GetLegendText != null) GetLegendText(this, e);
            return e.Text;
        }

        void LayoutChart(Graphics3D g, Rectangle b)
        {
            var p = Panel;
            Func<double, int, int> m = (v, size) => (int)(p.MarginUnits == PanelMarginUnits.Pixels ? v : v * size / 100.0);
            int fh = g.FontHeight;
            int left = b.Left + m(p.MarginLeft, b.Width), right = b.Right - m(p.MarginRight, b.Width);
            int top = b.Top + m(p.MarginTop, b.Height), bottom = b.Bottom - m(p.MarginBottom, b.Height);
            if (Header.Visible && !String.IsNullOrEmpty(Header.Text)) top += fh + 4;
            bottom -= fh + 6;

            var lg = Legend;
            lg.Items.Clear();
            // With LegendStyles.Values no legend is laid out or drawn at all, whereas TeeChart
            // then lists the point values of a series.
            if (lg.Visible && lg.LegendStyle != LegendStyles.Values)
            {
                for (int i = 0; i < Series.Count; i++) lg.Items.Add(new LegendItem { Text = LegendText(i), Series = Series[i] });
                int symbol = lg.Symbol.Visible ? 20 : 0, box = lg.CheckBoxes ? 14 : 0, rowH = Math.Max(fh, box) + 2 + lg.VertSpacing;
                int textW = lg.Items.Count == 0 ? 0 : lg.Items.Max(it => Utils.Round(g.TextWidth(it.Text)));
                if (lg.Vertical)
                {
                    if (lg.AutoSize) { lg.Width = textW + symbol + box + 12; lg.Height = lg.Items.Count * rowH + 8; }
                    int x = lg.Alignment == LegendAlignments.Right ? right - lg.Width : left;
                    lg.Bounds = new Rectangle(x, top, lg.Width, Math.Min(lg.Height, bottom - top));
                    if (lg.Alignment == LegendAlignments.Right) right = x - lg.HorizMargin - 8; else left = x + lg.Width + lg.HorizMargin + 8;
                    for (int i = 0; i < lg.Items.Count; i++) lg.Items[i].Bounds = new Rectangle(lg.Bounds.X + 4, lg.Bounds.Y + 4 + i * rowH, lg.Width - 8, rowH);
                }
                else
                {
                    int itemW = textW + symbol + box + 12;
                    if (lg.AutoSize) { lg.Width = Math.Max(1, itemW * lg.Items.Count); lg.Height = rowH + 8; }
                    int y = lg.Alignment == LegendAlignments.Top ? top : bottom + fh + 6 - lg.Height;
                    lg.Bounds = new Rectangle(left + Math.Max(0, (right - left - lg.Width) / 2), y, lg.Width, lg.Height);
                    if (lg.Alignment == LegendAlignments.Top) top += lg.Height + 4; else bottom -= lg.Height + 4;
                    for (int i = 0; i < lg.Items.Count; i++) lg.Items[i].Bounds = new Rectangle(lg.Bounds.X + 4 + i * itemW, lg.Bounds.Y + 4, itemW, rowH);
                }
            }
            else lg.Bounds = Rectangle.Empty;

            Chart.ChartRect = new Rectangle(left, top, Math.Max(1, right - left), Math.Max(1, bottom - top));
            var r = Chart.ChartRect;
            foreach (var a in VerticalAxes())
            {
                a.IStartPos = r.Top; a.IEndPos = r.Bottom;
                a.Position = a.OtherSide ? r.Right - (int)a.RelativePosition : r.Left + (int)a.RelativePosition;
                a.AdjustAutomatic();
            }
            var bottomAxis = Axes.Bottom;
            bottomAxis.IStartPos = r.Left; bottomAxis.IEndPos = r.Right; bottomAxis.Position = r.Bottom;
            bottomAxis.AdjustAutomatic();
        }

        IEnumerable<Axis> VerticalAxes()
        {
            var list = Axes.Custom.ToList();
            if (Series.Any(s => s.CustomVertAxis == null)) list.Insert(0, Axes.Left);
            return list;
        }

        void PaintChart(Graphics3D g3, Rectangle b)
        {
            var g = g3.Graphics;
            var r = Chart.ChartRect;
            int fh = g3.FontHeight;
            using (var bg = new SolidBrush(Panel.Color)) g.FillRectangle(bg, b);
            if (Panel.Bevel.Width > 0)
                using (var pen = new Pen(Panel.Bevel.ColorOne, Panel.Bevel.Width)) g.DrawRectangle(pen, b.X, b.Y, b.Width - 1, b.Height - 1);
            if (Header.Visible && !String.IsNullOrEmpty(Header.Text))
                g.DrawString(Header.Text, Chart.Font, Brushes.Black, b.Left + (b.Width - g3.TextWidth(Header.Text)) / 2, r.Top - fh - 4);

            var bottom = Axes.Bottom;
            using (var gridPen = new Pen(Color.LightGray) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dot })
            {
                foreach (var v in bottom.LabelValues(110))
                {
                    int x = bottom.CalcXPosValue(v);
                    if (x < r.Left || x > r.Right) continue;
                    if (bottom.Grid.Visible) g.DrawLine(gridPen, x, r.Top, x, r.Bottom);
                    string text = bottom.LabelText(v);
                    g.DrawString(text, Chart.Font, Brushes.Black, x - g3.TextWidth(text) / 2, r.Bottom + 3);
                }
                foreach (var a in VerticalAxes())
                {
                    using (var pen = new Pen(a.AxisPen.Color, a.AxisPen.Width)) g.DrawLine(pen, a.Position, r.Top, a.Position, r.Bottom);
                    foreach (var v in a.LabelValues(40))
                    {
                        int y = a.CalcYPosValue(v);
                        if (y < r.Top || y > r.Bottom) continue;
                        if (a.Grid.Visible) g.DrawLine(gridPen, r.Left, y, r.Right, y);
                        string text = a.LabelText(v);
                        float x = a.OtherSide ? a.Position + 3 : a.Position - 3 - g3.TextWidth(text);
                        g.DrawString(text, Chart.Font, Brushes.Black, x, y - fh / 2);
                    }
                    if (a.Title.Visible && !String.IsNullOrEmpty(a.Title.Text))
                        g3.RotateLabel(a.OtherSide ? a.Position + 4 : a.Position - 4 - fh, r.Top + r.Height / 2, a.Title.Text, 90);
                }
            }
            g.DrawRectangle(Pens.Gray, r);

            var clip = g.Clip;
            g.SetClip(r);
            foreach (var s in Series.ToList())
            {
                if (!s.Active) continue;
                var axis = s.CustomVertAxis ?? Axes.Left;
                var points = new List<PointF>();
                // Each series is stroked with a one-pixel pen in its own Color, so ColorEach,
                // marks and TreatNulls make no difference to what is painted.
                using (var pen = new Pen(s.Color))
                {
                    for (int i = 0; i <= s.Count; i++)
                    {
                        if (i == s.Count || s.IsNull(i))
                        {
                            if (points.Count > 1) g.DrawLines(pen, points.ToArray());
                            else if (points.Count == 1) g.DrawRectangle(pen, points[0].X, points[0].Y, 1, 1);
                            points.Clear();
                            continue;
                        }
                        points.Add(new PointF(bottom.CalcXPosValue(s.XValues[i]), axis.CalcYPosValue(s.YValues[i])));
                    }
                }
            }
            foreach (var t in Tools)
            {
                if (!t.Active) continue;
                var cursor = t as Steema.TeeChart.Tools.CursorTool;
                if (cursor != null)
                {
                    int x = bottom.CalcXPosValue(cursor.XValue);
                    g.DrawLine(Pens.Blue, x, r.Top, x, r.Bottom);
                }
                var note = t as Steema.TeeChart.Tools.Annotation;
                if (note != null && !String.IsNullOrEmpty(note.Text))
                {
                    var size = g.MeasureString(note.Text, Chart.Font);
                    float x = note.Position == Steema.TeeChart.Tools.AnnotationPositions.RightTop || note.Position == Steema.TeeChart.Tools.AnnotationPositions.RightBottom ? r.Right - size.Width - 6 : r.Left + 4;
                    float y = note.Position == Steema.TeeChart.Tools.AnnotationPositions.LeftTop || note.Position == Steema.TeeChart.Tools.AnnotationPositions.RightTop ? r.Top + 4 : r.Bottom - size.Height - 6;
                    g.FillRectangle(Brushes.LightYellow, x, y, size.Width + 2, size.Height + 2);
                    g.DrawRectangle(Pens.Black, x, y, size.Width + 2, size.Height + 2);
                    g.DrawString(note.Text, Chart.Font, Brushes.Black, x + 1, y + 1);
                }
            }
            if (dragStart.HasValue && dragButton == MouseButtons.Left)
                g.DrawRectangle(Pens.Black, Math.Min(dragStart.Value.X, dragNow.X), Math.Min(dragStart.Value.Y, dragNow.Y), Math.Abs(dragNow.X - dragStart.Value.X), Math.Abs(dragNow.Y - dragStart.Value.Y));
            g.Clip = clip;

            var lg = Legend;
            if (lg.Bounds != Rectangle.Empty)
            {
                g.FillRectangle(Brushes.White, lg.Bounds);
                g.DrawRectangle(Pens.Black, lg.Bounds);
                foreach (var it in lg.Items)
                {
                    int x = it.Bounds.X, y = it.Bounds.Y;
                    if (lg.CheckBoxes)
                    {
                        g.DrawRectangle(Pens.Black, x, y + 1, 10, 10);
                        if (it.Series.Active) { g.DrawLine(Pens.Black, x + 2, y + 6, x + 4, y + 9); g.DrawLine(Pens.Black, x + 4, y + 9, x + 9, y + 3); }
                        x += 14;
                    }
                    if (lg.Symbol.Visible)
                    {
                        using (var pen = new Pen(it.Series.Color, 2)) g.DrawLine(pen, x, y + fh / 2 + 1, x + 16, y + fh / 2 + 1);
                        x += 20;
                    }
                    using (var brush = new SolidBrush(lg.FontSeriesColor ? it.Series.Color : Color.Black))
                        g.DrawString(it.Text, Chart.Font, brush, x, y);
                }
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            var item = Legend.CheckBoxes ? Legend.Items.FirstOrDefault(it => it.Bounds.Contains(e.Location)) : null;
            if (item != null && e.Button == MouseButtons.Left)
            {
                item.Series.Active = !item.Series.Active;
                Invalidate();
                return;
            }
            if (!Chart.ChartRect.Contains(e.Location)) return;
            if ((e.Button == MouseButtons.Left && Zoom.Allow) || (e.Button == MouseButtons.Right && Panning.Allow != ScrollModes.None))
            {
                dragStart = dragNow = e.Location;
                dragButton = e.Button;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            foreach (var cursor in Tools.OfType<Steema.TeeChart.Tools.CursorTool>().Where(c => c.Active && c.FollowMouse))
            {
                if (!Chart.ChartRect.Contains(e.Location)) continue;
                var vertical = Series.Count > 0 && Series[0].CustomVertAxis != null ? Series[0].CustomVertAxis : Axes.Left;
                cursor.Move(Axes.Bottom.CalcPosPoint(e.X), vertical.CalcPosPoint(e.Y));
                Invalidate();
            }
            if (!dragStart.HasValue) return;
            if (dragButton == MouseButtons.Right)
            {
                int dx = e.X - dragNow.X, dy = e.Y - dragNow.Y;
                if (Panning.Allow == ScrollModes.Both || Panning.Allow == ScrollModes.Horizontal)
                    Axes.Bottom.Scroll(Axes.Bottom.CalcPosPoint(Axes.Bottom.IStartPos) - Axes.Bottom.CalcPosPoint(Axes.Bottom.IStartPos + dx), false);
                if (Panning.Allow == ScrollModes.Both || Panning.Allow == ScrollModes.Vertical)
                    foreach (var a in VerticalAxes())
                    {
                        double d = a.CalcPosPoint(a.IStartPos) - a.CalcPosPoint(a.IStartPos + dy);
                        a.SetMinMax(a.Minimum - d, a.Maximum - d);
                    }
            }
            dragNow = e.Location;
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (dragStart.HasValue && dragButton == MouseButtons.Left && e.Button == MouseButtons.Left)
            {
                var start = dragStart.Value;
                dragStart = null;
                if (e.X > start.X + 3 && e.Y > start.Y + 3)
                {
                    Zoom.x0 = start.X; Zoom.y0 = start.Y; Zoom.x1 = e.X; Zoom.y1 = e.Y;
                    var b = Axes.Bottom;
                    if (!Zoom.savedMin.HasValue) { Zoom.savedMin = b.Minimum; Zoom.savedMax = b.Maximum; }
                    // Only the bottom axis gets the new range and the vertical axes keep theirs,
                    // whereas TeeChart by default zooms in both directions.
                    b.SetMinMax(b.CalcPosPoint(start.X), b.CalcPosPoint(e.X));
                    if (Zoomed != null) Zoomed(this, EventArgs.Empty);
                }
                else if (e.X < start.X - 3)
                    Zoom.Undo();
                Invalidate();
            }
            else if (e.Button == dragButton)
                dragStart = null;
            base.OnMouseUp(e);
        }
    }
}
