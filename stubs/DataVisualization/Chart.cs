// Stand-in for System.Windows.Forms.DataVisualization.Charting (the .NET Framework chart control): a chart control
// with chart areas, legends and series of data points, drawn with GDI+ as lines with markers over X/Y axes.
// Only the members the programs call are here.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Globalization;
using System.Windows.Forms;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType
    {
        Point = 0,
        Line = 3
    }

    public enum ChartValueType
    {
        Auto = 0,
        Double = 1,
        Int64 = 4,
        DateTime = 8
    }

    public enum GradientStyle
    {
        None = 0,
        DiagonalRight = 5
    }

    public enum DateTimeIntervalType
    {
        Auto = 0,
        Number = 1
    }

    public enum IntervalAutoMode
    {
        FixedCount = 0,
        VariableCount = 1
    }

    public enum MarkerStyle
    {
        None = 0,
        Square = 1,
        Circle = 2
    }

    /// <summary>A list of chart elements that repaints its chart when it changes.</summary>
    public class ChartElementCollection<T> : Collection<T>
    {
        internal Action Changed;

        protected override void InsertItem(int index, T item)
        {
            base.InsertItem(index, item);
            OnChanged();
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            OnChanged();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            OnChanged();
        }

        protected override void SetItem(int index, T item)
        {
            base.SetItem(index, item);
            OnChanged();
        }

        internal void OnChanged()
        {
            if (Changed != null)
            {
                Changed();
            }
        }
    }

    public class LabelStyle
    {
        /// <summary>The .NET format of the axis labels, e.g. "0.##".</summary>
        public string Format { get; set; } = "";
    }

    /// <summary>The range an axis shows, as last drawn.</summary>
    public class AxisScaleView
    {
        public double ViewMinimum { get; internal set; }
        public double ViewMaximum { get; internal set; } = 1;
    }

    /// <summary>
    /// An axis: its labels, its range (NaN: taken from the points) and, once drawn, the range shown and the
    /// conversion between values and pixels.
    /// </summary>
    public class Axis
    {
        internal float PixelStart, PixelEnd = 1;

        public LabelStyle LabelStyle { get; } = new LabelStyle();
        public DateTimeIntervalType IntervalType { get; set; }
        public IntervalAutoMode IntervalAutoMode { get; set; }
        public double Minimum { get; set; } = double.NaN;
        public double Maximum { get; set; } = double.NaN;
        public AxisScaleView ScaleView { get; } = new AxisScaleView();

        public double ValueToPixelPosition(double value)
        {
            return PixelStart + (value - ScaleView.ViewMinimum) / (ScaleView.ViewMaximum - ScaleView.ViewMinimum) * (PixelEnd - PixelStart);
        }

        public double PixelPositionToValue(double position)
        {
            return ScaleView.ViewMinimum + (position - PixelStart) / (PixelEnd - PixelStart) * (ScaleView.ViewMaximum - ScaleView.ViewMinimum);
        }
    }

    /// <summary>
    /// This stub only stores the flag and selects nothing itself, unlike the library, where
    /// enabling it lets the user drag a range with the mouse.
    /// </summary>
    public class Cursor
    {
        /// <summary>Whether the user may select a range with the mouse (a zooming control reads it).</summary>
        public bool IsUserSelectionEnabled { get; set; }
    }

    public class ChartArea
    {
        public string Name { get; set; } = "";
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public Cursor CursorX { get; } = new Cursor();
        public Cursor CursorY { get; } = new Cursor();
    }

    public class Legend
    {
        public string Name { get; set; } = "";
    }

    public class DataPoint
    {
        public DataPoint()
        {
            YValues = new double[] { 0 };
        }

        public DataPoint(double xValue, double[] yValues)
        {
            XValue = xValue;
            YValues = yValues;
        }

        public double XValue { get; set; }
        public double[] YValues { get; set; }
        public string Label { get; set; } = "";
        /// <summary>
        /// ToolTip and LabelToolTip are stored but never shown in this stub, unlike the library,
        /// which shows them when the mouse is over the point or its label.
        /// </summary>
        public string ToolTip { get; set; } = "";
        public string LabelToolTip { get; set; } = "";
        /// <summary>The point's own marker; 0 and None: the series' marker.</summary>
        public int MarkerSize { get; set; }
        public MarkerStyle MarkerStyle { get; set; }
        public object Tag { get; set; }

        /// <summary>Sets X and the Y values; dates are kept as OLE automation dates, as the chart does.</summary>
        public void SetValueXY(object xValue, params object[] yValue)
        {
            XValue = ToDouble(xValue);
            YValues = new double[yValue.Length];
            for (int i = 0; i < yValue.Length; i++)
            {
                YValues[i] = ToDouble(yValue[i]);
            }
        }

        private static double ToDouble(object value)
        {
            if (value is DateTime)
            {
                return ((DateTime)value).ToOADate();
            }
            return Convert.ToDouble(value, CultureInfo.InvariantCulture);
        }
    }

    public class DataPointCollection : ChartElementCollection<DataPoint>
    {
    }

    public class Series
    {
        public Series()
        {
        }

        public Series(string name)
        {
            Name = name;
        }

        public string Name { get; set; } = "";
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        /// <summary>
        /// The default here is Point; in the library a new series is a Column chart.
        /// </summary>
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Point;
        public ChartValueType XValueType { get; set; }
        public ChartValueType YValueType { get; set; }
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public DataPointCollection Points { get; } = new DataPointCollection();
    }

    public class SeriesCollection : ChartElementCollection<Series>
    {
        /// <summary>Adds and returns a new series of that name.</summary>
        public Series Add(string name)
        {
            Series series = new Series(name);
            Add(series);
            return series;
        }

        protected override void InsertItem(int index, Series item)
        {
            item.Points.Changed = Changed;
            base.InsertItem(index, item);
        }
    }

    /// <summary>Prints the chart: PrintPaint draws it into any graphics, the print document prints it on one page.</summary>
    public class PrintingManager
    {
        private readonly Chart _chart;
        private PrintDocument _printDocument;

        internal PrintingManager(Chart chart)
        {
            _chart = chart;
        }

        public PrintDocument PrintDocument
        {
            get
            {
                if (_printDocument == null)
                {
                    _printDocument = new PrintDocument();
                    _printDocument.PrintPage += (s, e) => PrintPaint(e.Graphics, e.MarginBounds);
                }
                return _printDocument;
            }
        }

        public void PrintPaint(Graphics graphics, Rectangle position)
        {
            _chart.Draw(graphics, position);
        }

        public void Print(bool showPrintDialog)
        {
            if (showPrintDialog)
            {
                using (PrintDialog dialog = new PrintDialog { Document = PrintDocument })
                {
                    if (dialog.ShowDialog(_chart) != DialogResult.OK)
                    {
                        return;
                    }
                }
            }
            PrintDocument.Print();
        }

        public void PrintPreview()
        {
            using (PrintPreviewDialog dialog = new PrintPreviewDialog { Document = PrintDocument })
            {
                dialog.ShowDialog(_chart);
            }
        }
    }

    /// <summary>
    /// The chart: every series drawn in the plot area of the first chart area, its X and Y ranges taken from the
    /// axes' Minimum and Maximum where set, else from the points (Y with 0 included), a legend of the
    /// series names on the right while the chart has a legend, point labels beside their points.
    /// </summary>
    public class Chart : Control, ISupportInitialize
    {
        private static readonly Color[] Palette = { Color.SteelBlue, Color.DarkOrange, Color.ForestGreen, Color.Firebrick, Color.MediumPurple };

        public Chart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
            ChartAreas.Changed = Invalidate;
            Legends.Changed = Invalidate;
            Series.Changed = Invalidate;
            Printing = new PrintingManager(this);
        }

        public ChartElementCollection<ChartArea> ChartAreas { get; } = new ChartElementCollection<ChartArea>();
        public ChartElementCollection<Legend> Legends { get; } = new ChartElementCollection<Legend>();
        public SeriesCollection Series { get; } = new SeriesCollection();
        public PrintingManager Printing { get; }
        public GradientStyle BackGradientStyle { get; set; }
        public Color BackSecondaryColor { get; set; } = Color.Empty;

        public void BeginInit()
        {
        }

        public void EndInit()
        {
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Draw(e.Graphics, ClientRectangle);
        }

        internal void Draw(Graphics g, Rectangle bounds)
        {
            if (BackGradientStyle == GradientStyle.DiagonalRight && !BackSecondaryColor.IsEmpty && bounds.Width > 0 && bounds.Height > 0)
            {
                using (Brush back = new LinearGradientBrush(bounds, BackColor, BackSecondaryColor, LinearGradientMode.ForwardDiagonal))
                {
                    g.FillRectangle(back, bounds);
                }
            }
            else
            {
                using (Brush back = new SolidBrush(BackColor))
                {
                    g.FillRectangle(back, bounds);
                }
            }

            bool dates = Series.Count > 0 && Series[0].XValueType == ChartValueType.DateTime;
            double minX = double.MaxValue, maxX = double.MinValue, minY = 0, maxY = 0;
            foreach (Series series in Series)
            {
                foreach (DataPoint point in series.Points)
                {
                    minX = Math.Min(minX, point.XValue);
                    maxX = Math.Max(maxX, point.XValue);
                    minY = Math.Min(minY, point.YValues[0]);
                    maxY = Math.Max(maxY, point.YValues[0]);
                }
            }
            if (minX > maxX) minX = maxX = 0;
            // A margin of a twentieth of the range, so that no point sits on the frame (not where the range starts at 0).
            double marginX = (maxX - minX) / 20, marginY = (maxY - minY) / 20;
            if (minX != 0) minX -= marginX;
            if (maxX != 0) maxX += marginX;
            if (minY != 0) minY -= marginY;
            if (maxY != 0) maxY += marginY;
            // Only the first chart area is drawn, and every series goes into it whatever its
            // ChartArea and Legend names say; the library draws each area with the series assigned
            // to it.
            ChartArea area = ChartAreas.Count > 0 ? ChartAreas[0] : new ChartArea();
            if (!double.IsNaN(area.AxisX.Minimum)) minX = area.AxisX.Minimum;
            if (!double.IsNaN(area.AxisX.Maximum)) maxX = area.AxisX.Maximum;
            if (!double.IsNaN(area.AxisY.Minimum)) minY = area.AxisY.Minimum;
            if (!double.IsNaN(area.AxisY.Maximum)) maxY = area.AxisY.Maximum;
            if (maxX <= minX) maxX = minX + 1;
            if (maxY <= minY) maxY = minY + 1;

            int legendWidth = Legends.Count > 0 ? 160 : 0;
            Rectangle plot = new Rectangle(bounds.Left + 60, bounds.Top + 15, Math.Max(10, bounds.Width - 90 - legendWidth), Math.Max(10, bounds.Height - 50));
            area.AxisX.ScaleView.ViewMinimum = minX;
            area.AxisX.ScaleView.ViewMaximum = maxX;
            area.AxisX.PixelStart = plot.Left;
            area.AxisX.PixelEnd = plot.Right;
            area.AxisY.ScaleView.ViewMinimum = minY;
            area.AxisY.ScaleView.ViewMaximum = maxY;
            area.AxisY.PixelStart = plot.Bottom;
            area.AxisY.PixelEnd = plot.Top;
            string formatX = area.AxisX.LabelStyle.Format;
            Func<double, float> toX = x => (float)area.AxisX.ValueToPixelPosition(x);
            Func<double, float> toY = y => (float)area.AxisY.ValueToPixelPosition(y);

            // Axes with five intervals each, X labelled with the axis format (dates as date and time).
            GraphicsState clip = g.Save();
            using (Pen grid = new Pen(Color.Gainsboro))
            {
                for (int i = 0; i <= 5; i++)
                {
                    double x = minX + (maxX - minX) * i / 5;
                    double y = minY + (maxY - minY) * i / 5;
                    g.DrawLine(grid, toX(x), plot.Top, toX(x), plot.Bottom);
                    g.DrawLine(grid, plot.Left, toY(y), plot.Right, toY(y));
                    // Date labels here ignore the axis format and use the short date and time of
                    // the current culture; the library applies LabelStyle.Format to dates as well.
                    string labelX = dates ? DateTime.FromOADate(x).ToString("g", CultureInfo.CurrentCulture) : x.ToString(formatX, CultureInfo.CurrentCulture);
                    string labelY = y.ToString("G4", CultureInfo.CurrentCulture);
                    SizeF sizeX = g.MeasureString(labelX, Font);
                    SizeF sizeY = g.MeasureString(labelY, Font);
                    g.DrawString(labelX, Font, Brushes.Black, toX(x) - sizeX.Width / 2, plot.Bottom + 4);
                    g.DrawString(labelY, Font, Brushes.Black, plot.Left - sizeY.Width - 4, toY(y) - sizeY.Height / 2);
                }
            }
            g.DrawRectangle(Pens.Black, plot);

            int index = 0;
            foreach (Series series in Series)
            {
                Color color = Palette[index % Palette.Length];
                using (Pen pen = new Pen(color, 2))
                using (Brush brush = new SolidBrush(color))
                {
                    g.SetClip(plot);
                    PointF[] points = new PointF[series.Points.Count];
                    for (int i = 0; i < points.Length; i++)
                    {
                        points[i] = new PointF(toX(series.Points[i].XValue), toY(series.Points[i].YValues[0]));
                    }
                    if (series.ChartType == SeriesChartType.Line && points.Length > 1)
                    {
                        g.DrawLines(pen, points);
                    }
                    for (int i = 0; i < points.Length; i++)
                    {
                        DataPoint dataPoint = series.Points[i];
                        MarkerStyle style = dataPoint.MarkerStyle != MarkerStyle.None ? dataPoint.MarkerStyle : series.MarkerStyle;
                        int size = dataPoint.MarkerSize > 0 ? dataPoint.MarkerSize : series.MarkerSize;
                        if (style == MarkerStyle.None && series.ChartType == SeriesChartType.Line) size = 0;
                        RectangleF marker = new RectangleF(points[i].X - size / 2f, points[i].Y - size / 2f, size, size);
                        if (style == MarkerStyle.Square) g.FillRectangle(brush, marker);
                        else if (size > 0) g.FillEllipse(brush, marker);
                        if (!string.IsNullOrEmpty(dataPoint.Label))
                        {
                            g.DrawString(dataPoint.Label, Font, Brushes.Black, points[i].X + size / 2f + 2, points[i].Y - Font.Height);
                        }
                    }
                    g.Restore(clip);
                    clip = g.Save();
                    if (legendWidth > 0)
                    {
                        float y = plot.Top + 3 * Font.Height * index;
                        g.FillRectangle(brush, plot.Right + 15, y + 4, 12, 8);
                        g.DrawString(series.Name, Font, Brushes.Black, new RectangleF(plot.Right + 32, y, legendWidth - 32, 3 * Font.Height));
                    }
                }
                index++;
            }
            g.Restore(clip);
        }
    }
}
