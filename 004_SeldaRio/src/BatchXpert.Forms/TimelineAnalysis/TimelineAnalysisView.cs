/*
 * Draws the batches in SelectedBatches on one time axis. A tick band runs across the top; each
 * batch gets a bold title row and one row per visible unit, with a unit bar and alternating step
 * shades inside it. Draw does all the painting and serves the screen, printing and image export
 * alike. GetRange supplies the shown range: the dragged zoom, or the span from the earliest start
 * to the latest unit end. The mouse handlers record the drag start and pointer x, and OnPaint
 * draws the ruler and drag rectangle from them.
 */
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchReport;

namespace SeldaRio.BatchXpert.Forms.TimelineAnalysis
{
    /// <summary>
    /// The selected batches on one time axis: a row per unit with a bar from its start to its end, the steps marked
    /// inside. With ZoomActive a drag picks the time range (right click shows all again); with RulerActive a line
    /// follows the mouse and names its time.
    /// </summary>
    public class TimelineAnalysisView : UserControl
    {
        /// <summary>
        /// Pixels reserved left of the plot for names. TimeAt uses the same offset, so mouse x
        /// lines up with the drawn axis.
        /// </summary>
        private const int LabelWidth = 200;
        private const int AxisHeight = 24;
        private readonly ObservableCollection<Batch> _SelectedBatches = new ObservableCollection<Batch>();
        private bool _ShowSideUnits;
        /// <summary>
        /// Null while no zoom is set, and GetRange then falls back to the batches' own span. Both
        /// are set together on a drag.
        /// </summary>
        private DateTime? zoomFrom, zoomTo;
        /// <summary>
        /// dragStartX is where a left drag began in zoom mode, null otherwise. mouseX is the last
        /// pointer x and feeds both the ruler and the drag rectangle.
        /// </summary>
        private int? dragStartX, mouseX;

        public TimelineAnalysisView()
        {
            DoubleBuffered = true;
            BackColor = Color.White;
            ResizeRedraw = true;
            _SelectedBatches.CollectionChanged += (s, e) => Invalidate();
        }

        public ObservableCollection<Batch> SelectedBatches
        {
            get { return _SelectedBatches; }
        }

        /// <summary>
        /// ZoomActive and RulerActive are read only by the mouse handlers and OnPaint; setting them
        /// does not repaint.
        /// </summary>
        public bool ZoomActive { get; set; }

        public bool RulerActive { get; set; }

        public bool ShowSideUnits
        {
            get { return _ShowSideUnits; }
            set { _ShowSideUnits = value; Invalidate(); }
        }

        public PrintDocument GetPrintDocument()
        {
            var document = new PrintDocument { DocumentName = "Timeline" };
            // The page is drawn into its margin bounds with no ruler. Rows past the margin are
            // clipped, since only one page is produced.
            document.PrintPage += (s, e) => Draw(e.Graphics, e.MarginBounds, null);
            return document;
        }

        public void SaveCurrentViewToImage(string fileName, ImageFormat format)
        {
            // The image is at least 800×400 even when the control is smaller, and it holds neither
            // the ruler nor the drag rectangle.
            using (var bitmap = new Bitmap(Math.Max(ClientSize.Width, 800), Math.Max(ClientSize.Height, 400)))
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                {
                    g.Clear(Color.White);
                    Draw(g, new Rectangle(0, 0, bitmap.Width, bitmap.Height), null);
                }
                bitmap.Save(fileName, format);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Draw(e.Graphics, ClientRectangle, RulerActive ? mouseX : null);
            // The translucent drag rectangle spans the whole height between the drag start and the
            // pointer.
            if (ZoomActive && dragStartX.HasValue && mouseX.HasValue)
                using (var brush = new SolidBrush(Color.FromArgb(60, Color.SteelBlue)))
                    e.Graphics.FillRectangle(brush, Math.Min(dragStartX.Value, mouseX.Value), 0, Math.Abs(mouseX.Value - dragStartX.Value), Height);
        }

        private Unit[] VisibleUnits(Batch batch)
        {
            return batch.Units.Where(u => _ShowSideUnits || u.UnitType == EnumUnitType.MainUnit).ToArray();
        }

        private bool GetRange(out DateTime from, out DateTime to)
        {
            from = to = DateTime.MinValue;
            if (_SelectedBatches.Count == 0) return false;
            // The default end is the latest unit EndTime; a batch without units contributes its
            // own EndTime.
            from = zoomFrom ?? _SelectedBatches.Min(b => b.StartTime);
            to = zoomTo ?? _SelectedBatches.Max(b => b.Units.Count == 0 ? b.EndTime : b.Units.Max(u => u.EndTime));
            // A zero or negative span would divide by zero in the x mapping, so it is widened to
            // one minute; for example 08:00–08:00 becomes 08:00–08:01.
            if (to <= from) to = from.AddMinutes(1);
            return true;
        }

        private void Draw(Graphics g, Rectangle bounds, int? rulerX)
        {
            DateTime from, to;
            if (!GetRange(out from, out to)) return;
            int plotLeft = bounds.Left + LabelWidth, plotWidth = Math.Max(1, bounds.Width - LabelWidth - 10);
            // Maps a time linearly onto the plot. For example, with range 08:00–10:00, plotLeft
            // 200 and plotWidth 400, 09:00 lands at x 400.
            Func<DateTime, float> x = t => plotLeft + (float)((t - from).TotalSeconds / (to - from).TotalSeconds * plotWidth);

            // time axis with five ticks
            for (int i = 0; i <= 4; i++)
            {
                // Ticks fall at 0, ¼, … 1 of the range. Each label is shifted left where needed so
                // it never runs past the right edge.
                DateTime tick = from.AddTicks((to - from).Ticks * i / 4);
                float tx = x(tick);
                g.DrawLine(Pens.LightGray, tx, bounds.Top + AxisHeight - 4, tx, bounds.Bottom);
                string label = tick.ToString("g");
                g.DrawString(label, Font, Brushes.Black, Math.Min(tx, bounds.Right - g.MeasureString(label, Font).Width), bounds.Top + 2);
            }

            int rowHeight = Font.Height + 8, y = bounds.Top + AxisHeight;
            // The clip keeps rows that do not fit inside bounds; restoring the state lifts the
            // clip again for the ruler.
            var g0 = g.Save();
            g.SetClip(bounds);
            foreach (Batch batch in _SelectedBatches)
            {
                g.DrawString(batch.ToStringShort(), new Font(Font, FontStyle.Bold), Brushes.Black, bounds.Left + 2, y + 3);
                y += rowHeight;
                foreach (Unit unit in VisibleUnits(batch))
                {
                    g.DrawString(unit.Name, Font, Brushes.Black, bounds.Left + 12, y + 3);
                    // Each bar is clipped to the plot. A unit wholly outside the range gives x2 ≤
                    // x1 and gets no bar.
                    float x1 = Math.Max(plotLeft, x(unit.StartTime)), x2 = Math.Min(plotLeft + plotWidth, x(unit.EndTime));
                    if (x2 > x1)
                    {
                        g.FillRectangle(unit.UnitType == EnumUnitType.MainUnit ? Brushes.SteelBlue : Brushes.LightSteelBlue, x1, y + 3, Math.Max(1, x2 - x1), rowHeight - 6);
                        bool alternate = false;
                        foreach (UnitStep step in unit.Steps)
                        {
                            // Steps are clipped to their unit's bar and inset 2 px vertically.
                            float s1 = Math.Max(x1, x(step.StartTime)), s2 = Math.Min(x2, x(step.EndTime));
                            if (s2 > s1)
                                using (var brush = new SolidBrush(alternate ? Color.CornflowerBlue : Color.RoyalBlue))
                                    g.FillRectangle(brush, s1, y + 5, s2 - s1, rowHeight - 10);
                            // The shade toggles for every step, drawn or not, so the colours
                            // follow step order even when some steps lie off-range.
                            alternate = !alternate;
                        }
                    }
                    y += rowHeight;
                }
                g.DrawLine(Pens.Gainsboro, bounds.Left, y, bounds.Right, y);
            }
            g.Restore(g0);

            // The ruler is drawn only over the plot, never over the label column.
            if (rulerX.HasValue && rulerX.Value >= plotLeft)
            {
                // Converts the pixel back to a time. For example, x 300 with plotLeft 200,
                // plotWidth 400 and range 08:00–10:00 gives 08:30.
                DateTime t = from.AddTicks((long)((to - from).Ticks * (double)(rulerX.Value - plotLeft) / plotWidth));
                g.DrawLine(Pens.Red, rulerX.Value, bounds.Top + AxisHeight, rulerX.Value, bounds.Bottom);
                g.DrawString(t.ToString("G"), Font, Brushes.Red, rulerX.Value + 3, bounds.Top + AxisHeight);
            }
        }

        /// <summary>
        /// Inverse of the x mapping for mouse positions, clamped to the plot, so a point right of
        /// the plot gives `to`. It returns null when no batch is selected.
        /// </summary>
        private DateTime? TimeAt(int px)
        {
            DateTime from, to;
            if (!GetRange(out from, out to)) return null;
            int plotWidth = Math.Max(1, ClientSize.Width - LabelWidth - 10);
            double share = Math.Max(0, Math.Min(1, (px - LabelWidth) / (double)plotWidth));
            return from.AddTicks((long)((to - from).Ticks * share));
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (!ZoomActive) return;
            if (e.Button == MouseButtons.Right)
            {
                zoomFrom = zoomTo = null;
                Invalidate();
            }
            else if (e.Button == MouseButtons.Left)
                dragStartX = e.X;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            mouseX = e.X;
            // Repaints only when there is a ruler or a drag rectangle to follow the pointer.
            if (RulerActive || dragStartX.HasValue) Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            // A move of 3 px or less counts as a click and leaves the zoom unchanged. With no
            // batches, TimeAt yields null and the zoom stays cleared.
            if (dragStartX.HasValue && Math.Abs(e.X - dragStartX.Value) > 3)
            {
                DateTime? a = TimeAt(Math.Min(dragStartX.Value, e.X)), b = TimeAt(Math.Max(dragStartX.Value, e.X));
                zoomFrom = a;
                zoomTo = b;
            }
            // Any button release ends the drag.
            dragStartX = null;
            Invalidate();
        }
    }
}
