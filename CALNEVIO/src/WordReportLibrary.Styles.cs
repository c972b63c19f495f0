/*
 * Builds the style definitions for a generated Word document as an Open XML element tree. It
 * starts with document-wide defaults for font, size and spacing, then appends paragraph styles for
 * Normal, Title, three heading levels, Caption and TOC Heading in that order, and returns the
 * whole tree. The styles inherit from one another through BasedOn values that must match other
 * styles' StyleId strings, so renaming an ID means updating every BasedOn that points at it. Sizes
 * are in half-points and spacing in twentieths of a point, as Open XML requires.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using DocumentFormat.OpenXml.Office2010.Excel;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        // Create default Word styles required for headings
        private static DocumentFormat.OpenXml.Wordprocessing.Styles CreateDefaultStyles()
        {
            // Document defaults sit beneath every style, so any property a style leaves unset
            // falls back to these. Font sizes are in half-points, so "22" is 11 pt. Spacing is in
            // twentieths of a point, so After = "160" is 8 pt. With the Auto rule, Line is in
            // 240ths of a line, so "259" gives about 1.08 lines.
            var styles = new DocumentFormat.OpenXml.Wordprocessing.Styles(
                new DocumentFormat.OpenXml.Wordprocessing.DocDefaults(
                    new DocumentFormat.OpenXml.Wordprocessing.RunPropertiesDefault(
                        new DocumentFormat.OpenXml.Wordprocessing.RunPropertiesBaseStyle(
                            new DocumentFormat.OpenXml.Wordprocessing.RunFonts { Ascii = "Calibri", HighAnsi = "Calibri", ComplexScript = "Calibri" },
                            new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = "22" },
                            new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = "22" }
                        )
                    ),
                    new DocumentFormat.OpenXml.Wordprocessing.ParagraphPropertiesDefault(
                        new DocumentFormat.OpenXml.Wordprocessing.ParagraphPropertiesBaseStyle(
                            new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines
                            {
                                After = "160",
                                Line = "259",
                                LineRule = DocumentFormat.OpenXml.Wordprocessing.LineSpacingRuleValues.Auto
                            }
                        )
                    )
                )
            );

            // Normal style
            var normalStyle = new DocumentFormat.OpenXml.Wordprocessing.Style(
                new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle())
            {
                // Default = true makes Normal the style used by any paragraph that names no style.
                // Normal sets no properties of its own, so its look comes entirely from the
                // document defaults above.
                Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph,
                StyleId = "Normal",
                Default = true
            };
            // Styles are appended after the DocDefaults child, which is where the styles part
            // expects them.
            styles.AppendChild(normalStyle);

            // Title style
            var titleStyle = new DocumentFormat.OpenXml.Wordprocessing.Style(
                new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "Title" },
                new DocumentFormat.OpenXml.Wordprocessing.BasedOn { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle(),
                new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines
                    {
                        After = "300",
                        Line = "240",
                        LineRule = DocumentFormat.OpenXml.Wordprocessing.LineSpacingRuleValues.Auto
                    }
                ),
                new DocumentFormat.OpenXml.Wordprocessing.StyleRunProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.RunFonts { Ascii = "Calibri Light", HighAnsi = "Calibri Light", ComplexScript = "Calibri Light" },
                    new DocumentFormat.OpenXml.Wordprocessing.Color { Val = "2F5496" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = "56" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = "56" }
                )
            )
            {
                // Title inherits from Normal but overrides the font, uses a hex RGB colour, and
                // sets size "56" (28 pt). Line = "240" under Auto is exactly single spacing, and
                // After = "300" leaves 15 pt below.
                Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph,
                StyleId = "Title"
            };
            // Paragraphs reference this style by the StyleId "Title", not by the display name in
            // StyleName.
            styles.AppendChild(titleStyle);

            // Heading 1 style
            var heading1Style = new DocumentFormat.OpenXml.Wordprocessing.Style(
                new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "heading 1" },
                new DocumentFormat.OpenXml.Wordprocessing.BasedOn { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle(),
                new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.KeepNext(),
                    new DocumentFormat.OpenXml.Wordprocessing.KeepLines(),
                    new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines { Before = "240", After = "0" },
                    new DocumentFormat.OpenXml.Wordprocessing.OutlineLevel { Val = 0 }
                ),
                new DocumentFormat.OpenXml.Wordprocessing.StyleRunProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.RunFonts { Ascii = "Calibri Light", HighAnsi = "Calibri Light", ComplexScript = "Calibri Light" },
                    new DocumentFormat.OpenXml.Wordprocessing.Color { Val = "2F5496" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = "32" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = "32" }
                )
            )
            {
                // OutlineLevel is zero-based, so 0 marks this style as outline level 1. KeepNext
                // holds the heading on the same page as the paragraph after it, and KeepLines
                // stops the heading itself from splitting across pages. Before = "240" gives 12 pt
                // above, and size "32" is 16 pt. No Line value is given, so line spacing falls
                // back to the 259 Auto default.
                Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph,
                StyleId = "Heading1"
            };
            // The StyleId "Heading1" is also the target of the TOC Heading style's BasedOn below.
            // Changing it here without changing that reference would break the inheritance.
            styles.AppendChild(heading1Style);

            // Heading 2 style
            var heading2Style = new DocumentFormat.OpenXml.Wordprocessing.Style(
                new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "heading 2" },
                new DocumentFormat.OpenXml.Wordprocessing.BasedOn { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle(),
                new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.KeepNext(),
                    new DocumentFormat.OpenXml.Wordprocessing.KeepLines(),
                    new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines { Before = "40", After = "0" },
                    new DocumentFormat.OpenXml.Wordprocessing.OutlineLevel { Val = 1 }
                ),
                new DocumentFormat.OpenXml.Wordprocessing.StyleRunProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.RunFonts { Ascii = "Calibri Light", HighAnsi = "Calibri Light", ComplexScript = "Calibri Light" },
                    new DocumentFormat.OpenXml.Wordprocessing.Color { Val = "2F5496" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = "26" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = "26" }
                )
            )
            {
                // Outline level 1 means the second level, with only 2 pt ("40") above and size
                // "26", which is 13 pt.
                Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph,
                StyleId = "Heading2"
            };
            // Appended under StyleId "Heading2", which body paragraphs must use to pick up these
            // properties.
            styles.AppendChild(heading2Style);

            // Heading 3 style
            var heading3Style = new DocumentFormat.OpenXml.Wordprocessing.Style(
                new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "heading 3" },
                new DocumentFormat.OpenXml.Wordprocessing.BasedOn { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle(),
                new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.KeepNext(),
                    new DocumentFormat.OpenXml.Wordprocessing.KeepLines(),
                    new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines { Before = "40", After = "0" },
                    new DocumentFormat.OpenXml.Wordprocessing.OutlineLevel { Val = 2 }
                ),
                new DocumentFormat.OpenXml.Wordprocessing.StyleRunProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.RunFonts { Ascii = "Calibri Light", HighAnsi = "Calibri Light", ComplexScript = "Calibri Light" },
                    new DocumentFormat.OpenXml.Wordprocessing.Color { Val = "1F3763" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = "24" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = "24" }
                )
            )
            {
                // The third outline level (Val = 2) uses a different hex RGB colour from the first
                // two heading levels and size "24", which is 12 pt.
                Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph,
                StyleId = "Heading3"
            };
            // Appended under StyleId "Heading3". No style in this method is based on it.
            styles.AppendChild(heading3Style);

            // Caption style
            var captionStyle = new DocumentFormat.OpenXml.Wordprocessing.Style(
                new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "caption" },
                new DocumentFormat.OpenXml.Wordprocessing.BasedOn { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle(),
                new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines
                    {
                        After = "200",
                        Line = "240",
                        LineRule = DocumentFormat.OpenXml.Wordprocessing.LineSpacingRuleValues.Auto
                    }
                ),
                new DocumentFormat.OpenXml.Wordprocessing.StyleRunProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.Italic(),
                    new DocumentFormat.OpenXml.Wordprocessing.Color { Val = "44546A" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = "18" },
                    new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = "18" }
                )
            )
            {
                // Caption sets no RunFonts, so it keeps the default font family while switching to
                // italic, its own hex RGB colour and size "18", which is 9 pt. After = "200" gives
                // 10 pt below, with single line spacing.
                Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph,
                StyleId = "Caption"
            };
            // Appended under StyleId "Caption".
            styles.AppendChild(captionStyle);

            // TOC Heading style
            var tocHeadingStyle = new DocumentFormat.OpenXml.Wordprocessing.Style(
                new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "TOC Heading" },
                new DocumentFormat.OpenXml.Wordprocessing.BasedOn { Val = "Heading1" },
                new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle { Val = "Normal" },
                new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(
                    new DocumentFormat.OpenXml.Wordprocessing.OutlineLevel { Val = 9 }
                )
            )
            {
                // This style inherits the look of Heading1 through its StyleId. OutlineLevel 9 is
                // the body-text level in Open XML, so it overrides Heading1's level 0 and keeps
                // this heading out of the outline it introduces. It has no PrimaryStyle element,
                // unlike the other styles here.
                Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph,
                StyleId = "TOCHeading"
            };
            // Appended last. This style depends only on the BasedOn ID string, not on Heading1
            // having been appended before it.
            styles.AppendChild(tocHeadingStyle);

            // Each call builds and returns a new element tree, so repeated calls do not share any
            // elements.
            return styles;
        }
    }
}
