using System;
using System.Drawing;

namespace BacLink
{
    /// <summary>
    /// Conversions between pixels and twips (1440 per inch) at the resolution of a drawing
    /// surface, for the layout code carried over from VB6 (the VB6 compatibility library is not
    /// available).
    /// </summary>
    internal static class Utils
    {
        internal static float ConvertPixelsToXTwips(Graphics graphics, int pixels) => pixels * 1440f / graphics.DpiX;

        internal static float ConvertPixelsToYTwips(Graphics graphics, int pixels) => pixels * 1440f / graphics.DpiY;

        internal static int ConvertTwipsToXPixels(Graphics graphics, float twips) => (int)Math.Round(twips * graphics.DpiX / 1440f);

        internal static int ConvertTwipsToYPixels(Graphics graphics, float twips) => (int)Math.Round(twips * graphics.DpiY / 1440f);
    }
}
