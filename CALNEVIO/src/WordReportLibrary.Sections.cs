/*
 * Builds a Word document's body section by section with the Open XML SDK. The body's final
 * SectionProperties child describes the current, last section, so new content is inserted before
 * it. AddSection closes the current section by moving that definition into a paragraph's
 * properties, then appends a fresh definition. AppendToBody, AddParagraph and AddCaption add
 * content ahead of the trailing definition. GetLastParagraphInCurrentSection lets AddParagraph
 * extend an existing paragraph only when that paragraph does not end an earlier section.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using System;
using System.Linq;

namespace CALNEVIO
{

    public partial class WordReportLibrary
    {

        #region Utility Functions


        /// <summary>
        /// Page dimensions are in twips: 12240 by 15840 is 8.5 by 11 inches, and the two are
        /// swapped for landscape. Any value other than Landscape yields portrait. Margins are one
        /// inch (1440) and header and footer distances half an inch (720).
        /// </summary>
        private static SectionProperties CreateSectionProperties(PageOrientationValues orientation)
        {
            PageSize pageSize;
            if (orientation == PageOrientationValues.Landscape)
            {
                pageSize = new PageSize
                {
                    Width = 15840,
                    Height = 12240,
                    Orient = PageOrientationValues.Landscape
                };
            }
            else // Portrait
            {
                pageSize = new PageSize
                {
                    Width = 12240,
                    Height = 15840,
                    Orient = PageOrientationValues.Portrait
                };
            }

            PageMargin pageMargin = new PageMargin
            {
                Top = 1440,
                Right = 1440,
                Bottom = 1440,
                Left = 1440U,
                Header = 720U,
                Footer = 720U,
                Gutter = 0
            };
            return new SectionProperties(pageSize, pageMargin);
        }

        /// <summary>
        /// The definition it removes keeps its own orientation and margins and ends the closed
        /// section. The new definition, placed as the last body child, becomes the current section
        /// and is returned so callers can adjust it.
        /// </summary>
        protected static SectionProperties AddSection(WordprocessingDocument wordDoc,
            PageOrientationValues? orientation = null,
            bool attachToPreviousParagraph = false)
        {
            EnsureDocumentParts(wordDoc);
            Body body = wordDoc.MainDocumentPart.Document.Body;
            // Only direct body children are searched, because the body-level definition is the one
            // that governs the last section.
            SectionProperties currentDefinition = body.Elements<SectionProperties>().LastOrDefault();
            if (currentDefinition != null)
                currentDefinition.Remove();
            else
                currentDefinition = CreateSectionProperties(PageOrientationValues.Portrait);

            // Reusing the final content paragraph avoids an extra empty paragraph. A paragraph
            // that already ends a section cannot take a second definition, so an empty paragraph
            // is appended instead.
            if (attachToPreviousParagraph)
            {
                Paragraph lastParagraph = body.ChildElements.LastOrDefault() as Paragraph;
                if (lastParagraph != null && lastParagraph.ParagraphProperties?.GetFirstChild<SectionProperties>() == null)
                {
                    ParagraphProperties props = lastParagraph.ParagraphProperties;
                    if (props == null)
                    {
                        props = new ParagraphProperties();
                        lastParagraph.PrependChild(props);
                    }
                    // throwOnError makes AddChild throw rather than silently drop the definition
                    // if it cannot be placed in the paragraph properties.
                    props.AddChild(currentDefinition, throwOnError: true);
                }
                else
                {
                     Paragraph p = new Paragraph(new ParagraphProperties(currentDefinition));
                     body.AppendChild(p);
                }
            }
            else
            {
                Paragraph p = new Paragraph(new ParagraphProperties(currentDefinition));
                body.AppendChild(p);
            }
            
            // A null orientation means portrait, and every new section starts with the default
            // margins.
            SectionProperties sectionProps = CreateSectionProperties(orientation ?? PageOrientationValues.Portrait);
            body.AppendChild(sectionProps);
            return sectionProps;
        }

        /// <summary>
        /// Inserting before the trailing definition keeps it as the body's final child, where
        /// WordprocessingML expects the last section's properties. With no definition present, the
        /// element goes at the end.
        /// </summary>
        protected static void AppendToBody(WordprocessingDocument wordDoc, OpenXmlElement element)
        {
            EnsureDocumentParts(wordDoc);
            Body body = wordDoc.MainDocumentPart.Document.Body;
            SectionProperties currentDefinition = body.Elements<SectionProperties>().LastOrDefault();

            if (currentDefinition != null)
                body.InsertBefore(element, currentDefinition);
            else
                body.AppendChild(element);
        }

        /// <summary>
        /// Returns null when the body is empty, when it ends with a non-paragraph such as a table,
        /// or when the last paragraph closes a previous section. This keeps text from joining an
        /// earlier section.
        /// </summary>
        protected static Paragraph GetLastParagraphInCurrentSection(WordprocessingDocument wordDoc)
        {
            EnsureDocumentParts(wordDoc);
            var lastSectionalElement = wordDoc.MainDocumentPart.Document.Body.ChildElements
                .LastOrDefault(e => !(e is SectionProperties));

            var lastPara = lastSectionalElement as Paragraph;
            return lastPara?.ParagraphProperties?.GetFirstChild<SectionProperties>() == null ? lastPara : null;
        }

        // Handle TAB characters within text
        private static void AppendTextWithTabsToRun(Run run, string text)
        {
            if (string.IsNullOrEmpty(text)) return;

            // For "a\t\tb", the parts are "a", "" and "b", giving Text a, Tab, Tab, Text b. Empty
            // parts write no Text, but their tabs are still emitted. Preserve keeps leading and
            // trailing spaces.
            string[] parts = text.Split(new[] { '\t' });
            for (int i = 0; i < parts.Length; i++)
            {
                if (i > 0) run.AppendChild(new TabChar()); // Add TAB character
                if (parts[i].Length > 0)
                    run.AppendChild(new Text(parts[i]) { Space = SpaceProcessingModeValues.Preserve });
            }
        }

        /// <summary>
        /// When a paragraph is reused, its justification is always overwritten, defaulting to Left.
        /// Its style is overwritten only when paragraphStyle is non-empty. The new run is appended
        /// after any existing runs.
        /// </summary>
        protected static Paragraph AddParagraph(WordprocessingDocument wordDoc, string text, string paragraphStyle = "Normal", bool createNewParagraph = true, JustificationValues? alignment = null, float fontSize = -1f, string fontColor = "auto")
        {
            EnsureDocumentParts(wordDoc);
            Paragraph paragraph = null;
            if (!createNewParagraph) paragraph = GetLastParagraphInCurrentSection(wordDoc);

            if (paragraph == null)
            {
                paragraph = new Paragraph();
                AppendToBody(wordDoc, paragraph);
            }

            ParagraphProperties paragraphProperties = paragraph.GetFirstChild<ParagraphProperties>();
            if (paragraphProperties == null)
            {
                paragraphProperties = new ParagraphProperties();
                paragraph.PrependChild(paragraphProperties);
            }

            if (!string.IsNullOrEmpty(paragraphStyle))
                paragraphProperties.ParagraphStyleId = new ParagraphStyleId { Val = paragraphStyle };

            paragraphProperties.Justification = new Justification { Val = alignment ?? JustificationValues.Left };

            // Keep-with-next and keep-lines stop a level 1 or 2 heading from being left alone at
            // the bottom of a page.
            if (paragraphStyle == "Heading1" || paragraphStyle == "Heading2")
            {
                paragraphProperties.KeepNext = new KeepNext();
                paragraphProperties.KeepLines = new KeepLines();
            }

            Run run = new Run();
            RunProperties runProperties = new RunProperties();
            bool hasRunStyleChanges = false;

            if (fontSize > 0)
            {
                // Sizes are stored in half-points, so 10.5 becomes 21. The default of -1 skips
                // this and leaves the style's size in place.
                string sizeVal = ((int)Math.Round(fontSize * 2)).ToString();
                runProperties.FontSize = new FontSize { Val = sizeVal };
                runProperties.FontSizeComplexScript = new FontSizeComplexScript { Val = sizeVal };
                hasRunStyleChanges = true;
            }

            // Empty or "auto" leaves the colour to the style; any other value is written
            // unchanged.
            if (!string.IsNullOrEmpty(fontColor) && fontColor != "auto")
            {
                runProperties.Color = new Color { Val = fontColor };
                hasRunStyleChanges = true;
            }

            // RunProperties is added only when something was set, and before any text, so it is
            // the run's first child.
            if (hasRunStyleChanges)
                run.AppendChild(runProperties);

            if (!string.IsNullOrEmpty(text))
                AppendTextWithTabsToRun(run, text);

            paragraph.AppendChild(run);
            return paragraph;
        }

        protected static Paragraph AddCaption(WordprocessingDocument wordDoc, string label, string captionText, JustificationValues? alignment = null, float spaceAfterPoints = 12f)
        {
            EnsureDocumentParts(wordDoc);
            JustificationValues paraAlignment = alignment ?? JustificationValues.Center;
            // Points become twips by multiplying by 20, so the default 12 gives "240".
            int spaceAfterTwips = (int)Math.Round(spaceAfterPoints * 20);
            string spaceAfterStr = spaceAfterTwips.ToString();

            Body body = wordDoc.MainDocumentPart.Document.Body;
            OpenXmlElement lastElementInBody = body.ChildElements.LastOrDefault(e => !(e is SectionProperties));

            Paragraph lastParaInBody = lastElementInBody as Paragraph;
            // A paragraph holding a drawing gets KeepNext so the image and its caption stay on one
            // page.
            if (lastParaInBody != null && lastParaInBody.Descendants<Drawing>().Any())
            {
                if (lastParaInBody.ParagraphProperties == null)
                {
                    lastParaInBody.PrependChild(new ParagraphProperties());
                }
                lastParaInBody.ParagraphProperties.KeepNext = new KeepNext();
            }
            else if (lastElementInBody is Table lastTable)
            {
                var lastRow = lastTable.Elements<TableRow>().LastOrDefault();
                if (lastRow != null)
                {
                    // Only last-row paragraphs that already carry KeepLines get KeepNext; other
                    // rows and paragraphs are left unchanged.
                    foreach (Paragraph p in lastRow.Descendants<Paragraph>())
                    {
                        if (p.ParagraphProperties?.KeepLines != null)
                        {
                            p.ParagraphProperties.KeepNext = new KeepNext();
                        }
                    }
                }
            }

            Paragraph captionParagraph = new Paragraph(
                new ParagraphProperties(
                    new ParagraphStyleId { Val = "Caption" },
                    new SpacingBetweenLines { After = spaceAfterStr },
                    new Justification { Val = paraAlignment }
                )
            );

            string instruction = $"SEQ {label} \\* ARABIC";
            // Counts existing simple fields with the same SEQ instruction to give the cached
            // number. For example, two earlier "Figure" captions make this one 3. Word can
            // recompute the field when fields are updated.
            var existingFields = body.Descendants<SimpleField>().Count(sf => sf.Instruction.InnerText.Contains(instruction));
            int currentSequenceNumber = existingFields + 1;

            captionParagraph.AppendChild(new Run(new Text($"{label} ") { Space = SpaceProcessingModeValues.Preserve }));
            captionParagraph.AppendChild(new SimpleField(new Run(new Text(currentSequenceNumber.ToString(System.Globalization.CultureInfo.InvariantCulture))))
            {
                Instruction = instruction
            });

            // The text is prefixed with ": " unless it already starts with a colon, so "Results"
            // becomes ": Results" after the number.
            string fullCaptionText = captionText.StartsWith(":") ? captionText : ": " + captionText;
            captionParagraph.AppendChild(new Run(new Text(fullCaptionText) { Space = SpaceProcessingModeValues.Preserve }));

            AppendToBody(wordDoc, captionParagraph);
            return captionParagraph;
        }
        #endregion
    }
}
