/*
 * Prints the plain text of RtfDocument in one 10-point font. OnBeginPrint turns the text into
 * lines and resets the counters. Each OnPrintPage call then draws the header at the top and the
 * footer at the bottom of the margins and fills the space between with as many lines as fit.
 * _NextLine keeps the position for the next page. HeaderText and FooterText pick their source from
 * UseExternalHeaderSource and from whether _PageNo is 1.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;
using SeldaRio.Forms.Rtf;

namespace SeldaRio.Forms.Printing
{
    /// <summary>
    /// Prints an RtfDocument page by page: the text of its body between a page header and a page
    /// footer. The header and footer come from the document itself ({\header}, {\footer}) or, with
    /// UseExternalHeaderSource, from PageHeader/PageFooter; the first page uses
    /// TitlePageHeader/TitlePageFooter. Formatting is plain: one font, lines wrapped to the page.
    /// </summary>
    public class RtfNativePrintDocument : PrintDocument
    {
        private string[] _Lines;
        private int _NextLine;
        private int _PageNo;

        public RtfDocument RtfDocument { get; set; }
        public bool UseExternalHeaderSource { get; set; }
        public RtfDocument PageHeader { get; set; }
        public RtfDocument PageFooter { get; set; }
        public RtfDocument TitlePageHeader { get; set; }
        public RtfDocument TitlePageFooter { get; set; }

        private readonly Font Font = new Font(FontFamily.GenericSansSerif, 10f);

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            base.OnBeginPrint(e);
            string text = RtfDocument == null ? "" : RtfDocument.ToPlainText();
            // Trailing line breaks are trimmed so they add no blank last page; empty text still
            // gives one empty line, so one page is printed.
            _Lines = text.Replace("\r\n", "\n").TrimEnd('\n').Split('\n');
            _NextLine = 0;
            _PageNo = 0;
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            _PageNo++;
            Graphics g = e.Graphics;
            RectangleF area = e.MarginBounds;
            var format = new StringFormat(StringFormatFlags.LineLimit) { Trimming = StringTrimming.Word };

            string header = HeaderText(_PageNo == 1);
            string footer = FooterText(_PageNo == 1);
            float top = area.Top;
            float bottom = area.Bottom;
            if (header.Length > 0)
            {
                SizeF size = g.MeasureString(header, Font, (int)area.Width, format);
                g.DrawString(header, Font, Brushes.Black, new RectangleF(area.Left, top, area.Width, size.Height), format);
                // One blank font line separates the header from the body, and the footer gets the
                // same gap above it.
                top += size.Height + Font.GetHeight(g);
            }
            if (footer.Length > 0)
            {
                SizeF size = g.MeasureString(footer, Font, (int)area.Width, format);
                bottom -= size.Height;
                g.DrawString(footer, Font, Brushes.Black, new RectangleF(area.Left, bottom, area.Width, size.Height), format);
                bottom -= Font.GetHeight(g);
            }

            float y = top;
            bool first = true;
            while (_NextLine < _Lines.Length)
            {
                string line = _Lines[_NextLine].Replace("\t", "    ");
                // A blank line becomes a space so it is measured and drawn at one line's height.
                if (line.Length == 0) line = " ";
                SizeF size = g.MeasureString(line, Font, (int)area.Width, format);
                // A line taller than a whole page is printed anyway, so printing always advances.
                if (y + size.Height > bottom && !first) break;
                g.DrawString(line, Font, Brushes.Black, new RectangleF(area.Left, y, area.Width, size.Height), format);
                y += size.Height;
                first = false;
                _NextLine++;
            }
            e.HasMorePages = _NextLine < _Lines.Length;
        }

        private string HeaderText(bool titlePage)
        {
            // With the document's own header, the title page gets the same header as every other
            // page.
            RtfDocument source = UseExternalHeaderSource ? (titlePage ? TitlePageHeader : PageHeader) : RtfDocument?.GetPageHeader();
            return source == null ? "" : source.ToPlainText().Trim();
        }

        private string FooterText(bool titlePage)
        {
            RtfDocument source = UseExternalHeaderSource ? (titlePage ? TitlePageFooter : PageFooter) : RtfDocument?.GetPageFooter();
            return source == null ? "" : source.ToPlainText().Trim();
        }
    }
}
