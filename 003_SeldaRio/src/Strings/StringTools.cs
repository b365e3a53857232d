using System;
using System.Drawing;
using System.Drawing.Imaging;
using VB = Microsoft.VisualBasic;

namespace SeldaRio.Strings
{
    public class StringTools
    {
        /// <summary>
        /// Returns the Width needed to display a text with a given Font
        /// </summary>
        /// <param name="text">The text to measure the Width for</param>
        /// <param name="Font">The font </param>
        public static int MeasureStringWidth(string text, Font Font)
        {
            // The 1x1 bitmap only supplies a Graphics object for measuring; nothing is drawn on
            // it.
            Bitmap Bit = new Bitmap(1, 1, PixelFormat.Format32bppArgb);

            Graphics g = Graphics.FromImage(Bit);

            // Math.Round rounds halves to even, so 12.5 becomes 12 and 13.5 becomes 14. The
            // checked cast throws OverflowException instead of wrapping.
            int Width = checked((int)(Math.Round(g.MeasureString(text, Font).Width)));

            g.Dispose();
            Bit.Dispose();
            return Width;
        }


        /// <summary>
        /// Returns the Height needed to display a text with a given Font
        /// </summary>
        /// <param name="text">The text to measure the Height for</param>
        /// <param name="Font">The font </param>
        public static int MeasureStringHeight(string text, Font Font)
        {
            Bitmap Bit = new Bitmap(1, 1, PixelFormat.Format32bppArgb);

            Graphics g = Graphics.FromImage(Bit);

            // This uses the same rounding and overflow rule as MeasureStringWidth.
            int Height = checked((int)(Math.Round(g.MeasureString(text, Font).Height)));

            g.Dispose();
            Bit.Dispose();
            return Height;
        }
    }
}
