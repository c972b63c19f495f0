/*
 * Holds font settings as plain fields so they can be stored and later rebuilt into a GDI+ Font.
 */
using System.Drawing;
using System.Drawing.Text;

namespace TorroTec
{
    /// <summary>
    /// Provide a class for storing font information
    /// </summary>
    public struct FontInfo
    {
        public string TheFontName;
        public float TheFontSize;
        public bool TheFontUnderline, TheFontBold, TheFontItalic;
        public int TheFontCharSet;

        public readonly Font Font
        {
            get {
                // Each read builds a new Font rather than caching one; a blank name or a size of
                // zero or less falls back to Arial at 8 points.
                if (!string.IsNullOrWhiteSpace(TheFontName) && TheFontSize > 0)
                {
                    var fontStyleInfo = FontStyle.Regular;
                    // Flags are OR-ed onto Regular, so bold and italic give Bold | Italic.
                    if (TheFontUnderline) fontStyleInfo |= FontStyle.Underline;
                    if (TheFontBold) fontStyleInfo |= FontStyle.Bold;
                    if (TheFontItalic) fontStyleInfo |= FontStyle.Italic;
                    return new Font(TheFontName, TheFontSize, fontStyleInfo);
                }
                else
                    return new Font("Arial", 8);  // This is just a default.
            }
        }

        public static FontInfo FontInfoFromFont(Font f) { return new FontInfo {TheFontName = f.Name, TheFontSize = f.Size, TheFontBold = f.Bold, TheFontItalic = f.Italic, TheFontUnderline = f.Underline, TheFontCharSet = f.GdiCharSet }; }
    }
}
