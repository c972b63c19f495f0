/*
 * Places one line of text at a fixed page position and draws it during PrintPage handling. It can
 * also draw a solid or dashed rule just below the text, or a logo centered on its X position. The
 * static MeasureString returns the space a string would take in a given area.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;

namespace CALNEVIO
{
    public class PrintableString
    {
        public PrintableString(string Text_, float X_, float Y_, Font Font_)
        {
            X = X_;
            Y = Y_;
            Font = Font_;
            Text = Text_;
        }
        public float X { get; private set; }
        /// <summary>
        /// Only Y has a public setter, so a caller can move a line down the page but cannot change
        /// its text, font or X position.
        /// </summary>
        public float Y { get; set; }
        public Font Font { get; private set; }
        public string Text { get; private set; }

        public void Print(PrintPageEventArgs ev, StringFormat formatString)
        {
            ev.Graphics.DrawString(Text, Font, Brushes.Black, X, Y, formatString);
        }

        public void DrawPageBreak(PrintPageEventArgs ev)
        {
            // The rule runs across the full margin width, 5 units below Y.
            ev.Graphics.DrawLine(Pens.Black, new Point(ev.MarginBounds.Left, Convert.ToInt32(Y) + 5), new Point(ev.MarginBounds.Right, Convert.ToInt32(Y) + 5));
        }
        public void DrawDottedLine(PrintPageEventArgs ev)
        {
            // Each dash is 5 units long, and a new dash starts every 10 units. For example, a
            // margin width of 650 gives 650/10 = 65 steps (i from 0 to 64), which makes 65 dashes.
            for (int i = 0, loopTo = Convert.ToInt32(ev.MarginBounds.Width / 10d) - 1; i <= loopTo; i++)
            {
                int x1 = i * 10 + ev.MarginBounds.Left;
                int x2 = x1 + 5;
                ev.Graphics.DrawLine(Pens.Black, new Point(x1, Convert.ToInt32(Y) + 5), new Point(x2, Convert.ToInt32(Y) + 5));
            }
        }
        public void InsertLogo(PrintPageEventArgs ev, Image logoImage, float logoWidth)
        {
            // Moves left by half the logo width so the image is centered on X. The height comes
            // from PrintDataContainer.LogoHeight and does not depend on the image.
            float x_ = X - logoWidth / 2f;
            ev.Graphics.DrawImage(logoImage, x_, Y, logoWidth, PrintDataContainer.LogoHeight);
        }

        public static RectangleF MeasureString(string s, Graphics gfx, RectangleF pageSize, Font font, StringFormat formatString)
        {
            // A null or empty string has no size and returns RectangleF.Empty.
            if (string.IsNullOrEmpty(s))
                return RectangleF.Empty;

            // Set format of string.
            var ranges = new CharacterRange[] { new CharacterRange(0, s.Length) };
            // This replaces any measurable ranges already set on the caller's StringFormat object.
            formatString.SetMeasurableCharacterRanges(ranges);
            var gCR = gfx.MeasureCharacterRanges(s, font, pageSize, formatString);
            // There is one range, so the first region gives the bounds of the whole string within
            // pageSize.
            return gCR[0].GetBounds(gfx);
        }
    }
}
