/*
 * Rewrites an existing Word document's styles and settings so reports get one fixed typography.
 * The body defaults become Aptos, the Title, Heading1, Heading2, Caption and TOCHeading styles are
 * adjusted, and list, table-of-contents, footer and default table styles are appended. Apply edits
 * the style definitions and settings parts and saves both, and it expects those parts and the
 * named styles to exist already. FormatCoverSpacer sets the paragraph-mark font of one paragraph,
 * and ApplySectionGrid sets the grid line pitch of every section. SetStyleFont is the helper Apply
 * uses to replace a style's fonts, color and sizes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Ligatures = DocumentFormat.OpenXml.Office2010.Word.Ligatures;
using LigaturesValues = DocumentFormat.OpenXml.Office2010.Word.LigaturesValues;

namespace TorroTec
{
    public static class LegacyWordReportFormatting
    {
        /// <summary>
        /// Besides the explicit checks, DocDefaults with its run and paragraph defaults must exist,
        /// or the property chains below throw NullReferenceException. The five named styles must
        /// also exist, or First throws InvalidOperationException.
        /// </summary>
        public static void Apply(WordprocessingDocument wordDoc, bool matchLegacyTypography = false)
        {
            if (wordDoc == null)
            {
                throw new ArgumentNullException(nameof(wordDoc));
            }

            MainDocumentPart mainPart = wordDoc.MainDocumentPart;
            if (mainPart == null)
            {
                throw new InvalidOperationException("The Word document has no main document part.");
            }

            StyleDefinitionsPart stylesPart = mainPart.StyleDefinitionsPart;
            Styles styles = stylesPart?.Styles
                ?? throw new InvalidOperationException("The Word document has no style definitions.");

            DocumentSettingsPart settingsPart = mainPart.DocumentSettingsPart;
            Settings settings = settingsPart?.Settings
                ?? throw new InvalidOperationException("The Word document has no settings.");

            RunPropertiesBaseStyle defaultRunProperties =
                styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle;
            defaultRunProperties.RunFonts = new RunFonts
            {
                Ascii = "Aptos",
                HighAnsi = "Aptos",
                ComplexScript = "Aptos"
            };
            // Font sizes are in half-points, so "24" makes the default 12 pt.
            defaultRunProperties.FontSize = new FontSize { Val = "24" };
            defaultRunProperties.FontSizeComplexScript = new FontSizeComplexScript { Val = "24" };
            // With the flag set, kerning starts at 2 half-points (1 pt) and standard contextual
            // ligatures are added. The ligature element is appended as a raw child rather than set
            // through a typed property.
            if (matchLegacyTypography)
            {
                defaultRunProperties.Kern = new Kern { Val = 2U };
                defaultRunProperties.AppendChild(new Ligatures { Val = LigaturesValues.StandardContextual });
            }

            ParagraphPropertiesBaseStyle defaultParagraphProperties =
                styles.DocDefaults.ParagraphPropertiesDefault.ParagraphPropertiesBaseStyle;
            // Spacing is in twentieths of a point: After 160 is 8 pt. With the Auto rule, Line is
            // read in 240ths of a line, so 278 gives about 1.16 lines.
            defaultParagraphProperties.SpacingBetweenLines = new SpacingBetweenLines
            {
                After = "160",
                Line = "278",
                LineRule = LineSpacingRuleValues.Auto
            };

            // The Title style must already carry both paragraph and run properties, since they are
            // dereferenced without null checks. The same holds for the headings, Caption and
            // TOCHeading below.
            Style titleStyle = styles.Elements<Style>().First(s => s.StyleId?.Value == "Title");
            StyleParagraphProperties titleParagraphProperties = titleStyle.StyleParagraphProperties;
            titleParagraphProperties.SpacingBetweenLines = new SpacingBetweenLines
            {
                After = "80",
                Line = "240",
                LineRule = LineSpacingRuleValues.Auto
            };
            // Contextual spacing drops the space between adjacent paragraphs of the same style.
            titleStyle.StyleParagraphProperties.ContextualSpacing = new ContextualSpacing();
            // "56" half-points is 28 pt. A null color makes SetStyleFont strip any color the style
            // had.
            SetStyleFont(titleStyle.StyleRunProperties, "Aptos Display", "56", null);
            // Character spacing -10 twentieths condenses the title by 0.5 pt. Kern 28 means
            // kerning applies from 14 pt up.
            titleStyle.StyleRunProperties.Spacing = new Spacing { Val = -10 };
            titleStyle.StyleRunProperties.Kern = new Kern { Val = 28U };

            Style heading1 = styles.Elements<Style>().First(s => s.StyleId?.Value == "Heading1");
            StyleParagraphProperties heading1Properties = heading1.StyleParagraphProperties;
            // Before 360 is 18 pt and After 80 is 4 pt. Line spacing is not set here, so it falls
            // back to the document defaults.
            heading1Properties.SpacingBetweenLines = new SpacingBetweenLines
            {
                Before = "360",
                After = "80"
            };
            // "40" half-points is 20 pt. The hex color replaces whatever color the style had.
            SetStyleFont(heading1.StyleRunProperties, "Aptos Display", "40", "0F4761");

            Style heading2 = styles.Elements<Style>().First(s => s.StyleId?.Value == "Heading2");
            StyleParagraphProperties heading2Properties = heading2.StyleParagraphProperties;
            heading2Properties.SpacingBetweenLines = new SpacingBetweenLines
            {
                Before = "160",
                After = "80"
            };
            // "32" half-points gives Heading2 a 16 pt size in the same color as Heading1.
            SetStyleFont(heading2.StyleRunProperties, "Aptos Display", "32", "0F4761");

            Style captionStyle = styles.Elements<Style>().First(s => s.StyleId?.Value == "Caption");
            // Only these two run properties are set on Caption. Its other formatting is left as it
            // was.
            captionStyle.StyleRunProperties.ItalicComplexScript = new ItalicComplexScript();
            captionStyle.StyleRunProperties.Color = new Color { Val = "0E2841" };

            Style tocHeadingStyle = styles.Elements<Style>().First(s => s.StyleId?.Value == "TOCHeading");
            StyleParagraphProperties tocHeadingParagraphProperties = tocHeadingStyle.StyleParagraphProperties;
            tocHeadingParagraphProperties.SpacingBetweenLines = new SpacingBetweenLines
            {
                Before = "240",
                After = "0"
            };
            // Assigning a new StyleRunProperties discards every run property TOCHeading had and
            // leaves only the 16 pt size.
            tocHeadingStyle.StyleRunProperties = new StyleRunProperties(
                new FontSize { Val = "32" },
                new FontSizeComplexScript { Val = "32" });

            // The appended styles are added without looking for existing styles with the same id.
            // ListParagraph indents by 720 twips (0.5 inch).
            styles.AppendChild(new Style(
                new StyleName { Val = "List Paragraph" },
                new BasedOn { Val = "Normal" },
                new PrimaryStyle(),
                new StyleParagraphProperties(
                    new Indentation { Left = "720" },
                    new ContextualSpacing()))
            {
                Type = StyleValues.Paragraph,
                StyleId = "ListParagraph"
            });

            // TOC1 and TOC2 use 5 pt after-spacing, and the next paragraph after an entry reverts
            // to Normal.
            styles.AppendChild(new Style(
                new StyleName { Val = "toc 1" },
                new BasedOn { Val = "Normal" },
                new NextParagraphStyle { Val = "Normal" },
                new StyleParagraphProperties(
                    new SpacingBetweenLines { After = "100" }))
            {
                Type = StyleValues.Paragraph,
                StyleId = "TOC1"
            });
            // TOC2 is indented 240 twips, one sixth of an inch, below TOC1.
            styles.AppendChild(new Style(
                new StyleName { Val = "toc 2" },
                new BasedOn { Val = "Normal" },
                new NextParagraphStyle { Val = "Normal" },
                new StyleParagraphProperties(
                    new SpacingBetweenLines { After = "100" },
                    new Indentation { Left = "240" }))
            {
                Type = StyleValues.Paragraph,
                StyleId = "TOC2"
            });
            // The footer style has no after-space and single line spacing, so footer lines sit
            // tight.
            styles.AppendChild(new Style(
                new StyleName { Val = "footer" },
                new BasedOn { Val = "Normal" },
                new StyleParagraphProperties(
                    new SpacingBetweenLines
                    {
                        After = "0",
                        Line = "240",
                        LineRule = LineSpacingRuleValues.Auto
                    }))
            {
                Type = StyleValues.Paragraph,
                StyleId = "Footer"
            });
            // The default table style zeroes the top and bottom cell margins and uses 108 twips
            // (5.4 pt) on the left and right.
            styles.AppendChild(new Style(
                new StyleName { Val = "Normal Table" },
                new StyleTableProperties(
                    new TableIndentation { Width = 0, Type = TableWidthUnitValues.Dxa },
                    new TableCellMarginDefault(
                        new TopMargin { Width = "0", Type = TableWidthUnitValues.Dxa },
                        new TableCellLeftMargin
                        {
                            Width = 108,
                            Type = TableWidthValues.Dxa
                        },
                        new BottomMargin { Width = "0", Type = TableWidthUnitValues.Dxa },
                        new TableCellRightMargin
                        {
                            Width = 108,
                            Type = TableWidthValues.Dxa
                        })))
            {
                // Default = true makes this the table style used by tables that name none.
                Type = StyleValues.Table,
                StyleId = "TableNormal",
                Default = true
            });
            // The styles must be saved before the settings part is edited and saved separately.
            styles.Save();

            // The true argument makes AddChild throw if the element cannot be placed within the
            // settings schema order.
            settings.AddChild(new Compatibility(
                new CompatibilitySetting
                {
                    Name = CompatSettingNameValues.CompatibilityMode,
                    Uri = "http://schemas.microsoft.com/office/word",
                    Val = "15"
                }),
                true);
            settings.Save();
        }

        /// <summary>
        /// fontSize is in points and is doubled into half-points. For example, 10.5 gives "21".
        /// Math.Round rounds midpoints to even, so 10.25 gives 20.5, which becomes "20".
        /// </summary>
        public static void FormatCoverSpacer(
            Paragraph paragraph,
            string fontName,
            float fontSize)
        {
            // A null paragraph is reported with the same ArgumentException as a paragraph without
            // properties.
            if (paragraph?.ParagraphProperties == null)
            {
                throw new ArgumentException("The cover spacer must have paragraph properties.", nameof(paragraph));
            }

            string legacyHalfPointSize = ((int)Math.Round(fontSize * 2))
                .ToString();
            // The new mark properties replace any existing ones and set only the ASCII and
            // high-ANSI fonts, not the complex-script font.
            paragraph.ParagraphProperties.ParagraphMarkRunProperties = new ParagraphMarkRunProperties(
                new RunFonts
                {
                    Ascii = fontName,
                    HighAnsi = fontName
                },
                new FontSize { Val = legacyHalfPointSize });
        }

        /// <summary>
        /// The grid is applied to every section in the body, including sections nested in paragraph
        /// properties, not only the final one.
        /// </summary>
        public static void ApplySectionGrid(WordprocessingDocument wordDoc)
        {
            if (wordDoc == null)
            {
                throw new ArgumentNullException(nameof(wordDoc));
            }

            Body body = wordDoc.MainDocumentPart?.Document?.Body
                ?? throw new InvalidOperationException("The Word document has no body.");
            // ToList materializes the sections first, so adding grid elements does not change the
            // sequence being walked.
            List<SectionProperties> sectionProperties = body.Descendants<SectionProperties>().ToList();
            if (sectionProperties.Count == 0)
            {
                throw new InvalidOperationException("The Word document has no section properties.");
            }

            foreach (SectionProperties section in sectionProperties)
            {
                DocGrid docGrid = section.GetFirstChild<DocGrid>();
                if (docGrid == null)
                {
                    docGrid = new DocGrid();
                    // AddChild places the new grid at its schema-valid position among the
                    // section's children.
                    section.AddChild(docGrid);
                }

                // Line pitch is in twentieths of a point, so 360 is an 18 pt grid line.
                docGrid.LinePitch = 360;
            }
        }

        /// <summary>
        /// Replaces the ASCII, high-ANSI and complex-script fonts together, and gives both size
        /// elements the same half-point value.
        /// </summary>
        private static void SetStyleFont(
            StyleRunProperties properties,
            string fontName,
            string halfPointSize,
            string color)
        {
            properties.RunFonts = new RunFonts
            {
                Ascii = fontName,
                HighAnsi = fontName,
                ComplexScript = fontName
            };
            // Existing colors are always removed first. A null color therefore leaves the style
            // with no color of its own, so it inherits one.
            properties.RemoveAllChildren<Color>();
            if (color != null)
            {
                properties.Color = new Color { Val = color };
            }

            properties.FontSize = new FontSize { Val = halfPointSize };
            properties.FontSizeComplexScript = new FontSizeComplexScript { Val = halfPointSize };
        }
    }
}
