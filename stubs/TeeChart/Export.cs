// Stand-in for Steema TeeChart for .NET (commercial, not served): template save/load (an XML file of the chart's
// series, custom axes, legend and panel), export as JPEG, Excel (XML spreadsheet) and text, and printing.
// Written from the callers; the template format is this stand-in's own.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using Steema.TeeChart.Styles;

namespace Steema.TeeChart
{
    public class ChartExport
    {
        readonly TChart chart;
        public TemplateExport Template { get; private set; }
        public ImageExport Image { get; private set; }
        public DataExport Data { get; private set; }

        internal ChartExport(TChart chart)
        {
            this.chart = chart;
            Template = new TemplateExport(chart);
            Image = new ImageExport(chart);
            Data = new DataExport(chart);
        }

        /// <summary>Asks for a file and exports the chart in the format its extension names.</summary>
        public void ShowExportDialog()
        {
            // A plain save-file dialog stands in here for TeeChart's own export dialog; an
            // extension other than .xls, .txt or .csv is saved as JPEG.
            using (var dlg = new SaveFileDialog { Title = Languages.Texts.Export, Filter = Languages.Texts.Filter })
            {
                if (dlg.ShowDialog() != DialogResult.OK) return;
                switch (Path.GetExtension(dlg.FileName).ToLowerInvariant())
                {
                    case ".xls": Data.Excel.Save(dlg.FileName); break;
                    case ".txt": case ".csv": Data.Text.Save(dlg.FileName); break;
                    default: Image.JPEG.Save(dlg.FileName); break;
                }
            }
        }
    }

    public class TemplateExport
    {
        readonly TChart chart;
        public bool IncludeData { get; set; }
        internal TemplateExport(TChart chart) { this.chart = chart; IncludeData = true; }

        static string D(double v) { return v.ToString("R", CultureInfo.InvariantCulture); }

        public void Save(string fileName) { using (var fs = File.Create(fileName)) Save(fs); }

        public void Save(Stream stream)
        {
            var custom = chart.Axes.Custom.ToList();
            var root = new XElement("TeeChartTemplate",
                new XElement("Legend", new XAttribute("Visible", chart.Legend.Visible), new XAttribute("CheckBoxes", chart.Legend.CheckBoxes),
                    new XAttribute("Alignment", chart.Legend.Alignment), new XAttribute("Width", chart.Legend.Width), new XAttribute("FontSeriesColor", chart.Legend.FontSeriesColor)),
                new XElement("Panel", new XAttribute("Color", chart.Panel.Color.ToArgb())),
                custom.Select(a => new XElement("CustomAxis", new XAttribute("Title", a.Title.Text), new XAttribute("TitleVisible", a.Title.Visible),
                    new XAttribute("OtherSide", a.OtherSide), new XAttribute("Grid", a.Grid.Visible),
                    new XAttribute("AutomaticMinimum", a.AutomaticMinimum), new XAttribute("AutomaticMaximum", a.AutomaticMaximum),
                    new XAttribute("Minimum", D(a.Minimum)), new XAttribute("Maximum", D(a.Maximum)))),
                chart.Series.Select(s => new XElement("Series", new XAttribute("Title", s.Title ?? ""), new XAttribute("Color", s.Color.ToArgb()),
                    new XAttribute("Active", s.Active), new XAttribute("Axis", custom.IndexOf(s.CustomVertAxis)), new XAttribute("DateTime", s.XValues.DateTime),
                    IncludeData ? Enumerable.Range(0, s.Count).Select(i => new XElement("Point", new XAttribute("X", D(s.XValues[i])), new XAttribute("Y", D(s.YValues[i])), new XAttribute("Color", s.Colors[i].ToArgb()))) : null)));
            root.Save(stream);
        }
    }

    public class ChartImport
    {
        public TemplateImport Template { get; private set; }
        internal ChartImport(TChart chart) { Template = new TemplateImport(chart); }
    }

    public class TemplateImport
    {
        readonly TChart chart;
        internal TemplateImport(TChart chart) { this.chart = chart; }

        public void Load(string fileName) { using (var fs = File.OpenRead(fileName)) Load(fs); }

        /// <summary>Replaces the series and custom axes by those of the template.</summary>
        public void Load(Stream stream)
        {
            var root = XElement.Load(stream);
            Func<XElement, string, double> d = (e, n) => double.Parse((string)e.Attribute(n), CultureInfo.InvariantCulture);
            var legend = root.Element("Legend");
            if (legend != null)
            {
                chart.Legend.Visible = (bool)legend.Attribute("Visible");
                chart.Legend.CheckBoxes = (bool)legend.Attribute("CheckBoxes");
                chart.Legend.Alignment = (LegendAlignments)Enum.Parse(typeof(LegendAlignments), (string)legend.Attribute("Alignment"));
                chart.Legend.Width = (int)legend.Attribute("Width");
                chart.Legend.FontSeriesColor = (bool)legend.Attribute("FontSeriesColor");
            }
            var panel = root.Element("Panel");
            if (panel != null) chart.Panel.Color = Color.FromArgb((int)panel.Attribute("Color"));
            chart.Series.Clear();
            chart.Axes.Custom.Clear();
            foreach (var e in root.Elements("CustomAxis"))
            {
                var a = chart.Axes.Custom.New();
                a.Title.Text = (string)e.Attribute("Title");
                a.Title.Visible = (bool)e.Attribute("TitleVisible");
                a.OtherSide = (bool)e.Attribute("OtherSide");
                a.Grid.Visible = (bool)e.Attribute("Grid");
                a.Minimum = d(e, "Minimum");
                a.Maximum = d(e, "Maximum");
                a.AutomaticMinimum = (bool)e.Attribute("AutomaticMinimum");
                a.AutomaticMaximum = (bool)e.Attribute("AutomaticMaximum");
            }
            foreach (var e in root.Elements("Series"))
            {
                // Each series comes back as a Line, whatever its saved type, and the point colours
                // written by Save are not read back, unlike TeeChart, whose templates restore
                // series of their saved type.
                var s = chart.Series.Add(new Line());
                s.Title = (string)e.Attribute("Title");
                s.Color = Color.FromArgb((int)e.Attribute("Color"));
                s.Active = (bool)e.Attribute("Active");
                s.XValues.DateTime = (bool)e.Attribute("DateTime");
                s.XValues.Order = ValueListOrder.Ascending;
                int axis = (int)e.Attribute("Axis");
                s.CustomVertAxis = axis >= 0 && axis < chart.Axes.Custom.Count ? chart.Axes.Custom[axis] : null;
                foreach (var p in e.Elements("Point"))
                    s.Add(d(p, "X"), d(p, "Y"));
            }
        }
    }

    public class ImageExport
    {
        public JpegFormat JPEG { get; private set; }
        internal ImageExport(TChart chart) { JPEG = new JpegFormat(chart); }
    }

    public class JpegFormat
    {
        readonly TChart chart;
        internal JpegFormat(TChart chart) { this.chart = chart; }

        public void Save(string fileName)
        {
            using (var bmp = new Bitmap(Math.Max(chart.Width, 1), Math.Max(chart.Height, 1)))
            {
                using (var g = Graphics.FromImage(bmp)) chart.Draw(g);
                bmp.Save(fileName, ImageFormat.Jpeg);
            }
        }
    }

    public class DataExport
    {
        public ExcelFormat Excel { get; private set; }
        public TextFormat Text { get; private set; }
        internal DataExport(TChart chart) { Excel = new ExcelFormat(chart); Text = new TextFormat(chart); }

        /// <summary>One row per point: series title, x (as date and time for time series) and y; null points give an empty y.</summary>
        internal static System.Collections.Generic.IEnumerable<string[]> Rows(TChart chart)
        {
            foreach (var s in chart.Series)
                for (int i = 0; i < s.Count; i++)
                    yield return new[] { s.Title,
                        s.XValues.DateTime ? DateTime.FromOADate(s.XValues[i]).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) : s.XValues[i].ToString(CultureInfo.InvariantCulture),
                        s.IsNull(i) ? "" : s.YValues[i].ToString(CultureInfo.InvariantCulture) };
        }
    }

    public class TextFormat
    {
        readonly TChart chart;
        internal TextFormat(TChart chart) { this.chart = chart; }
        public void Save(string fileName)
        {
            var lines = new[] { "Series\tX\tY" }.Concat(DataExport.Rows(chart).Select(r => String.Join("\t", r)));
            File.WriteAllLines(fileName, lines.ToArray(), Encoding.UTF8);
        }
    }

    /// <summary>Writes an XML spreadsheet (the Excel 2003 XML format), which Excel opens as .xls.</summary>
    public class ExcelFormat
    {
        readonly TChart chart;
        internal ExcelFormat(TChart chart) { this.chart = chart; }
        public void Save(string fileName)
        {
            var sb = new StringBuilder();
            sb.AppendLine("<?xml version=\"1.0\"?>");
            sb.AppendLine("<Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\"><Worksheet ss:Name=\"Chart\"><Table>");
            foreach (var row in new[] { new[] { "Series", "X", "Y" } }.Concat(DataExport.Rows(chart)))
                sb.AppendLine("<Row>" + String.Concat(row.Select(c => "<Cell><Data ss:Type=\"String\">" + SecurityElement.Escape(c) + "</Data></Cell>")) + "</Row>");
            sb.AppendLine("</Table></Worksheet></Workbook>");
            File.WriteAllText(fileName, sb.ToString(), Encoding.UTF8);
        }
    }

    public class ChartPrinter
    {
        readonly TChart chart;
        internal ChartPrinter(TChart chart) { this.chart = chart; }

        PrintDocument Document()
        {
            var doc = new PrintDocument { DocumentName = chart.Header.Text };
            doc.DefaultPageSettings.Landscape = true;
            doc.PrintPage += (s, e) => chart.Draw(e.Graphics, e.MarginBounds);
            return doc;
        }

        public void Print() { using (var doc = Document()) doc.Print(); }

        public void Preview()
        {
            // The standard Windows Forms preview dialog is shown here, not TeeChart's own print
            // preview with its page and margin settings.
            using (var doc = Document())
            using (var dlg = new PrintPreviewDialog { Document = doc })
                dlg.ShowDialog();
        }
    }
}
