/*
 * Builds a Word document body section by section and fills it with paragraphs and numbered
 * captions. AddSection closes the current section by moving the body's trailing SectionProperties
 * into a paragraph and then appending a fresh trailing one. AppendToBody inserts content before
 * that trailing element, so it stays the body's last child. AddParagraph and AddCaption rely on
 * this ordering to find the last real content element. Each public helper first calls
 * EnsureDocumentParts, so the main part and body exist before the body is read.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using LibCommon.Resources.LabCommon;
using LibPublicDomain;
using LibResources.Localization;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        #region Section and Caption Helpers

        /// <summary>
        /// Builds the page setup for one section. Sizes and margins are in twentieths of a point,
        /// so 1440 is one inch and 12240 by 15840 is 8.5 by 11 inches. Landscape swaps width and
        /// height and also sets Orient.
        /// </summary>
        private static SectionProperties CreateSectionProperties(PageOrientationValues orientation)
        {
            PageSize pageSize;
            if (orientation == PageOrientationValues.Landscape)
            {
                pageSize = new PageSize { Width = 15840, Height = 12240, Orient = PageOrientationValues.Landscape };
            }
            else
            {
                pageSize = new PageSize { Width = 12240, Height = 15840, Orient = PageOrientationValues.Portrait };
            }

            var pageMargin = new PageMargin
            {
                Top = 1440,
                Right = 1440,
                Bottom = 1440,
                Left = 1440,
                Header = 720,
                Footer = 720,
                Gutter = 0
            };

            return new SectionProperties(pageSize, pageMargin);
        }

        /// <summary>
        /// The body's trailing SectionProperties describe the section currently being written, and
        /// an earlier section ends at a paragraph that holds its SectionProperties. Two calls with
        /// Landscape then Portrait give three sections: the content before the first call, a
        /// landscape one, and the open portrait one.
        /// </summary>
        protected static SectionProperties AddSection(WordprocessingDocument wordDoc, PageOrientationValues? orientation = null, bool attachToPreviousParagraph = false)
        {
            EnsureDocumentParts(wordDoc);

            var body = wordDoc.MainDocumentPart.Document.Body;
            var lastSectionProperties = body.Elements<SectionProperties>().LastOrDefault();

            // The trailing element is detached before being placed inside a paragraph, because an
            // OpenXml element can have only one parent and appending an attached element throws.
            if (lastSectionProperties != null)
            {
                lastSectionProperties.Remove();
            }
            else
            {
                //if this is the very first section, it is the document's final properties so we NEED the page size
                //and in case no other document level section commands exist make it portrait
                lastSectionProperties = CreateSectionProperties(PageOrientationValues.Portrait);
            }

            bool attached = false;
            if (attachToPreviousParagraph)
            {
                // Only a plain last paragraph can take the closing properties; a table, or a
                // paragraph that already ends a section, falls through to the new empty paragraph
                // below.
                var lastParagraph = body.ChildElements.LastOrDefault() as Paragraph;
                if (lastParagraph != null && lastParagraph.ParagraphProperties?.GetFirstChild<SectionProperties>() == null)
                {
                    var newProps = lastParagraph.ParagraphProperties;
                    if (newProps == null)
                    {
                        newProps = new ParagraphProperties();
                        lastParagraph.PrependChild(newProps);
                    }
                    newProps.AddChild(lastSectionProperties);
                    attached = true;
                }
            }

            //no previous paragraph can hold the closed section --> create a new paragraph for it
            if (!attached)
            {
                var paragraphProperties = new ParagraphProperties(lastSectionProperties);
                var newParagraph = new Paragraph(paragraphProperties);
                body.AppendChild(newParagraph);
            }

            //create next section
            var newSectionProperties = CreateSectionProperties(orientation ?? PageOrientationValues.Portrait);
            body.AppendChild(newSectionProperties);

            //return reference, so that all sections in one document can be fetched in a list
            //and then for example pagenumbers can be placed on all of them
            return newSectionProperties;
        }

        /// <summary>
        /// Keeps the trailing SectionProperties last in the body by inserting in front of it, so
        /// new content always lands in the open section.
        /// </summary>
        protected static void AppendToBody(WordprocessingDocument wordDoc, OpenXmlElement element)
        {
            EnsureDocumentParts(wordDoc);
            var body = wordDoc.MainDocumentPart.Document.Body;
            var lastSectionProperties = body.Elements<SectionProperties>().LastOrDefault();
            if (lastSectionProperties != null)
            {
                body.InsertBefore(element, lastSectionProperties);
            }
            else
            {
                body.AppendChild(element);
            }
        }

        /// <summary>
        /// Returns null when the last content is a table or a paragraph that closes an earlier
        /// section, so callers start a new paragraph instead of writing into the previous section.
        /// </summary>
        protected static Paragraph GetLastParagraphInCurrentSection(WordprocessingDocument wordDoc)
        {
            EnsureDocumentParts(wordDoc);
            var body = wordDoc.MainDocumentPart.Document.Body;
            var lastElement = body.ChildElements.LastOrDefault(e => !(e is SectionProperties));
            if (lastElement is Paragraph lastParagraph && lastParagraph.ParagraphProperties?.GetFirstChild<SectionProperties>() == null)
                return lastParagraph;
            return null;
        }

        /// <summary>
        /// Word needs a TabChar element for a tab, so the text is split on tabs. "a\tb" gives Text
        /// "a", TabChar, Text "b", and "\tx" gives TabChar, Text "x"; empty pieces add no Text.
        /// Preserve keeps leading and trailing spaces.
        /// </summary>
        private static void AppendTextWithTabsToRun(Run run, string text)
        {
            if (string.IsNullOrEmpty(text)) return;
            string[] parts = text.Split('\t');
            for (int i = 0; i < parts.Length; i++)
            {
                if (i > 0) run.AppendChild(new TabChar());
                if (parts[i].Length > 0)
                {
                    run.AppendChild(new Text(parts[i]) { Space = SpaceProcessingModeValues.Preserve });
                }
            }
        }

        /// <summary>
        /// With createNewParagraph false, text is appended as a new run to the last paragraph of
        /// the current section, and a new paragraph is made only when none qualifies.
        /// </summary>
        protected static Paragraph AddParagraph(WordprocessingDocument wordDoc, string text, string paragraphStyle = "Normal", bool createNewParagraph = true, JustificationValues? alignment = null, float fontSize = -1, string fontColor = "auto")
        {
            EnsureDocumentParts(wordDoc);
            Paragraph paragraph = null;

            if (!createNewParagraph)
            {
                paragraph = GetLastParagraphInCurrentSection(wordDoc);
            }

            if (paragraph == null)
            {
                paragraph = new Paragraph();
                AppendToBody(wordDoc, paragraph);
            }

            // Explicitly set Paragraph Properties to FORCE the style application to match ReportLibrary
            ParagraphProperties pp = paragraph.GetFirstChild<ParagraphProperties>();
            if (pp == null)
            {
                pp = new ParagraphProperties();
                paragraph.PrependChild(pp);
            }
            
            // An empty or null style leaves any existing style in place, while alignment is always
            // rewritten and falls back to Left, even on a reused paragraph.
            if (!string.IsNullOrEmpty(paragraphStyle))
            {
                pp.ParagraphStyleId = new ParagraphStyleId { Val = paragraphStyle };
            }
            
            pp.Justification = new Justification { Val = alignment ?? JustificationValues.Left };
            
            // Match ReportLibrary keep properties for headings
            if (paragraphStyle == "Heading1" || paragraphStyle == "Heading2")
            {
                pp.KeepNext = new KeepNext();
                pp.KeepLines = new KeepLines();
            }

            Run run = new Run();
            RunProperties rPr = new RunProperties();
            bool hasRPr = false;
            
            // Word stores sizes in half-points: 10.5 becomes 21. The complex-script size is set
            // too so other scripts match; zero or negative leaves the style's size.
            if (fontSize > 0)
            {
                string halfPoints = ((int)Math.Round(fontSize * 2)).ToString();
                rPr.FontSize = new FontSize { Val = halfPoints };
                rPr.FontSizeComplexScript = new FontSizeComplexScript { Val = halfPoints };
                hasRPr = true;
            }

            // "auto" or an empty colour leaves the style's colour.
            if (!string.IsNullOrEmpty(fontColor) && fontColor != "auto")
            {
                rPr.Color = new Color { Val = fontColor };
                hasRPr = true;
            }

            if (hasRPr)
            {
                run.AppendChild(rPr);
            }
            
            if (!string.IsNullOrEmpty(text))
            {
                AppendTextWithTabsToRun(run, text);
            }
            // The run is appended even when text is empty, and a reused paragraph keeps all its
            // earlier runs.
            paragraph.AppendChild(run);
            return paragraph;
        }

        /// <summary>
        /// Writes a caption such as "Figure 3: Results" after the last content, and
        /// spaceAfterPoints 12 becomes 240 twentieths of a point.
        /// </summary>
        protected static Paragraph AddCaption(WordprocessingDocument wordDoc, string label, string captionText, JustificationValues? alignment = null, float spaceAfterPoints = 12)
        {
            EnsureDocumentParts(wordDoc);
            JustificationValues calculatedAlignment = alignment ?? JustificationValues.Center;
            int spaceAfter = (int)Math.Round(spaceAfterPoints * 20);
            string spaceAfterVal = spaceAfter.ToString();

            var body = wordDoc.MainDocumentPart.Document.Body;
            // The caption must stay on the page with the figure or table above it, so that element
            // gets KeepNext.
            var lastElement = body.ChildElements.LastOrDefault(e => !(e is SectionProperties));
            if (lastElement is Paragraph lastP)
            {
                if (lastP.Descendants<Drawing>().Any())
                {
                    if (lastP.ParagraphProperties == null)
                    {
                        lastP.PrependChild(new ParagraphProperties());
                    }
                    lastP.ParagraphProperties.KeepNext = new KeepNext();
                }
            }
            else if (lastElement is Table lastTable)
            {
                var lastRow = lastTable.Elements<TableRow>().LastOrDefault();
                if (lastRow != null)
                {
                    // Only paragraphs in the last row that already have KeepLines are chained to
                    // the caption.
                    foreach (Paragraph p in lastRow.Descendants<Paragraph>())
                    {
                        if (p.ParagraphProperties?.KeepLines != null)
                        {
                            p.ParagraphProperties.KeepNext = new KeepNext();
                        }
                    }
                }
            }

            Paragraph captionPara = new Paragraph(
                new ParagraphProperties(
                    new ParagraphStyleId { Val = "Caption" },
                    new SpacingBetweenLines { After = spaceAfterVal },
                    new Justification { Val = calculatedAlignment })
            );

            string instruction = String.Format("SEQ {0} \\* ARABIC", label);
            // The number counts existing fields with the same instruction, so with two "Figure"
            // captions already in the body this one shows 3; Word can recompute it when fields are
            // updated.
            int itemNumber = body.Descendants<SimpleField>().Count(f => f.Instruction?.Value == instruction) + 1;

            captionPara.AppendChild(new Run(new Text(label + " ") { Space = SpaceProcessingModeValues.Preserve }));
            captionPara.AppendChild(new SimpleField(
                new Run(new Text(itemNumber.ToString(System.Globalization.CultureInfo.InvariantCulture)))
            )
            { Instruction = instruction });
            // A leading colon is kept as given, otherwise ": " is added, so "Results" becomes ":
            // Results".
            string captionSuffix = captionText.StartsWith(":") ? captionText : ": " + captionText;
            captionPara.AppendChild(new Run(new Text(captionSuffix) { Space = SpaceProcessingModeValues.Preserve }));

            AppendToBody(wordDoc, captionPara);
            return captionPara;
        }
        #endregion
    }
}
