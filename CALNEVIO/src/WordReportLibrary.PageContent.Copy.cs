/*
 * Adds content to an open WordprocessingDocument: list paragraphs tied to one numbering
 * definition, pie chart images built from CSV files, a cover page, a table-of-contents field, and
 * a page-number footer. Each Add method appends to the end of the body, so content appears in the
 * order the methods are called. AddPieChart reads and writes files, resolving relative names
 * against Globals.TemporaryFilesPath, and places the saved image through AddImage. The
 * table-of-contents field is written empty, and UpdateTableOfContents makes Word fill it in when
 * the document is opened. AddPageNumbers attaches its footer only to sections that already exist,
 * so it must run after the sections have been added.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms.DataVisualization.Charting;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.Formatting;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        /// <summary>
        /// Each item becomes its own paragraph, and all items point at one numbering id. An empty
        /// array adds nothing, and a null item becomes an empty list paragraph.
        /// </summary>
        protected static void AddList(WordprocessingDocument wordDoc, string[] listItems, bool bulletedList)
        {
            if (listItems.Length == 0)
                // Something is wrong
                return;

            // Every item in this call references this single id, so the items form one list.
            int numberId = EnsureListNumbering(wordDoc, bulletedList);

            // Falls back to Normal when the document's styles have no ListParagraph paragraph
            // style.
            string style = wordDoc.MainDocumentPart.StyleDefinitionsPart.Styles.Elements<Style>().Any(r => r.Type == StyleValues.Paragraph && r.StyleId == "ListParagraph") ? "ListParagraph" : "Normal";

            for (int loopIndex = 0; loopIndex <= listItems.Length - 1; loopIndex += 1)
            {
                string listItem = listItems[loopIndex] ?? string.Empty;
                // Only one leading tab is removed, so "\t\tItem" becomes level 1 with the text
                // "\tItem". Deeper nesting is never produced.
                int indentLevel = 0;

                // Indenting one level is done by starting the line with a tab character
                if (listItem.StartsWith("\t"))
                {
                    indentLevel = 1;
                    listItem = listItem.Substring("\t".Length);
                }

                Paragraph paragraph = AddParagraph(wordDoc, listItem, style);
                var paragraphProperties = paragraph.GetFirstChild<ParagraphProperties>();

                // Properties must be the paragraph's first child, so new properties are prepended
                // rather than appended.
                if (paragraphProperties == null)
                {
                    paragraphProperties = new ParagraphProperties();
                    paragraph.PrependChild(paragraphProperties);
                }

                // Replaces any numbering already on the paragraph; the level is 0 or 1 and the id
                // is the list's shared id.
                paragraphProperties.NumberingProperties = new NumberingProperties(
                    new NumberingLevelReference() { Val = indentLevel },
                    new NumberingId() { Val = numberId });
            }
        }

        /// <summary>
        /// The first CSV line is the header, and every later line is one record. Records are sorted
        /// by value, and the top valuesBeforeSummary are kept as slices. Returns false when the
        /// input file is missing; otherwise it returns the result of AddImage.
        /// </summary>
        protected static bool AddPieChart(WordprocessingDocument wordDoc, string inputDataFile, string outputChartFileName, string chartTitle, int chartHeight, int chartWidth, int descriptionColumnIndex, int valueColumnIndex, string caption = "", bool newParagraph = true, bool convertValuesToPercentages = true, bool valuesAreOrganismNames = false, int valuesBeforeSummary = 5, bool reversePair = false)
        {
            using (var performanceDiagnostics = ReportPerformance.Measure("pie-chart"))
            {
                // The paths are joined by plain concatenation, so the prefix must end with a
                // directory separator to form a valid path.
                if (!Path.IsPathRooted(inputDataFile))
                    inputDataFile = Globals.TemporaryFilesPath + inputDataFile;

                if (!Path.IsPathRooted(outputChartFileName))
                    outputChartFileName = Globals.TemporaryFilesPath + outputChartFileName;

                // The old image is removed first, so a stale chart can never be inserted; a
                // missing input file still leaves it deleted.
                if (File.Exists(outputChartFileName))
                    File.Delete(outputChartFileName);

                if (File.Exists(inputDataFile))
                {
                    using (var pieChart = new Chart())
                    {
                        // Set the heights and width of the Chart control 
                        pieChart.Height = chartHeight;
                        pieChart.Width = chartWidth;

                        // Add default chart area to the chart object.
                        pieChart.ChartAreas.Add("DefaultArea");
                        pieChart.Legends.Add("DefaultLegend");
                        pieChart.Legends["DefaultLegend"].Docking = Docking.Bottom;

                        string[] commaDelimittedArray = Array.Empty<string>();
                        string currentLine;
                        string seriesName;
                        var readValues = new List<(string[] rowData, decimal value)>();

                        using (var inputData = new StreamReader(inputDataFile))
                        {
                            // Reset to 0 before each line, because ParseDelimitedLine takes the
                            // start position by reference.
                            int startPosition = 0;

                            // Read the header line
                            Misc.ParseDelimitedLine(inputData.ReadLine(), Conversions.ToString(','), true, ref startPosition, ref commaDelimittedArray);

                            // The description column gives the series name
                            seriesName = commaDelimittedArray[descriptionColumnIndex];

                            // For the pie chart, add a single series with the description column as the series name. 
                            pieChart.Series.Add(seriesName);
                            pieChart.Series[seriesName].ChartType = SeriesChartType.Pie;
                            pieChart.Series[seriesName].IsValueShownAsLabel = true;

                            while (!inputData.EndOfStream)
                            {
                                string[] commaDelimittedArray1 = Array.Empty<string>();

                                // Read data records
                                currentLine = inputData.ReadLine();

                                startPosition = 0;
                                Misc.ParseDelimitedLine(currentLine, Conversions.ToString(','), true, ref startPosition, ref commaDelimittedArray1);

                                // decimal.Parse uses the current culture, and a non-numeric value
                                // throws a FormatException.
                                readValues.Add((commaDelimittedArray1, decimal.Parse(commaDelimittedArray1[valueColumnIndex])));
                            }
                        }

                        // n is the sum over every record read, taken before the small categories
                        // are grouped.
                        pieChart.Titles.Add($"{chartTitle} (n={readValues.Sum(r => r.value):#,##0})");
                        pieChart.Titles[0].Font = new System.Drawing.Font(pieChart.Titles[0].Font.FontFamily, DefaultGraphTitleFontSize, FontStyle.Bold);

                        // Rotate pie chart 270 degrees (to the left), starting at the top of the pie to start the descending values at 9 O'Clock
                        pieChart.Series[0]["PieStartAngle"] = "270";

                        // OrderByDescending is stable, so records with equal values keep their
                        // file order.
                        var sortedList = readValues.OrderByDescending(r => r.value).ToList();

                        var categoryItems = sortedList.Take(valuesBeforeSummary).ToList();
                        // Example with valuesBeforeSummary 5 and values 50, 20, 10, 8, 5, 3, 2, 0:
                        // the first five are kept, and 3 and 2 remain because values of zero or
                        // less are dropped. Zero values inside the top five still become slices.
                        var categoryAllOthers = sortedList.Skip(valuesBeforeSummary).Where(cat => cat.value > 0).ToList();

                        // A single leftover keeps its own name instead of being relabelled "All
                        // others"; if only 3 and 0 remained above, the 3 record becomes a sixth
                        // slice.
                        if (categoryAllOthers.Count == 1)
                            // If there's only one item in the all members, then just include that item
                            categoryItems.Add(categoryAllOthers.First());
                        else if (categoryAllOthers.Count > 0)
                        {
                            // Otherwise, add a category for all remaining items, which is the sum of values of the remaining records
                            decimal allOthersCount = categoryAllOthers.Sum(r => r.value);

                            // The synthetic row matches the header's width, and only the
                            // description and value columns are filled.
                            string[] allOthersRow = new string[commaDelimittedArray.Length];
                            allOthersRow[descriptionColumnIndex] = Resources.AllOthers;
                            allOthersRow[valueColumnIndex] = allOthersCount.ToString();

                            categoryItems.Add((allOthersRow, allOthersCount));
                        }

                        // The X values are the category descriptions
                        string[] xValues = categoryItems.Select(r =>
                        {
                            // A data row with fewer columns than descriptionColumnIndex + 1 throws
                            // here.
                            string category = r.rowData[descriptionColumnIndex];

                            if (valuesAreOrganismNames)
                                category = Misc.FormatOrganismName(category);

                            // Display "(Blank)" if there's no category
                            if (string.IsNullOrWhiteSpace(category))
                                category = $"({Resources.Blank})";

                            return category;
                        }).ToArray();

                        // The summary of all values is reported as n=sum of all counts in the Title (earlier above); here, the chart just lists
                        // each category by number or percentage
                        decimal sumY = 0;

                        // The total covers only the displayed slices, so grouping does not change
                        // the percentages. If all displayed values are zero, the values are left
                        // as they are.
                        if (convertValuesToPercentages)
                            sumY = categoryItems.Sum(r => r.value);

                        decimal[] yValues = categoryItems.Select(r =>
                        {
                            decimal tmp = r.value;

                            // With slices 50, 20, 10, 8, 5 and All others 5, the total is 98, so
                            // 50 becomes Math.Round(5000/98, 1) = 51.0. Each slice is rounded
                            // separately, so the labels may not add up to exactly 100.
                            if (convertValuesToPercentages && sumY != 0)
                                tmp = Math.Round(tmp * 100 / sumY, 1);

                            return tmp;
                        }).ToArray();

                        pieChart.Series[seriesName].Points.DataBindXY(xValues, yValues);

                        // Save the chart in the format given by the file extension
                        var useChartFormat = AnalysisOutput.GetChartImageFormat(Path.GetExtension(outputChartFileName).Replace(".", string.Empty).ToUpperInvariant());
                        // The image format comes from the extension; for example "chart.png" is
                        // looked up as "PNG".
                        pieChart.SaveImage(outputChartFileName, useChartFormat);
                    }

                    // Insert the chart into the Word report as an image
                    return AddImage(wordDoc, outputChartFileName, JustificationValues.Center, caption, newParagraph, reversePair);
                }

                return false;
            }
        }

        /// <summary>
        /// Appends the cover page in this order: optional logo, title, blank line, country,
        /// laboratory, spacer line, and generation date.
        /// </summary>
        protected static void AddTitlePage(int sectionNumber, string reportTitle, string logoFileName, WordprocessingDocument wordDoc, bool matchLegacyCoverSpacing = false)
        {
            EnsureDocumentParts(wordDoc);

            if (!string.IsNullOrWhiteSpace(logoFileName))
                AddImage(wordDoc, logoFileName, JustificationValues.Left);

            AddParagraph(wordDoc, reportTitle, "Title");
            AddParagraph(wordDoc, string.Empty);
            AddParagraph(wordDoc, Globals.Laboratory.CountryName, fontSize: 16, foregroundColor: "666699");
            AddParagraph(wordDoc, Globals.Laboratory.LaboratoryName, fontSize: 16, foregroundColor: "666699");

            var lastParagraph = AddParagraph(wordDoc, string.Empty, fontSize: 16);

            if (matchLegacyCoverSpacing)
                lastParagraph.ParagraphProperties.ParagraphMarkRunProperties = new ParagraphMarkRunProperties(new FontSize() { Val = "32" });

            // Uses the local time when the report is generated, formatted with LongDateFormat.
            AddParagraph(wordDoc, DateTime.Now.ToString(LongDateFormat), fontSize: 16, foregroundColor: "666699");
        }

        protected static void AddTableOfContents(int sectionNumber, WordprocessingDocument wordDoc, bool matchLegacyHeadingLevels = false, bool attachSectionBreakToPreviousParagraph = false)
        {
            const string tableOfContentsGalleryType = "Table of Contents";
            SdtBlock sdt;

            // The table of contents starts in a new section, which AddPageNumbers can later select
            // by number.
            AddSection(wordDoc, pageOrientation: null, attachSectionBreakToPreviousParagraph: attachSectionBreakToPreviousParagraph);

            AddParagraph(wordDoc, Resources.TableOfContents, "TOCHeading", false);

            sdt = new SdtBlock(
                new SdtProperties(
                    new SdtContentDocPartObject(
                        new DocPartGallery()
                        {
                            Val = tableOfContentsGalleryType
                        },
                        new DocPartUnique()
                    )
                ),
                new SdtContentBlock(
                    new Paragraph(
                        new Run(
                            new FieldChar()
                            {
                                FieldCharType = FieldCharValues.Begin
                            }
                        ),
                        new Run(
                            new FieldCode(matchLegacyHeadingLevels ? " TOC \\o \"1-9\" \\h " : " TOC \\o \"1-3\" \\h \\z \\u ") { Space = SpaceProcessingModeValues.Preserve }
                        ),
                        new Run(
                            new FieldChar()
                            {
                                FieldCharType = FieldCharValues.Separate
                            }
                        ),
                        new Run(
                            new FieldChar()
                            {
                                FieldCharType = FieldCharValues.End
                            }
                        )
                    )
                )
            );

            AppendToBody(wordDoc, sdt);
        }

        /// <summary>
        /// Sets the document's updateFields setting, so Word refreshes every field when the
        /// document is opened, including the empty table-of-contents field. If there is no settings
        /// part, nothing is changed.
        /// </summary>
        protected static void UpdateTableOfContents(WordprocessingDocument wordDoc)
        {
            EnsureDocumentParts(wordDoc);

            var settingsPart = wordDoc.MainDocumentPart.DocumentSettingsPart;

            // Update fields on open to update TOC numbers
            if (settingsPart?.Settings != null)
            {
                // Calling this again adds no duplicate element. An existing element is left as it
                // is, even when its value is false.
                if (!settingsPart.Settings.Elements<UpdateFieldsOnOpen>().Any())
                    settingsPart.Settings.AppendChild(new UpdateFieldsOnOpen() { Val = true });

                settingsPart.Settings.Save();
            }
        }

        /// <summary>
        /// Creates a new footer part on each call, holding a right-aligned PAGE field, and makes it
        /// the default footer of one section.
        /// </summary>
        protected static void AddPageNumbers(WordprocessingDocument wordDoc, int sectionNumber)
        {
            EnsureDocumentParts(wordDoc);

            var mainPart = wordDoc.MainDocumentPart;
            var body = mainPart.Document.Body;
            var footer = mainPart.AddNewPart<FooterPart>();
            string rId = mainPart.GetIdOfPart(footer);

            Paragraph paragraph = new Paragraph(
                new ParagraphProperties(
                    new Justification() { Val = JustificationValues.Right }
                ),
                new SimpleField() { Instruction = "PAGE" });

            // Apply style if it exists
            var footerStyleExists = mainPart.StyleDefinitionsPart.Styles.Elements<Style>().Any(r => r.Type == StyleValues.Paragraph && r.StyleId == "Footer");

            if (footerStyleExists)
                paragraph.ParagraphProperties.ParagraphStyleId = new ParagraphStyleId() { Val = "Footer" };

            footer.Footer = new Footer(paragraph);
            footer.Footer.Save();

            List<SectionProperties> sections = new List<SectionProperties>();

            // Section breaks stored in paragraph properties come first, in body order, and the
            // body-level final section properties come last.
            sections.AddRange(body.Elements<Paragraph>().Select(p => p.ParagraphProperties?.SectionProperties).Where(sp => sp != null));
            sections.AddRange(body.Elements<SectionProperties>());

            // When the body has no section properties, the footer part is still created but
            // nothing references it.
            if (sections.Count > 0)
            {
                // sectionNumber counts from 1 and is clamped. With two breaks and a final section,
                // 1 selects the first break's section, 5 selects the final section, and 0 or a
                // negative number selects the first section.
                int sectionIndex = Math.Max(0, Math.Min(sectionNumber - 1, sections.Count - 1));
                SectionProperties section = sections[sectionIndex];

                // Removes every existing footer reference of any type, so this section is left
                // with only the new default footer.
                section.RemoveAllChildren<FooterReference>();
                section.PrependChild(new FooterReference()
                {
                    Type = HeaderFooterValues.Default,
                    Id = rId
                });

                // Turns on a distinct first page for the section; no first-page footer reference
                // is added here.
                section.AddChild(new TitlePage(), true);
            }
        }
    }
}
