/*
 * Draws the trace of one batch with GDI+. Setting SelectedBatch loads its BatchTracing through a
 * BatchTraceReader and repaints. One Draw method paints into any rectangle, so the screen (the
 * client area), the print preview (the page's margin bounds) and the PNG export share one layout.
 * Draw splits the tracing's transfers into incoming ones, whose destination is the selected batch,
 * and outgoing ones, whose source PRID is its PRID. The selected batch sits in the centre,
 * incoming boxes are spread down the left edge and outgoing ones down the right, each joined to
 * the centre by an arrow labelled with the transfer's text.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchReport;
using SeldaRio.BatchXpert.DataBase.BatchTrace;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// The selected batch as a box in the middle, what went into it (batches and raw materials) on the left and the
    /// batches it went into on the right, each arrow labelled with the quantity. Printed and saved as drawn.
    /// </summary>
    public class BatchTraceGraphView : UserControl
    {
        private Batch _SelectedBatch;
        private bool _HideMaterialTransfers;

        public BatchTraceGraphView()
        {
            // Double buffering keeps repaints from flickering, and ResizeRedraw repaints the whole
            // control on resize because every box position depends on the full size.
            DoubleBuffered = true;
            BackColor = Color.White;
            ResizeRedraw = true;
        }

        /// <summary>
        /// Setting this directly does not repaint, and the next SelectedBatch assignment replaces
        /// it.
        /// </summary>
        public BatchTracing CurrentBatchTracing { get; set; }

        public Batch SelectedBatch
        {
            get { return _SelectedBatch; }
            set
            {
                _SelectedBatch = value;
                // A null batch also clears the tracing, so Draw then paints nothing.
                CurrentBatchTracing = value == null ? null : new BatchTraceReader().GetBatchTraceForBatch(value);
                Invalidate();
            }
        }

        public bool HideMaterialTransfers
        {
            get { return _HideMaterialTransfers; }
            set { _HideMaterialTransfers = value; Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Draw(e.Graphics, ClientRectangle);
        }

        public void PrintPreview()
        {
            var document = new PrintDocument { DocumentName = _SelectedBatch == null ? "Batch trace" : _SelectedBatch.ToStringShort() };
            document.DefaultPageSettings.Landscape = true;
            // The handler never sets HasMorePages, so the preview holds a single landscape page
            // laid out within the margins.
            document.PrintPage += (s, e) => Draw(e.Graphics, e.MarginBounds);
            using (var dialog = new PrintPreviewDialog { Document = document })
                dialog.ShowDialog(FindForm());
        }

        public void SaveToDisk()
        {
            using (var dialog = new SaveFileDialog { Filter = "PNG files|*.png", FileName = "Batch trace.png" })
            {
                if (dialog.ShowDialog(FindForm()) == DialogResult.OK)
                    SaveToDisk(dialog.FileName);
            }
        }

        public void SaveToDisk(string fileName)
        {
            // The image is at least 800 by 600 pixels, so a small or hidden control still exports
            // a usable picture; Draw lays it out on the bitmap's size.
            using (var bitmap = new Bitmap(Math.Max(Width, 800), Math.Max(Height, 600)))
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                {
                    // A new bitmap starts transparent and BackColor applies only on screen, so the
                    // background is filled white before drawing.
                    g.Clear(Color.White);
                    Draw(g, new Rectangle(0, 0, bitmap.Width, bitmap.Height));
                }
                bitmap.Save(fileName, ImageFormat.Png);
            }
        }

        private void Draw(Graphics g, Rectangle bounds)
        {
            if (_SelectedBatch == null || CurrentBatchTracing == null) return;
            g.SmoothingMode = SmoothingMode.AntiAlias;
            int prid = _SelectedBatch.Prid;
            // A source PRID of 0 marks raw material; only incoming transfers are filtered by
            // HideMaterialTransfers, and outgoing ones are taken as they are.
            List<BatchTransfer> incoming = CurrentBatchTracing.Transfers.Where(t => t.DestinationBatch != null && t.DestinationBatch.Prid == prid && !(_HideMaterialTransfers && t.SourcePRID == 0)).ToList();
            List<BatchTransfer> outgoing = CurrentBatchTracing.Transfers.Where(t => t.SourcePRID == prid).ToList();

            // Box width is a quarter of the bounds, capped at 220, with a fixed height of 44: 600
            // pixels wide gives 150, 1000 wide gives 220.
            var boxSize = new Size(Math.Min(220, bounds.Width / 4), 44);
            // Centred in the bounds: for bounds (0, 0, 1000, 500) the box is 220 by 44 at (390,
            // 228).
            var center = new Rectangle(bounds.Left + (bounds.Width - boxSize.Width) / 2, bounds.Top + (bounds.Height - boxSize.Height) / 2, boxSize.Width, boxSize.Height);
            DrawBox(g, center, _SelectedBatch.ToStringShort() + "\n" + _SelectedBatch.ProgName, Color.LightSteelBlue);

            for (int i = 0; i < incoming.Count; i++)
            {
                BatchTransfer t = incoming[i];
                Rectangle box = SideBox(bounds, boxSize, i, incoming.Count, bounds.Left + 10);
                // A raw-material box shows the base material name, and a batch box shows its
                // source batch; both add the material name on a second line.
                string text = t.SourcePRID == 0 ? t.BaseMaterialName + "\n" + t.MaterialName : t.SourceBatch.ToStringShort() + "\n" + t.MaterialName;
                DrawBox(g, box, text, t.SourcePRID == 0 ? Color.Khaki : Color.LightGreen);
                // The arrow runs from the middle of the side box's right edge to the middle of the
                // centre box's left edge.
                DrawArrow(g, new Point(box.Right, box.Top + box.Height / 2), new Point(center.Left, center.Top + center.Height / 2), t.ToString());
            }
            for (int i = 0; i < outgoing.Count; i++)
            {
                BatchTransfer t = outgoing[i];
                Rectangle box = SideBox(bounds, boxSize, i, outgoing.Count, bounds.Right - 10 - boxSize.Width);
                DrawBox(g, box, (t.DestinationBatch == null ? "" : t.DestinationBatch.ToStringShort()) + "\n" + t.MaterialName, Color.LightGreen);
                // Outgoing arrows leave the centre box's right edge and end at the middle of the
                // target box's left edge.
                DrawArrow(g, new Point(center.Right, center.Top + center.Height / 2), new Point(box.Left, box.Top + box.Height / 2), t.ToString());
            }
        }

        /// <summary>
        /// Splits the height into count + 1 equal steps and centres box i on step i + 1: for height
        /// 500 and three boxes the step is 125, so centres sit 125, 250 and 375 below the top and
        /// each box top is 22 above its centre.
        /// </summary>
        private static Rectangle SideBox(Rectangle bounds, Size size, int index, int count, int left)
        {
            int step = bounds.Height / (count + 1);
            return new Rectangle(left, bounds.Top + step * (index + 1) - size.Height / 2, size.Width, size.Height);
        }

        private void DrawBox(Graphics g, Rectangle box, string text, Color color)
        {
            using (var brush = new SolidBrush(color))
                g.FillRectangle(brush, box);
            g.DrawRectangle(Pens.DimGray, box);
            // The text is centred both ways, and its newline gives two lines inside the box.
            using (var format = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                g.DrawString(text, Font, Brushes.Black, box, format);
        }

        private void DrawArrow(Graphics g, Point from, Point to, string label)
        {
            // The 5 by 5 arrow cap sits at the end point, so the head points into the box at "to".
            using (var pen = new Pen(Color.SteelBlue, 2) { CustomEndCap = new AdjustableArrowCap(5, 5) })
                g.DrawLine(pen, from, to);
            // The label is centred on the arrow's midpoint, raised by one font height so it sits
            // above the line.
            var middle = new PointF((from.X + to.X) / 2f, (from.Y + to.Y) / 2f - Font.Height);
            using (var format = new StringFormat { Alignment = StringAlignment.Center })
                g.DrawString(label, Font, Brushes.Black, middle, format);
        }
    }
}
