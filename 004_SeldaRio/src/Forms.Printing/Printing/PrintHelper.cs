using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;

namespace SeldaRio.Forms.Printing
{
    /// <summary>
    /// Print documents for what a view shows: a picture of a control, or the rows of a grid or
    /// list view as a table. The content is taken when the document is made, so it prints what
    /// the screen showed at that moment.
    /// </summary>
    public static class PrintHelper
    {
        public static PrintDocument PrintControl(Control control)
        {
            return PrintControl(control, control.Text);
        }

        /// <summary>
        /// One page: the title, then the control's picture scaled down to fit the page.
        /// </summary>
        public static PrintDocument PrintControl(Control control, string title)
        {
            var picture = new Bitmap(Math.Max(1, control.Width), Math.Max(1, control.Height));
            control.DrawToBitmap(picture, new Rectangle(0, 0, picture.Width, picture.Height));
            var doc = new PrintDocument { DocumentName = title };
            doc.PrintPage += (sender, e) =>
            {
                RectangleF area = e.MarginBounds;
                float top = DrawTitle(e.Graphics, title, area);
                float scale = Math.Min(1f, Math.Min(area.Width / picture.Width, (area.Bottom - top) / picture.Height));
                e.Graphics.DrawImage(picture, area.Left, top, picture.Width * scale, picture.Height * scale);
                e.HasMorePages = false;
            };
            return doc;
        }

        /// <summary>
        /// The visible columns and rows of the grid (the new-row line left out) as a table.
        /// </summary>
        public static PrintDocument PrintDataGridView(DataGridView grid, string title)
        {
            List<DataGridViewColumn> columns = grid.Columns.Cast<DataGridViewColumn>().Where(c => c.Visible).OrderBy(c => c.DisplayIndex).ToList();
            var rows = new List<string[]>();
            foreach (DataGridViewRow row in grid.Rows)
            {
                if (row.IsNewRow || !row.Visible) continue;
                rows.Add(columns.Select(c => Convert.ToString(row.Cells[c.Index].FormattedValue)).ToArray());
            }
            return new TablePrintDocument(title, columns.Select(c => c.HeaderText).ToArray(), columns.Select(c => (float)c.Width).ToArray(), rows);
        }

        /// <summary>
        /// The columns and items of the list view (sub-items as cells) as a table.
        /// </summary>
        public static PrintDocument PrintListView(ListView list, string title)
        {
            List<ColumnHeader> columns = list.Columns.Cast<ColumnHeader>().OrderBy(c => c.DisplayIndex).ToList();
            var rows = new List<string[]>();
            foreach (ListViewItem item in list.Items)
            {
                rows.Add(columns.Select(c => c.Index < item.SubItems.Count ? item.SubItems[c.Index].Text : "").ToArray());
            }
            if (columns.Count == 0) return new TablePrintDocument(title, new[] { "" }, new[] { 1f }, list.Items.Cast<ListViewItem>().Select(i => new[] { i.Text }).ToList());
            return new TablePrintDocument(title, columns.Select(c => c.Text).ToArray(), columns.Select(c => (float)Math.Max(c.Width, 1)).ToArray(), rows);
        }

        internal static float DrawTitle(Graphics g, string title, RectangleF area)
        {
            if (string.IsNullOrEmpty(title)) return area.Top;
            using (var font = new Font(FontFamily.GenericSansSerif, 14f, FontStyle.Bold))
            {
                g.DrawString(title, font, Brushes.Black, area.Left, area.Top);
                return area.Top + font.GetHeight(g) * 1.5f;
            }
        }

        /// <summary>
        /// A table over as many pages as it needs, the title and column headers on every page;
        /// columns share the page width in the proportion of their widths on screen.
        /// </summary>
        private sealed class TablePrintDocument : PrintDocument
        {
            private readonly string _Title;
            private readonly string[] _Headers;
            private readonly float[] _Widths;
            private readonly List<string[]> _Rows;
            private readonly Font _Font = new Font(FontFamily.GenericSansSerif, 9f);
            private readonly Font _HeaderFont = new Font(FontFamily.GenericSansSerif, 9f, FontStyle.Bold);
            private int _NextRow;

            public TablePrintDocument(string title, string[] headers, float[] widths, List<string[]> rows)
            {
                _Title = title;
                _Headers = headers;
                _Widths = widths;
                _Rows = rows;
                DocumentName = title;
            }

            protected override void OnBeginPrint(PrintEventArgs e)
            {
                base.OnBeginPrint(e);
                _NextRow = 0;
            }

            protected override void OnPrintPage(PrintPageEventArgs e)
            {
                base.OnPrintPage(e);
                Graphics g = e.Graphics;
                RectangleF area = e.MarginBounds;
                float total = _Widths.Sum();
                float[] widths = _Widths.Select(w => w / total * area.Width).ToArray();
                float y = DrawTitle(g, _Title, area);
                y = DrawRow(g, _Headers, widths, area.Left, y, _HeaderFont);
                g.DrawLine(Pens.Black, area.Left, y, area.Right, y);
                bool first = true;
                while (_NextRow < _Rows.Count)
                {
                    float height = RowHeight(g, _Rows[_NextRow], widths, _Font);
                    if (y + height > area.Bottom && !first) break;
                    y = DrawRow(g, _Rows[_NextRow], widths, area.Left, y, _Font);
                    first = false;
                    _NextRow++;
                }
                e.HasMorePages = _NextRow < _Rows.Count;
            }

            private static float RowHeight(Graphics g, string[] cells, float[] widths, Font font)
            {
                float height = font.GetHeight(g);
                for (int i = 0; i < cells.Length; i++) height = Math.Max(height, g.MeasureString(cells[i] ?? "", font, (int)Math.Max(widths[i], 1)).Height);
                return height;
            }

            private static float DrawRow(Graphics g, string[] cells, float[] widths, float left, float y, Font font)
            {
                float height = RowHeight(g, cells, widths, font);
                float x = left;
                for (int i = 0; i < cells.Length; i++)
                {
                    g.DrawString(cells[i] ?? "", font, Brushes.Black, new RectangleF(x, y, widths[i], height));
                    x += widths[i];
                }
                return y + height;
            }
        }
    }
}
