/*
 * Builds, from scratch, the style definitions for the report document as one unattached Styles
 * element tree. Every report style ends up inheriting from the document defaults: Calibri at 11
 * pt, with slightly widened line spacing. Title, three heading levels and Caption are each based
 * on Normal, and the TOC heading is based on Heading1. Size values are in half-points and spacing
 * values in twentieths of a point, as the WordprocessingML schema requires. The method keeps no
 * state, so each call returns a fresh tree.
 */
using System;
using System.Linq;
using System.Security.Cryptography;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Vml;
using DocumentFormat.OpenXml.Vml.Office;
using DocumentFormat.OpenXml.Vml.Wordprocessing;
using DocumentFormat.OpenXml.Wordprocessing;
using CALNEVIO;
using Run = DocumentFormat.OpenXml.Wordprocessing.Run;

namespace CALNEVIO
{
public partial class WordReportLibrary
{
    // ── Styles ────────────────────────────────────────────────────────────────
    // Build a complete Styles part from scratch (Calibri 11pt, Title,
    // Heading1-3, Caption, TOC Heading)
    private static DocumentFormat.OpenXml.Wordprocessing.Styles CreateDefaultStyles()
    {
        // Starts empty, so no style reaches the result unless it is appended below. Any style id
        // that report paragraphs reference but that is not defined here has no definition in this
        // part.
        var styles = new DocumentFormat.OpenXml.Wordprocessing.Styles();

        // The schema puts docDefaults before any style element, so this must be the first child
        // appended. Sizes are half-points, so 22 is 11 pt. Spacing After 160 twentieths is 8 pt.
        // With the Auto rule, Line is measured in 240ths of a line, so 259 gives about 1.08 lines.
        styles.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.DocDefaults(
            new DocumentFormat.OpenXml.Wordprocessing.RunPropertiesDefault(
                new DocumentFormat.OpenXml.Wordprocessing.RunPropertiesBaseStyle(
                    new DocumentFormat.OpenXml.Wordprocessing.RunFonts
                    {
                        Ascii = "Calibri",
                        HighAnsi = "Calibri",
                        ComplexScript = "Calibri"
                    },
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
        ));

        // Normal has no properties of its own, so it takes everything from the docDefaults above.
        // Because Default is true, any paragraph without a style reference uses it. PrimaryStyle
        // writes qFormat, which lists the style in Word's quick style gallery.
        styles.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.Style(
            new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle()
        )
        { Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph, StyleId = "Normal", Default = true });

        styles.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.Style(
            new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "Title" },
            new DocumentFormat.OpenXml.Wordprocessing.BasedOn              { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle   { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle(),
            new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(
                new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines { After = "300", Line = "240", LineRule = DocumentFormat.OpenXml.Wordprocessing.LineSpacingRuleValues.Auto }
            ),
            new DocumentFormat.OpenXml.Wordprocessing.StyleRunProperties(
                new DocumentFormat.OpenXml.Wordprocessing.RunFonts { Ascii = "Calibri Light", HighAnsi = "Calibri Light", ComplexScript = "Calibri Light" },
                new DocumentFormat.OpenXml.Wordprocessing.Color { Val = "2F5496" },
                new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = "56" },
                new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = "56" }
            )
        )
        { Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph, StyleId = "Title" });

        // The display name is the lowercase built-in name "heading 1", while StyleId "Heading1" is
        // what paragraphs and the TOC heading's BasedOn refer to. KeepNext and KeepLines stop the
        // heading from being split from, or stranded without, the text that follows it.
        // OutlineLevel 0 is the top outline level, which is the level tables of contents and the
        // navigation pane read. Size 32 is 16 pt, and Before 240 is 12 pt. Line spacing is not set
        // here, so it inherits 259 Auto.
        styles.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.Style(
            new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "heading 1" },
            new DocumentFormat.OpenXml.Wordprocessing.BasedOn              { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle   { Val = "Normal" },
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
        { Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph, StyleId = "Heading1" });

        // This matches Heading1 except for a smaller space before (40, which is 2 pt), size 26 (13
        // pt) and OutlineLevel 1, which places it one level below Heading1 in the outline.
        styles.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.Style(
            new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "heading 2" },
            new DocumentFormat.OpenXml.Wordprocessing.BasedOn              { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle   { Val = "Normal" },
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
        { Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph, StyleId = "Heading2" });

        // Same layout as Heading2, but with OutlineLevel 2, size 24 (12 pt) and a different color
        // value. Colors are six-digit RGB hex strings with no leading '#'.
        styles.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.Style(
            new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "heading 3" },
            new DocumentFormat.OpenXml.Wordprocessing.BasedOn              { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle   { Val = "Normal" },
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
        { Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph, StyleId = "Heading3" });

        styles.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.Style(
            new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "caption" },
            new DocumentFormat.OpenXml.Wordprocessing.BasedOn              { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle   { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.PrimaryStyle(),
            new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(
                new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines { After = "200", Line = "240", LineRule = DocumentFormat.OpenXml.Wordprocessing.LineSpacingRuleValues.Auto }
            ),
            new DocumentFormat.OpenXml.Wordprocessing.StyleRunProperties(
                new DocumentFormat.OpenXml.Wordprocessing.Italic(), new DocumentFormat.OpenXml.Wordprocessing.Color { Val = "44546A" },
                new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = "18" },
                new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = "18" }
            )
        )
        { Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph, StyleId = "Caption" });

        // BasedOn points at the StyleId Heading1, which is defined above, so this style inherits
        // that heading's font, color, size and keep settings. OutlineLevel 9 means body text in
        // WordprocessingML, so the contents heading is not itself collected into the outline.
        // Unlike the other styles, this one has no PrimaryStyle, so it is not marked for the quick
        // style gallery.
        styles.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.Style(
            new DocumentFormat.OpenXml.Wordprocessing.StyleName { Val = "TOC Heading" },
            new DocumentFormat.OpenXml.Wordprocessing.BasedOn              { Val = "Heading1" },
            new DocumentFormat.OpenXml.Wordprocessing.NextParagraphStyle   { Val = "Normal" },
            new DocumentFormat.OpenXml.Wordprocessing.StyleParagraphProperties(new DocumentFormat.OpenXml.Wordprocessing.OutlineLevel { Val = 9 })
        )
        { Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Paragraph, StyleId = "TOCHeading" });

        // The tree is returned unattached. Styles with duplicate ids are never created, because
        // each id above is appended exactly once.
        return styles;
    }
}
}
