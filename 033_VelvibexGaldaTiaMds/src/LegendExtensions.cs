/*
 * Shortens legend item text to fit a width, estimating an item's width as measured text width plus
 * symbol width plus 17. The symbol width depends on the legend's symbol settings and, in percent
 * mode, on the widest item text.
 */
using System;
using Steema.TeeChart;
using Steema.TeeChart.Drawing;

namespace Velvibex.GaldaTia.Mds
{
    internal static class LegendExtensions
    {
        internal static string GetClippedText(this Legend legend, string text, int legendWidth)
        {
            if (String.IsNullOrEmpty(text)) return text;
            // Each pass replaces the last two characters with one ellipsis, shrinking the text by
            // one: "abcd" becomes "ab…", then "a…", then "…". A single character becomes the
            // ellipsis even if that still exceeds legendWidth.
            while (CalcLegendItemWidth(((TeeBase)legend).Chart, text) >= legendWidth)
            {
                if (text.Length == 1)
                {
                    text = "…";
                    break;
                }
                else
                    text = text.Remove(text.Length - 2) + "…";
            }
            return text;
        }

        static Int32 CalcLegendItemWidth(Chart chart, string itemText)
        {
            Int32 iTextWidth = Utils.Round(chart.Graphics3D.TextWidth(itemText));
            Int32 iSymbolWidth = GetSymbolWidth(chart.Legend, iTextWidth);
            return iTextWidth + iSymbolWidth + 17;
        }

        static int GetSymbolWidth(Legend legend, int currentTextWidth)
        {
            if (!legend.Symbol.Visible)
                return 0;
            // Squared symbols take the font height, at least 17 for checkbox legends not in Values
            // style, plus vertical spacing, plus dividing-line width for vertical legends, minus
            // 5.
            if (legend.Symbol.Squared)
            {
                Int32 iFontHeight = ((TeeBase)legend).Chart.Graphics3D.FontHeight;

                if (legend.CheckBoxes && legend.LegendStyle != LegendStyles.Values)
                    iFontHeight = Math.Max(17, iFontHeight);

                Int32 iSymbolWidth = iFontHeight + legend.VertSpacing;

                if (legend.Vertical && legend.DividingLines.Visible)
                    iSymbolWidth += Utils.Round(legend.DividingLines.Width);

                return iSymbolWidth - 5;
            }
            else if (legend.Symbol.WidthUnits == LegendSymbolSize.Percent)
            {
                // Percent is taken of the widest text, including the one being measured, plus 2:
                // 50 percent of a 98-wide text gives Round(0.5 * 100) = 50.
                int longestTextWidth = GetLongestTextWidth(legend);
                if (currentTextWidth > longestTextWidth)
                    longestTextWidth = currentTextWidth;
                return Utils.Round(legend.Symbol.Width * (longestTextWidth + 2) * 0.01);
            }
            return legend.Symbol.Width;
        }

        static int GetLongestTextWidth(Legend legend)
        {
            Int32 iWidthResult = 0;
            for (Int32 t = 0; t < legend.Items.Count; t++)
            {
                Int32 iTextWidth = Utils.Round(((TeeBase)legend).Chart.Graphics3D.TextWidth(legend.Items[t].Text));
                if (iTextWidth > iWidthResult)
                    iWidthResult = iTextWidth;
            }
            return iWidthResult;
        }
    }
}
