// Stand-in for Steema TeeChart for .NET (commercial, not served): the chart model (axes, legend, panel, zoom,
// tools) with the members the measurement modules call. Written from the callers; no TeeChart source was used.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Steema.TeeChart.Drawing;
using Steema.TeeChart.Styles;

namespace Steema.TeeChart
{
    public enum LegendStyles { Auto, Series, Values, LastValues }
    public enum LegendSymbolSize { Percent, Pixels }
    public enum LegendAlignments { Left, Right, Top, Bottom }
    public enum PanelMarginUnits { Percent, Pixels }
    public enum PositionUnits { Percent, Pixels }
    public enum ScrollModes { None, Horizontal, Vertical, Both }

    public delegate void PaintChartEventHandler(object sender, Graphics3D g);
    public delegate void GetLegendTextEventHandler(object sender, GetLegendTextEventArgs e);

    public class GetLegendTextEventArgs : EventArgs
    {
        public int Index { get; private set; }
        public string Text { get; set; }
        public GetLegendTextEventArgs(int index, string text) { Index = index; Text = text; }
    }

    public static class Utils
    {
        public static int Round(double value) { return (int)Math.Round(value); }
    }

    /// <summary>Base of the chart's parts: gives the owning chart.</summary>
    public class TeeBase
    {
        internal Chart chart;
        public Chart Chart { get { return chart; } }
    }

    /// <summary>The chart model shared by the control, the export and the printer.</summary>
    public class Chart
    {
        internal TChart Control;
        public Axes Axes { get; private set; }
        public SeriesCollection Series { get; private set; }
        public Legend Legend { get; private set; }
        public ChartPanel Panel { get; private set; }
        public ChartHeader Header { get; private set; }
        public Rectangle ChartRect { get; internal set; }
        public Graphics3D Graphics3D { get; internal set; }
        internal Font Font = new Font(FontFamily.GenericSansSerif, 8f);

        internal Chart(TChart control)
        {
            Control = control;
            Series = new SeriesCollection(this);
            Axes = new Axes(this);
            Legend = new Legend { chart = this };
            Panel = new ChartPanel();
            Header = new ChartHeader();
            Graphics3D = new Graphics3D(Graphics.FromImage(new Bitmap(1, 1)), Font);
        }

        /// <summary>The value of a point as the legend shows it.</summary>
        public string FormattedValueLegend(Series series, int index)
        {
            if (index < 0 || index >= series.Count || series.IsNull(index)) return "";
            return series.YValues[index].ToString(series.ValueFormat);
        }
    }

    public class ChartPanel
    {
        public Bevel Bevel { get; private set; }
        public double MarginBottom { get; set; }
        public double MarginLeft { get; set; }
        public double MarginRight { get; set; }
        public double MarginTop { get; set; }
        public PanelMarginUnits MarginUnits { get; set; }
        public Color Color { get; set; }
        public ChartPanel() { Bevel = new Bevel(); MarginBottom = MarginTop = MarginLeft = MarginRight = 3; MarginUnits = PanelMarginUnits.Percent; Color = Color.White; }
    }

    public class Bevel
    {
        public Color ColorOne { get; set; }
        public Color ColorTwo { get; set; }
        public int Width { get; set; }
    }

    public class ChartHeader
    {
        public string Text { get; set; }
        public bool Visible { get; set; }
        public ChartHeader() { Text = ""; Visible = true; }
    }

    public class Aspect
    {
        public bool View3D { get; set; }
        public double ZOffset { get; set; }
    }

    public class ZoomSettings
    {
        readonly TChart owner;
        internal double? savedMin, savedMax;
        public bool Allow { get; set; }
        public int x0, y0, x1, y1;
        internal ZoomSettings(TChart owner) { this.owner = owner; Allow = true; }

        /// <summary>Puts the bottom axis back to its range before the first zoom and raises UndoneZoom.</summary>
        public void Undo()
        {
            // Only the bottom axis is restored here, and UndoneZoom is raised even when nothing
            // was saved, unlike TeeChart, whose Zoom.Undo returns the chart's axes to their
            // original scales.
            if (savedMin.HasValue)
            {
                owner.Axes.Bottom.SetMinMax(savedMin.Value, savedMax.Value);
                savedMin = savedMax = null;
            }
            owner.RaiseUndoneZoom();
        }
    }

    public class Panning
    {
        public ScrollModes Allow { get; set; }
        public Panning() { Allow = ScrollModes.Both; }
    }

    public class Legend : TeeBase
    {
        public bool AutoSize { get; set; }
        public bool CheckBoxes { get; set; }
        public bool CurrentPage { get; set; }
        public bool FontSeriesColor { get; set; }
        public LegendStyles LegendStyle { get; set; }
        public LegendSymbol Symbol { get; private set; }
        public int VertSpacing { get; set; }
        public bool Vertical { get { return Alignment == LegendAlignments.Left || Alignment == LegendAlignments.Right; } }
        public DividingLines DividingLines { get; private set; }
        public List<LegendItem> Items { get; private set; }
        public int Height { get; set; }
        public int Width { get; set; }
        public bool Visible { get; set; }
        public LegendAlignments Alignment { get; set; }
        public int HorizMargin { get; set; }
        internal Rectangle Bounds;

        public Legend()
        {
            AutoSize = true; Visible = true; Alignment = LegendAlignments.Right;
            Symbol = new LegendSymbol(); DividingLines = new DividingLines(); Items = new List<LegendItem>();
            Width = 100; Height = 50;
        }
    }

    public class LegendItem
    {
        public string Text { get; set; }
        internal Series Series;
        internal Rectangle Bounds;
    }

    public class LegendSymbol
    {
        public bool Visible { get; set; }
        public bool Squared { get; set; }
        public LegendSymbolSize WidthUnits { get; set; }
        public int Width { get; set; }
        public LegendSymbol() { Visible = true; Width = 20; WidthUnits = LegendSymbolSize.Percent; }
    }

    public class DividingLines
    {
        public bool Visible { get; set; }
        public double Width { get; set; }
        public DividingLines() { Width = 1; }
    }

    public class Axes
    {
        public Axis Bottom { get; private set; }
        public Axis Left { get; private set; }
        public Axis Right { get; private set; }
        public Axis Top { get; private set; }
        public Axis Depth { get; private set; }
        public Axis DepthTop { get; private set; }
        public CustomAxes Custom { get; private set; }

        internal Axes(Chart chart)
        {
            Bottom = new Axis(chart, true, false);
            Top = new Axis(chart, true, true) { Visible = false };
            Left = new Axis(chart, false, false);
            Right = new Axis(chart, false, true) { Visible = false };
            Depth = new Axis(chart, false, false) { Visible = false };
            DepthTop = new Axis(chart, false, false) { Visible = false };
            Custom = new CustomAxes(chart);
        }
    }

    public class CustomAxes : IEnumerable<Axis>
    {
        readonly Chart chart;
        readonly List<Axis> list = new List<Axis>();
        internal CustomAxes(Chart chart) { this.chart = chart; }
        public int Count { get { return list.Count; } }
        public Axis this[int index] { get { return list[index]; } }
        public Axis New() { var a = new Axis(chart, false, false); list.Add(a); return a; }
        public void Add(Axis axis) { if (axis != null && !list.Contains(axis)) list.Add(axis); }
        public void Remove(Axis axis) { list.Remove(axis); }
        public void Clear() { list.Clear(); }
        public IEnumerator<Axis> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public class AxisTitle
    {
        public string Text { get; set; }
        public bool Visible { get; set; }
        public bool Transparent { get; set; }
        public AxisTitle() { Text = ""; Visible = true; }
    }

    public class AxisPen
    {
        public int Width { get; set; }
        public Color Color { get; set; }
        public AxisPen() { Width = 1; Color = Color.Black; }
    }

    public class AxisGrid { public bool Visible { get; set; } public AxisGrid() { Visible = true; } }
    public class AxisTicks { public bool Visible { get; set; } public AxisTicks() { Visible = true; } }
    public class AxisLabels
    {
        public string DateTimeFormat { get; set; }
        public string ValueFormat { get; set; }
        public AxisLabels() { DateTimeFormat = ""; ValueFormat = "#,##0.###"; }
    }

    public class Axis
    {
        readonly Chart chart;
        double minimum, maximum = 1;
        public Chart Chart { get { return chart; } }
        public bool Horizontal { get; private set; }
        public bool OtherSide { get; set; }
        public bool Visible { get; set; }
        public bool AutomaticMinimum { get; set; }
        public bool AutomaticMaximum { get; set; }
        public bool Automatic { get { return AutomaticMinimum && AutomaticMaximum; } set { AutomaticMinimum = AutomaticMaximum = value; } }
        public double Minimum { get { return minimum; } set { minimum = value; } }
        public double Maximum { get { return maximum; } set { maximum = value; } }
        public double RelativePosition { get; set; }
        public PositionUnits PositionUnits { get; set; }
        public int MaximumOffset { get; set; }
        public int MinimumOffset { get; set; }
        public AxisTitle Title { get; private set; }
        public AxisPen AxisPen { get; private set; }
        public AxisGrid Grid { get; private set; }
        public AxisTicks Ticks { get; private set; }
        public AxisLabels Labels { get; private set; }
        /// <summary>Pixel positions of the axis' start and end (left/right or top/bottom) of the last layout.</summary>
        public int IStartPos { get; internal set; }
        public int IEndPos { get; internal set; }
        internal int Position;

        internal Axis(Chart chart, bool horizontal, bool otherSide)
        {
            this.chart = chart; Horizontal = horizontal; OtherSide = otherSide; Visible = true;
            Automatic = true;
            Title = new AxisTitle(); AxisPen = new AxisPen(); Grid = new AxisGrid(); Ticks = new AxisTicks(); Labels = new AxisLabels();
            IStartPos = 0; IEndPos = 100;
        }

        public void SetMinMax(double min, double max)
        {
            if (min > max) { var t = min; min = max; max = t; }
            minimum = min; maximum = max;
            AutomaticMinimum = AutomaticMaximum = false;
        }

        public void SetMinMax(DateTime min, DateTime max) { SetMinMax(min.ToOADate(), max.ToOADate()); }

        /// <summary>Moves the range by offset (in axis units).</summary>
        public void Scroll(double offset, bool checkLimits)
        {
            // The checkLimits argument is ignored and the range moves without bound, unlike
            // TeeChart, which with checkLimits true stops scrolling at the minimum and maximum
            // values of the axis' series.
            minimum += offset; maximum += offset;
            AutomaticMinimum = AutomaticMaximum = false;
            chart.Control.RaiseScroll();
        }

        IEnumerable<Series> OwnSeries()
        {
            if (Horizontal) return chart.Series;
            return chart.Series.Where(s => s.CustomVertAxis == this || (s.CustomVertAxis == null && this == chart.Axes.Left));
        }

        public double MaxXValue { get { var v = OwnSeries().Where(s => s.Count > 0).Select(s => s.XValues.Max()).ToList(); return v.Count > 0 ? v.Max() : maximum; } }
        public double MinXValue { get { var v = OwnSeries().Where(s => s.Count > 0).Select(s => s.XValues.Min()).ToList(); return v.Count > 0 ? v.Min() : minimum; } }

        /// <summary>Sets an automatic range from the series' values.</summary>
        internal void AdjustAutomatic()
        {
            if (!AutomaticMinimum && !AutomaticMaximum) return;
            double lo = double.MaxValue, hi = double.MinValue;
            foreach (var s in OwnSeries())
                for (int i = 0; i < s.Count; i++)
                {
                    if (s.IsNull(i)) continue;
                    double v = Horizontal ? s.XValues[i] : s.YValues[i];
                    if (v < lo) lo = v;
                    if (v > hi) hi = v;
                }
            if (lo > hi) return;
            if (lo == hi) { lo -= 1; hi += 1; }
            if (AutomaticMinimum) minimum = lo;
            if (AutomaticMaximum) maximum = hi;
        }

        int Length { get { return Math.Max(1, IEndPos - IStartPos - MinimumOffset - MaximumOffset); } }

        /// <summary>Pixel position of a value on this axis.</summary>
        public int CalcPosValue(double value)
        {
            double range = maximum - minimum;
            if (range == 0) range = 1;
            double rel = (value - minimum) / range;
            if (Horizontal) return (int)Math.Round(IStartPos + MinimumOffset + rel * Length);
            return (int)Math.Round(IEndPos - MinimumOffset - rel * Length);
        }

        public int CalcXPosValue(double value) { return CalcPosValue(value); }
        public int CalcYPosValue(double value) { return CalcPosValue(value); }

        /// <summary>Value at a pixel position on this axis.</summary>
        public double CalcPosPoint(int position)
        {
            double rel = Horizontal ? (position - IStartPos - MinimumOffset) / (double)Length : (IEndPos - MinimumOffset - position) / (double)Length;
            return minimum + rel * (maximum - minimum);
        }

        internal bool IsDateTime { get { return Horizontal && chart.Series.Any(s => s.XValues.DateTime); } }

        internal string LabelText(double value)
        {
            if (IsDateTime)
            {
                try { return DateTime.FromOADate(value).ToString(String.IsNullOrEmpty(Labels.DateTimeFormat) ? "g" : Labels.DateTimeFormat); }
                catch (ArgumentException) { return ""; }
            }
            return value.ToString(Labels.ValueFormat);
        }

        /// <summary>Label values: multiples of a rounded step that fit about one label per spacing pixels.</summary>
        internal List<double> LabelValues(int spacing)
        {
            var result = new List<double>();
            double range = maximum - minimum;
            if (!(range > 0) || double.IsInfinity(range)) return result;
            int count = Math.Max(2, (IEndPos - IStartPos) / spacing);
            double raw = range / count;
            double mag = Math.Pow(10, Math.Floor(Math.Log10(raw)));
            double step = new[] { 1, 2, 5, 10 }.Select(f => f * mag).First(s => s >= raw);
            if (IsDateTime)
            {
                double[] spans = { 1 / 86400.0, 5 / 86400.0, 10 / 86400.0, 30 / 86400.0, 1 / 1440.0, 5 / 1440.0, 10 / 1440.0, 30 / 1440.0, 1 / 24.0, 3 / 24.0, 6 / 24.0, 12 / 24.0, 1, 2, 7, 14, 31 };
                step = spans.FirstOrDefault(s => s >= raw);
                if (step == 0) step = Math.Ceiling(raw);
            }
            for (double v = Math.Ceiling(minimum / step) * step; v <= maximum + step * 1e-9 && result.Count < 200; v += step)
                result.Add(v);
            return result;
        }

        /// <summary>Width of the widest label at the current range.</summary>
        public int MaxLabelsWidth()
        {
            var g = chart.Graphics3D;
            int w = 0;
            foreach (var v in LabelValues(30)) w = Math.Max(w, Utils.Round(g.TextWidth(LabelText(v))));
            return w;
        }
    }

    public class ToolsCollection : IEnumerable<Tools.Tool>
    {
        readonly List<Tools.Tool> list = new List<Tools.Tool>();
        readonly Chart chart;
        internal ToolsCollection(Chart chart) { this.chart = chart; }
        public void Clear() { list.Clear(); }
        public void Add(Tools.Tool tool) { tool.chart = chart; list.Add(tool); }
        public int Count { get { return list.Count; } }
        public IEnumerator<Tools.Tool> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public class SeriesCollection : IEnumerable<Series>
    {
        readonly Chart chart;
        readonly List<Series> list = new List<Series>();
        internal SeriesCollection(Chart chart) { this.chart = chart; }
        public int Count { get { return list.Count; } }
        public Series this[int index] { get { return list[index]; } }
        public Series Add(Series series) { series.chart = chart; list.Add(series); return series; }
        public void RemoveAt(int index) { list.RemoveAt(index); }
        public void Clear() { list.Clear(); }
        public int IndexOf(Series s) { return list.IndexOf(s); }
        public IEnumerator<Series> GetEnumerator() { return list.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}

namespace Steema.TeeChart.Languages
{
    /// <summary>The language of the chart's own texts (export dialog, printer).</summary>
    internal static class Texts
    {
        internal static bool German;
        internal static string Export { get { return German ? "Exportieren" : "Export"; } }
        internal static string Filter { get { return German ? "JPEG-Bild (*.jpg)|*.jpg|Excel-Datei (*.xls)|*.xls|Textdatei (*.txt)|*.txt" : "JPEG image (*.jpg)|*.jpg|Excel file (*.xls)|*.xls|Text file (*.txt)|*.txt"; } }
    }

    public static class English { public static void Activate() { Texts.German = false; } }
    public static class German { public static void Activate() { Texts.German = true; } }
}
