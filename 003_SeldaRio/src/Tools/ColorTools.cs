/*
 * Color helpers built on one brightness measure, the weighted sum 0.299 R + 0.587 G + 0.114 B on a
 * 0 to 255 scale. GetBlackWhiteContrast chooses black or white against a color by that measure.
 * GetContrastedColor shifts a proposed color's channels so its brightness ends a set distance from
 * a reference color's brightness. It carries any channel overflow into the next channel before
 * clamping.
 */
using System;

namespace SeldaRio.Tools
{
    public class ColorTools
    {
        public ColorTools()
        {
        }

        public static float GetContrast(System.Drawing.Color color)
        {
            // For example, white (255,255,255) gives 255000/1000 = 255 and pure red (255,0,0)
            // gives 76245/1000 = 76.245. The largest sum, 255000, fits in an int.
            return (float)(checked(((color.R * 299) + (color.G * 587)) + (color.B * 114)) / 1000d);
        }

        public static System.Drawing.Color GetContrastedColor(System.Drawing.Color color, float diffcontrast)
        {
            // The proposed color equals the reference, so the else branch makes it darker. For
            // example, gray 128 with diff 50 gives a target of 78, an adjustment of -50, and the
            // color (78,78,78).
            return GetContrastedColor(color, color, diffcontrast);
        }
        public static System.Drawing.Color GetContrastedColor(System.Drawing.Color color, System.Drawing.Color proposedColor, float diffContrast)
        {
            float contrast = GetContrast(color);
            float existing = GetContrast(proposedColor);
            float target;
            // adjust the new contrast by a set amount
            if (contrast < existing)
            {
                // A proposed color at least as bright as the reference is pushed above it; an
                // equal or darker one is pushed below it.
                target = (contrast + diffContrast);
            }
            else
            {
                target = (contrast - diffContrast);
            }
            // we need to get to this diffContrast
            float amountToAdjust = target - existing;

            // The same amount is added to all three channels. Because the weights sum to 1, that
            // moves brightness by exactly that amount unless a channel is clipped.
            int r = proposedColor.R;
            int G = proposedColor.G;
            int B = proposedColor.B;

            // Adjust the Contrast
            r = checked((int)Math.Round((double)(r + amountToAdjust)));
            G = checked((int)Math.Round((double)(G + amountToAdjust)));
            B = checked((int)Math.Round((double)(B + amountToAdjust)));
            // Overflow carries once, red to green scaled by 300/590, green to blue by 590/110,
            // then blue back to red by 275/750. For example, (250,250,250) plus 20 gives 270 each.
            // Red's 15 over pushes G to 278, G's 23 over pushes B to 393, and B's 138 over pushes
            // r to 306, which the final clamp cuts to 255, giving white.
            if (checked(r - 255) > 0)
            {
                // how much do we need to keep r under control?
                int x = checked(r - 255);
                G = checked((int)Math.Round(G + (x * (300d / 590))));
                r = 255;
            }
            else if (r < 0)
            {
                int x = Math.Abs(r);
                G = checked((int)Math.Round(G - (x * (300d / 590))));
                r = 0;
            }
            // Continue to keep under 255
            if (checked(G - 255) > 0)
            {
                int x = checked(G - 255);
                B = checked((int)Math.Round(B + (x * (590d / 110))));
                G = 255;
            }
            else if (G < 0)
            {
                int x = Math.Abs(G);
                B = checked((int)Math.Round(B - (x * (590d / 110))));
                G = 0;
            }
            if (checked(B - 255) > 0)
            {
                int x = checked(B - 255);
                r = checked((int)Math.Round(r + (x * (275d / 750))));
                B = 255;
            }
            else if (B < 0)
            {
                int x = Math.Abs(B);
                r = checked((int)Math.Round(r - (x * (275d / 750))));
                B = 0;
            }
            // Just in case, set the limits to R,B,Gs
            if (checked(r - 255) > 0)
            {
                // The final clamps are needed because the blue carry can push red past its limits
                // again, and Color.FromArgb throws for channels outside 0 to 255.
                r = 255;
            }
            else if (r < 0)
            {
                r = 0;
            }
            if (checked(G - 255) > 0)
            {
                G = 255;
            }
            else if (G < 0)
            {
                G = 0;
            }
            if (checked(B - 255) > 0)
            {
                B = 255;
            }
            else if (B < 0)
            {
                B = 0;
            }

            return System.Drawing.Color.FromArgb(r, G, B);
        }
        public static System.Drawing.Color GetBlackWhiteContrast(System.Drawing.Color color)
        {
            // A brightness of 131.5 or more gets black, anything darker gets white. For example,
            // pure green (149.685) gets black and pure red (76.245) gets white.
            if (GetContrast(color) >= 131.5)
            {
                return System.Drawing.Color.Black;
            }
            return System.Drawing.Color.White;
        }
    }
}
