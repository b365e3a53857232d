// Stand-in for Steema TeeChart for .NET (commercial, not served): series, value lists and points, the graphics
// wrapper and the tools (cursor, annotation) that the measurement modules use. Written from the callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Steema.TeeChart.Styles
{
    public enum ValueListOrder { None, Ascending, Descending }
    public enum TreatNullsStyle { Skip, DontPaint, Ignore }
    public enum ArrowHeadStyles { None, Line, Solid }
    public enum PointerStyles { Rectangle, Circle, Triangle, Nothing }

    public class ValueList : IEnumerable<double>
    {
        internal readonly List<double> Values = new List<double>();
        public bool DateTime { get; set; }
        public string DataMember { get; set; }
        public ValueListOrder Order { get; set; }
        public int Count { get { return Values.Count; } }
        public double this[int index] { get { return Values[index]; } set { Values[index] = value; } }
        public IEnumerator<double> GetEnumerator() { return Values.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return Values.GetEnumerator(); }
    }

    public class ColorList
    {
        internal readonly List<Color> List = new List<Color>();
        public Color this[int index] { get { return List[index]; } set { List[index] = value; } }
        public int Count { get { return List.Count; } }
    }

    public class SeriesXYPoint
    {
        public double X { get; private set; }
        public double Y { get; private set; }
        public Color Color { get; private set; }
        internal SeriesXYPoint(double x, double y, Color color) { X = x; Y = y; Color = color; }
    }

    public class ChartBrush { public Color Color { get; set; } }

    public class Callout
    {
        public ArrowHeadStyles ArrowHead { get; set; }
        public int ArrowHeadSize { get; set; }
        public ChartBrush Brush { get; private set; }
        public int Distance { get; set; }
        public bool Draw3D { get; set; }
        public int Length { get; set; }
        public PointerStyles Style { get; set; }
        public bool Visible { get; set; }
        public Callout() { Brush = new ChartBrush(); }
    }

    public class Marks
    {
        public Callout Callout { get; private set; }
        public bool Visible { get; set; }
        public Marks() { Callout = new Callout(); }
    }

    /// <summary>A series of (x, y) points; a null point has the DefaultNullValue and a transparent colour.</summary>
    public class Series
    {
        internal Chart chart;
        public ValueList XValues { get; private set; }
        public ValueList YValues { get; private set; }
        public ColorList Colors { get; private set; }
        public Color Color { get; set; }
        /// <summary>
        /// ColorEach is kept but nothing reads it: every point is drawn in the series Color,
        /// whereas TeeChart paints each point in its own colour when ColorEach is on.
        /// </summary>
        public bool ColorEach { get; set; }
        public string Title { get; set; }
        public bool Active { get; set; }
        public Axis CustomVertAxis { get; set; }
        /// <summary>
        /// Marks and their callout are only stored here and are never drawn, whereas TeeChart draws
        /// the marks of a series whose Marks.Visible is set.
        /// </summary>
        public Marks Marks { get; private set; }
        public double DefaultNullValue { get; set; }
        /// <summary>
        /// TreatNulls is not read: a null point always breaks the line, as DontPaint does in
        /// TeeChart, where Skip instead joins the points on either side of the null.
        /// </summary>
        public TreatNullsStyle TreatNulls { get; set; }
        public string ValueFormat { get; set; }
        public Chart Chart { get { return chart; } }

        public Series()
        {
            XValues = new ValueList { DataMember = "X" }; YValues = new ValueList { DataMember = "Y" }; Colors = new ColorList();
            Marks = new Marks(); Active = true; Title = ""; ValueFormat = "#,##0.###"; Color = Color.Red;
        }

        public int Count { get { return XValues.Count; } }

        public SeriesXYPoint this[int index] { get { return new SeriesXYPoint(XValues[index], YValues[index], Colors[index]); } }

        internal bool IsNull(int index) { return Colors[index] == Color.Transparent && YValues[index] == DefaultNullValue; }

        /// <summary>Adds a point; null adds a null point (a gap in the line).</summary>
        public int Add(DateTime x, double? y)
        {
            XValues.DateTime = true;
            if (y == null) return AddXY(x.ToOADate(), DefaultNullValue, Color.Transparent);
            return AddXY(x.ToOADate(), y.Value, Color);
        }

        public int Add(DateTime x, double y, Color color)
        {
            XValues.DateTime = true;
            return AddXY(x.ToOADate(), y, color);
        }

        public int Add(double x, double y) { return AddXY(x, y, Color); }

        /// <summary>With an ascending order the point goes after the last point with an x not above its own.</summary>
        int AddXY(double x, double y, Color color)
        {
            int index = XValues.Count;
            if (XValues.Order == ValueListOrder.Ascending && index > 0 && XValues.Values[index - 1] > x)
            {
                int lo = 0, hi = index;
                while (lo < hi)
                {
                    int mid = (lo + hi) / 2;
                    if (XValues.Values[mid] <= x) lo = mid + 1; else hi = mid;
                }
                index = lo;
            }
            XValues.Values.Insert(index, x);
            YValues.Values.Insert(index, y);
            Colors.List.Insert(index, color);
            return index;
        }

        public void Delete(int index) { Delete(index, 1); }

        public void Delete(int start, int count)
        {
            XValues.Values.RemoveRange(start, count);
            YValues.Values.RemoveRange(start, count);
            Colors.List.RemoveRange(start, count);
        }

        public void Clear() { XValues.Values.Clear(); YValues.Values.Clear(); Colors.List.Clear(); }
    }

    public class Line : Series { }
}

namespace Steema.TeeChart.Drawing
{
    /// <summary>The chart's drawing surface given to AfterDraw: GDI+ with the chart font.</summary>
    public class Graphics3D
    {
        public Graphics Graphics { get; private set; }
        public Font Font { get; set; }
        public Graphics3D(Graphics g, Font font) { Graphics = g; Font = font; }
        public float TextWidth(string text) { return Graphics.MeasureString(text ?? "", Font).Width; }
        public int FontHeight { get { return (int)Math.Ceiling(Font.GetHeight(Graphics)); } }

        /// <summary>Draws text at (x, y) turned by angle degrees.</summary>
        public void RotateLabel(int x, int y, string text, double angle)
        {
            var state = Graphics.Save();
            Graphics.TranslateTransform(x, y);
            Graphics.RotateTransform((float)-angle);
            Graphics.DrawString(text ?? "", Font, Brushes.Black, 0, 0);
            Graphics.Restore(state);
        }

        public void DrawPath(Pen pen, GraphicsPath path) { Graphics.DrawPath(pen, path); }
    }
}

namespace Steema.TeeChart.Tools
{
    public enum CursorToolStyles { Horizontal, Vertical, Both }
    public enum AnnotationPositions { LeftTop, LeftBottom, RightTop, RightBottom }

    public delegate void CursorChangeEventHandler(object sender, CursorChangeEventArgs e);

    public class CursorChangeEventArgs : EventArgs
    {
        public double XValue { get; private set; }
        public double YValue { get; private set; }
        public CursorChangeEventArgs(double x, double y) { XValue = x; YValue = y; }
    }

    public class Tool
    {
        internal Chart chart;
        public bool Active { get; set; }
        public Tool() { Active = true; }
    }

    /// <summary>A vertical (or horizontal) line that follows the mouse; XValue is the bottom axis value under it.</summary>
    public class CursorTool : Tool
    {
        public bool FollowMouse { get; set; }
        /// <summary>
        /// Style is not read: the cursor is always drawn as a vertical line, whereas TeeChart draws
        /// a horizontal line or both lines when the style asks for them.
        /// </summary>
        public CursorToolStyles Style { get; set; }
        public double XValue { get; set; }
        public double YValue { get; set; }
        public event CursorChangeEventHandler Change;
        internal void Move(double x, double y)
        {
            XValue = x; YValue = y;
            if (Change != null) Change(this, new CursorChangeEventArgs(x, y));
        }
    }

    /// <summary>A text box at a corner of the chart.</summary>
    public class Annotation : Tool
    {
        public bool AllowEdit { get; set; }
        public bool AutoSize { get; set; }
        public AnnotationPositions Position { get; set; }
        public string Text { get; set; }
        public Annotation() { Text = ""; }
    }
}
