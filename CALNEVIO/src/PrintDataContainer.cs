/*
 * Lays out printed reports before printing: strings are placed on lines and lines on pages, in
 * hundredths of an inch like the page bounds and margins; PrintHelperXY then draws one page per
 * PrintPage event. Marker strings stand for a rule, a dotted line between reports and the logo.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

namespace CALNEVIO
{
    public class PrintDataContainer
    {
        /// <summary>
        /// The alignment codes of report headings and footers first (0 left, 1 centre, 2 right, as
        /// modCommonRoutines.TextAlignEnum); then left-justified text starting at a third, two
        /// thirds or three fourths of the printable width.
        /// </summary>
        public enum Justification
        {
            Left = 0,
            Center = 1,
            Right = 2,
            OneThird_LeftJustified,
            TwoThirds_LeftJustified,
            ThreeFourths_LeftJustified,
        }

        public const string PageBreakIndicator = "<<PAGE BREAK>>";
        public const string DottedLineIndicator = "<<DOTTED LINE>>";
        public const string LogoFileIndicator = "<<LOGO>>";
        public const float LogoHeight = 75f;

        private readonly Graphics _graphics;
        private readonly Font _defaultFont;
        private readonly StringFormat _stringFormat;
        private readonly float _topMargin;
        private readonly float _bottomMargin;
        private readonly List<List<PrintableString>> _pages = new List<List<PrintableString>>();
        private float _currentY;
        private float _currentLineHeight;

        public PrintDataContainer(Graphics measurementGraphics, RectangleF pageSize, Font defaultFont, StringFormat stringFormat,
            float topMargin, float bottomMargin, float leftMargin, float rightMargin, string logoFile)
        {
            _graphics = measurementGraphics;
            PageSize = pageSize;
            _defaultFont = defaultFont;
            _stringFormat = stringFormat;
            _topMargin = topMargin;
            _bottomMargin = bottomMargin;
            LeftMargin = leftMargin;
            RightMargin = rightMargin;
            if (!string.IsNullOrWhiteSpace(logoFile) && File.Exists(logoFile))
            {
                LogoImage = Image.FromFile(logoFile);
                LogoWidth = LogoHeight * LogoImage.Width / LogoImage.Height;
            }
            StartPage();
        }

        public RectangleF PageSize { get; private set; }
        public float LeftMargin { get; private set; }
        public float RightMargin { get; private set; }
        public Image LogoImage { get; private set; }
        public float LogoWidth { get; private set; }
        public int PageCount => _pages.Count;

        /// <summary>
        /// Reports ended (EndOfReport) on the current page.
        /// </summary>
        public int ReportsOnThisPage { get; private set; }

        private float PrintableWidth => PageSize.Width - LeftMargin - RightMargin;
        private List<PrintableString> CurrentPage => _pages[_pages.Count - 1];

        /// <summary>
        /// Page positions of the two-column layout: a percentage within a column becomes a
        /// percentage of the page, in the left column for even result counts and the right
        /// column for odd ones.
        /// </summary>
        public static float TwoColumnPagePercentage(float percentageInColumn, int resultCount)
        {
            return resultCount % 2 == 0 ? percentageInColumn : 50f + percentageInColumn;
        }

        public List<PrintableString> GetPageData(int pageNumber)
        {
            return _pages[pageNumber];
        }

        /// <summary>
        /// Adds text to the current line. A null font means the default font; a positive width
        /// cuts the text to that width, zero or less leaves it whole.
        /// </summary>
        public void AddString(string text, Justification justification, Font font = null, float width = -1f)
        {
            font = font ?? _defaultFont;
            text = FitToWidth(text ?? string.Empty, font, width);
            float textWidth = Measure(text, font).Width;
            float x;
            switch (justification)
            {
                case Justification.Right:
                    x = LeftMargin + PrintableWidth - textWidth;
                    break;
                case Justification.Center:
                    x = LeftMargin + (PrintableWidth - textWidth) / 2f;
                    break;
                case Justification.OneThird_LeftJustified:
                    x = LeftMargin + PrintableWidth / 3f;
                    break;
                case Justification.TwoThirds_LeftJustified:
                    x = LeftMargin + PrintableWidth * 2f / 3f;
                    break;
                case Justification.ThreeFourths_LeftJustified:
                    x = LeftMargin + PrintableWidth * 3f / 4f;
                    break;
                default:
                    x = LeftMargin;
                    break;
            }
            Place(text, x, font);
        }

        /// <summary>
        /// Adds text starting at the given percentage of the printable width.
        /// </summary>
        public void AddStringAtPercentPageWidth(string text, float percentage, Font font, float width)
        {
            font = font ?? _defaultFont;
            text = FitToWidth(text ?? string.Empty, font, width);
            Place(text, LeftMargin + PrintableWidth * percentage / 100f, font);
        }

        /// <summary>
        /// Adds the logo centred on the page and moves below it; nothing when there is no logo.
        /// </summary>
        public void AddLogo()
        {
            if (LogoImage == null)
                return;
            NewPageIfFull(LogoHeight);
            CurrentPage.Add(new PrintableString(LogoFileIndicator, LeftMargin + PrintableWidth / 2f, _currentY, _defaultFont));
            _currentY += LogoHeight;
            _currentLineHeight = 0f;
        }

        /// <summary>
        /// Adds a rule across the page under the current line; what follows starts on the line below the rule.
        /// </summary>
        public void AddPageBreak()
        {
            CurrentPage.Add(new PrintableString(PageBreakIndicator, LeftMargin, _currentY, _defaultFont));
            NewLine();
        }

        public void NewLine()
        {
            _currentY += _currentLineHeight > 0f ? _currentLineHeight : _defaultFont.GetHeight(_graphics) * UnitsPerGraphicsUnit();
            _currentLineHeight = 0f;
            NewPageIfFull(_defaultFont.GetHeight(_graphics) * UnitsPerGraphicsUnit());
        }

        public void NewPage()
        {
            StartPage();
        }

        /// <summary>
        /// Ends a report: counts it on this page and separates it from the next by a dotted line.
        /// </summary>
        public void EndOfReport()
        {
            ReportsOnThisPage++;
            NewLine();
            CurrentPage.Add(new PrintableString(DottedLineIndicator, LeftMargin, _currentY, _defaultFont));
            NewLine();
        }

        public void RemoveLastItem()
        {
            for (int i = _pages.Count - 1; i >= 0; i--)
            {
                if (_pages[i].Count > 0)
                {
                    _pages[i].RemoveAt(_pages[i].Count - 1);
                    return;
                }
            }
        }

        public void RemoveBlankPages()
        {
            _pages.RemoveAll(page => page.Count == 0);
            if (_pages.Count == 0)
                StartPage();
        }

        private void StartPage()
        {
            _pages.Add(new List<PrintableString>());
            _currentY = PageSize.Top + _topMargin;
            _currentLineHeight = 0f;
            ReportsOnThisPage = 0;
        }

        private void NewPageIfFull(float neededHeight)
        {
            if (_currentY + neededHeight > PageSize.Bottom - _bottomMargin && CurrentPage.Count > 0)
                StartPage();
        }

        private void Place(string text, float x, Font font)
        {
            CurrentPage.Add(new PrintableString(text, x, _currentY, font));
            _currentLineHeight = Math.Max(_currentLineHeight, font.GetHeight(_graphics) * UnitsPerGraphicsUnit());
        }

        private string FitToWidth(string text, Font font, float width)
        {
            if (width <= 0f)
                return text;
            while (text.Length > 0 && Measure(text, font).Width > width)
                text = text.Substring(0, text.Length - 1);
            return text;
        }

        private SizeF Measure(string text, Font font)
        {
            RectangleF bounds = PrintableString.MeasureString(text, _graphics, new RectangleF(0f, 0f, float.MaxValue, float.MaxValue), font, _stringFormat);
            float factor = UnitsPerGraphicsUnit();
            return new SizeF(bounds.Width * factor, bounds.Height * factor);
        }

        /// <summary>
        /// Hundredths of an inch per unit of the measuring graphics.
        /// </summary>
        private float UnitsPerGraphicsUnit()
        {
            switch (_graphics.PageUnit)
            {
                case GraphicsUnit.Inch:
                    return 100f;
                case GraphicsUnit.Point:
                    return 100f / 72f;
                case GraphicsUnit.Document:
                    return 100f / 300f;
                case GraphicsUnit.Millimeter:
                    return 100f / 25.4f;
                case GraphicsUnit.Pixel:
                    return 100f / _graphics.DpiX;
                default:
                    return 1f;
            }
        }
    }
}
