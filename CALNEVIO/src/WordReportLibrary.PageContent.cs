/*
 * Builds report content in a Word document through the Open XML SDK: lists, a pie chart drawn to
 * an image file and then inserted, a title page, a table of contents field, a setting that asks
 * Word to refresh fields, and a page-number footer. Each method appends to the document body
 * through shared helpers of the class such as AddParagraph, AddImage, AddSection and AppendToBody.
 * AddTableOfContents inserts an empty TOC field, and UpdateTableOfContents then marks the document
 * so Word fills it when it opens. AddPageNumbers links its footer to a section chosen by number,
 * so the section breaks should exist before it is called.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml.Packaging;
using System.IO;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        /// <summary>
        /// Each item becomes its own paragraph, and that paragraph is linked to the numbering
        /// definition returned by EnsureListNumbering, so all items share one list; a leading tab
        /// puts an item at level 1 instead of level 0.
        /// </summary>
        protected static void AddList(WordprocessingDocument wordDoc, string[] listItems, bool bulletedList = true)
        {

            // Returning early here means no numbering definition is created for an empty list.
            if (listItems.Length == 0)
            {
                return;
            }

            var listNumberingId = EnsureListNumbering(wordDoc, bulletedList);
            string styleIdForList;

            // ListParagraph is used only when the document already defines that style, so the
            // paragraphs never reference a missing style.
            if (wordDoc.MainDocumentPart.StyleDefinitionsPart.Styles.Elements<Style>().Any(x => (x.StyleId == "ListParagraph")))
            {
                styleIdForList = "ListParagraph";
            }
            else
            {
                styleIdForList = "Normal";
            }

            for (int i = 0; i <= listItems.Length - 1; i++)
            {
                string itemText = listItems[i];
                // A null entry still produces a bulleted or numbered paragraph, just with no text.
                if (itemText == null)
                {
                    itemText = string.Empty;
                }

                int indentLevel = 0;

                // Check for numbered indent which is marked with tab character
                if (itemText.StartsWith("\t"))
                {
                    indentLevel = 1;
                    // Only one tab is stripped: "\t\tItem" gives level 1 with the text "\tItem".
                    itemText = itemText.Substring("\t".Length);
                }

                var itemParagraph = AddParagraph(wordDoc, itemText, styleIdForList);

                var paragraphProperties = itemParagraph.GetFirstChild<ParagraphProperties>();

                // Paragraph properties are prepended because the Open XML schema requires pPr to
                // be the first child of a paragraph.
                if (paragraphProperties == null)
                {
                    paragraphProperties = new ParagraphProperties();
                    itemParagraph.PrependChild(paragraphProperties);
                }

                // Assigning the property replaces any numbering the paragraph already had.
                paragraphProperties.NumberingProperties = new NumberingProperties(
                    new NumberingLevelReference() { Val = indentLevel },
                    new NumberingId() { Val = listNumberingId });
            }
        }

        /// <summary>
        /// Reads a comma-delimited file whose first line is a header and each later line a row,
        /// plots the largest rows as a pie, saves it as an image and inserts it with AddImage.
        /// Returns false when the input file does not exist; otherwise returns AddImage's result.
        /// Relative paths are resolved against the temporary files folder.
        /// </summary>
        protected static bool AddPieChart(WordprocessingDocument wordDoc, string inputDataFile, string outputChartFileName, string chartTitle,
            int chartHeight, int chartWidth, int descriptionColumnIndex, int valueColumnIndex, string caption = "", bool newParagraph = true, 
            bool convertValuesToPercentages = true, bool valuesAreOrganismNames = false, int valuesBeforeSummary = 5, bool reversePair = false)
        {
            // Holds the header fields; its length also sizes the summary row built further down.
            string[] item = { };

            if (!Path.IsPathRooted(inputDataFile))
            {
                // The relative name is concatenated directly onto the folder string, with no
                // separator added.
                inputDataFile = Globals.TemporaryFilesPath + inputDataFile;
            }

            if (!Path.IsPathRooted(outputChartFileName))
            {
                outputChartFileName = Globals.TemporaryFilesPath + outputChartFileName;
            }

            if (File.Exists(outputChartFileName))
            {
                // Deleting first means a missing input file leaves no chart image from an earlier
                // run.
                File.Delete(outputChartFileName);
            }

            if (File.Exists(inputDataFile))
            {
                using (System.Windows.Forms.DataVisualization.Charting.Chart chart1 = new System.Windows.Forms.DataVisualization.Charting.Chart())
                {
                    chart1.Height = chartHeight;
                    chart1.Width = chartWidth;
                    chart1.ChartAreas.Add("DefaultArea");
                    chart1.Legends.Add("DefaultLegend");
                    chart1.Legends["DefaultLegend"].Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Bottom;

                    // Get list of categories and values from data file
                    List<string[]> data = new List<string[]>();
                    string seriesName;
                    using (StreamReader reader = new StreamReader(inputDataFile))
                    {
                        int itemIndex = 0;
                        // The header text in the description column becomes the series name, which
                        // is also the legend entry.
                        TorroTec.Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref itemIndex, ref item, 0, false);
                        seriesName = item[descriptionColumnIndex];

                        // Create series
                        // NOTE:  Series names are used to distinguish different sets of data and they are displayed as curve legend.
                        chart1.Series.Add(seriesName);
                        chart1.Series[seriesName].ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Pie;
                        chart1.Series[seriesName].IsValueShownAsLabel = true;

                        // Every remaining line is a data row; values are parsed with decimal.Parse
                        // later, so a non-numeric value throws a FormatException.
                        while (!(reader.EndOfStream))
                        {
                            string[] fields = { };
                            int fieldIndex = 0;
                            TorroTec.Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref fieldIndex, ref fields, 0, false);
                            data.Add(fields);
                        }
                    }

                    // Set chart title
                    chart1.Titles.Add(string.Format("{0} (n={1:#,##0})", chartTitle, data.Sum(r => decimal.Parse(r[valueColumnIndex]))));
                    // The title added just above shows the sum of every data row, including rows
                    // that are not plotted.
                    chart1.Titles[0].Font = new System.Drawing.Font(chart1.Titles[0].Font.FontFamily, DefaultGraphTitleFontSize, System.Drawing.FontStyle.Bold);

                    // Set the starting angle of the first pie slice to 270 degrees
                    chart1.Series[0]["PieStartAngle"] = "270";

                    // Organize data and bind it to chart
                    var sortedData = data.OrderByDescending(r => decimal.Parse(r[valueColumnIndex]));

                    // sortedData is a deferred query, so Take and Skip each sort again. With a
                    // limit of 5 and values 40,30,10,8,5,3,2,0, the plotted rows are 40,30,10,8,5;
                    // the leftovers 3 and 2 are grouped, and the 0 row is dropped.
                    var plottedValues = sortedData.Take(valuesBeforeSummary).ToList();
                    var categoriesToSummarize = sortedData.Skip(valuesBeforeSummary).Where(cat => decimal.Parse(cat[valueColumnIndex]) > decimal.Zero);

                    // A single leftover row is plotted under its own name rather than as a
                    // one-item "all others" slice.
                    if (categoriesToSummarize.Count() == 1)
                    {
                        plottedValues.Add(categoriesToSummarize.First());
                    }
                    else if (categoriesToSummarize.Count() > 1)
                    {
                        var totalSummarized = categoriesToSummarize.Sum(r => decimal.Parse(r[valueColumnIndex]));
                        // The summary row copies the header's width; the columns other than
                        // description and value stay null.
                        var summaryFormattedCategory = new string[item.Length];
                        summaryFormattedCategory[descriptionColumnIndex] = TorroTec.TorroTec_Resources.Resources.AllOthers;
                        summaryFormattedCategory[valueColumnIndex] = totalSummarized.ToString();
                        plottedValues.Add(summaryFormattedCategory);
                    }

                    var categoryText = plottedValues.Select(r =>
                    {
                        string categoryString = r[descriptionColumnIndex];
                        if (valuesAreOrganismNames)
                        {
                            categoryString = TorroTec.Misc.FormatOrganismName(categoryString);
                        }
                        // Empty labels, including those that are empty after organism-name
                        // formatting, are shown as the resource text for blank in brackets.
                        if (string.IsNullOrWhiteSpace(categoryString))
                        {
                            categoryString = string.Format("({0})", TorroTec.TorroTec_Resources.Resources.Blank);
                        }
                        return categoryString;
                    }).ToArray();

                    decimal totalOfValues = 0;
                    // Percentages are computed against the plotted values only, and the "all
                    // others" slice is counted in that total.
                    if (convertValuesToPercentages)
                    {
                        totalOfValues = plottedValues.Sum(r => decimal.Parse(r[valueColumnIndex]));
                    }

                    var categoryValue = plottedValues.Select(r =>
                    {
                        var currentValue = decimal.Parse(r[valueColumnIndex]);
                        if (convertValuesToPercentages)
                        {
                            // The result is rounded to one decimal: values 1 and 2 give 33.3 and
                            // 66.7. A zero total yields zero slices instead of a division by zero.
                            return totalOfValues == decimal.Zero ? decimal.Zero : Math.Round(currentValue * 100 / totalOfValues, 1);
                        }
                        else
                        {
                            return currentValue;
                        }

                    }).ToArray();

                    chart1.Series[seriesName].Points.DataBindXY(categoryText, categoryValue);

                    // Save chart as an image
                    var imageFormat = AnalysisOutput.GetChartImageFormat(Path.GetExtension(outputChartFileName).Replace(".", string.Empty).ToUpperInvariant());
                    // The image format comes from the file extension, so "chart.png" is looked up
                    // as "PNG".
                    chart1.SaveImage(outputChartFileName, imageFormat);
                }

                // Insertion happens after the chart is disposed, once the image file has been
                // written.
                return AddImage(wordDoc, outputChartFileName, JustificationValues.Center, caption, newParagraph,
                    reversePair);
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Adds an optional left-aligned logo, the title in the Title style, a blank line, the
        /// country and laboratory names in colour 666699, an empty spacer paragraph and the current
        /// date in LongDateFormat.
        /// </summary>
        protected static void AddTitlePage(int sectionNumber, string reportTitle, string logoFileName, WordprocessingDocument wordDoc,
            bool matchLegacyCoverSpacing = false)
        {
            EnsureDocumentParts(wordDoc);

            if (!string.IsNullOrWhiteSpace(logoFileName))
            {
                AddImage(wordDoc, logoFileName, JustificationValues.Left, string.Empty, true, false);
            }

            AddParagraph(wordDoc, reportTitle, "Title");
            AddParagraph(wordDoc, string.Empty);
            AddParagraph(wordDoc, Globals.Laboratory.CountryName, "Normal", true, null, 16, "666699");
            AddParagraph(wordDoc, Globals.Laboratory.LaboratoryName, "Normal", true, null, 16, "666699");
            var datePara = AddParagraph(wordDoc, string.Empty, "Normal", true, null, 16, "auto");
            // FontSize is measured in half-points, so 32 gives the empty paragraph mark a 16-point
            // height, which sets the spacer's line height.
            if (matchLegacyCoverSpacing)
            {
                datePara.ParagraphProperties.ParagraphMarkRunProperties = new ParagraphMarkRunProperties(new FontSize()
                {
                    Val = "32"
                });
            }

            // DateTime.Now gives the local date at the moment the report is built.
            AddParagraph(wordDoc, DateTime.Now.ToString(LongDateFormat), "Normal", true, null, 16, "666699");
        }

        protected static void AddTableOfContents(int sectionNumber, WordprocessingDocument wordDoc, bool matchLegacyHeadingLevels = false,
            bool attachSectionBreakToPreviousParagraph = false)
        {
            AddSection(wordDoc, null, attachSectionBreakToPreviousParagraph);

            // Table of contents heading
            AddParagraph(wordDoc, TorroTec.TorroTec_Resources.Resources.TableOfContents, "TOCHeading", false);

            // TOC field is a standard component in the word file format specification

            // Add table of contents control (which is an SDT Block) to the document
            var toc = new SdtBlock(
                new SdtProperties(
                    new SdtContentDocPartObject(
                        new DocPartGallery() { Val = "Table of Contents" },
                        new DocPartUnique())),
                new SdtContentBlock(
                    new Paragraph(
                        new Run(
                            new FieldChar() { FieldCharType = FieldCharValues.Begin }),
                        new Run(
                            new FieldCode(!matchLegacyHeadingLevels ? " TOC \\o \"1-3\" \\h \\z \\u " : " TOC \\o \"1-9\" \\h ")
                            {
                                Space = SpaceProcessingModeValues.Preserve
                            }),
                        new Run(
                            new FieldChar()
                            {
                                FieldCharType = FieldCharValues.Separate
                            }),
                        new Run(
                            new FieldChar()
                            {
                                FieldCharType = FieldCharValues.End
                            }))
                ));

            // The field is appended after the heading, so it appears directly under it.
            AppendToBody(wordDoc, toc);
        }

        /// <summary>
        /// Sets updateFields in the settings part so Word refreshes fields, including the TOC, when
        /// it opens the file. Nothing changes if the settings part or its root element is missing.
        /// </summary>
        protected static void UpdateTableOfContents(WordprocessingDocument wordDoc)
        {
            EnsureDocumentParts(wordDoc);

            // Ask Word to update fields
            DocumentSettingsPart settingsPart = wordDoc.MainDocumentPart.DocumentSettingsPart;
            if (settingsPart?.Settings != null)
            {
                // The check keeps repeated calls from adding duplicate elements.
                if (!settingsPart.Settings.Elements<UpdateFieldsOnOpen>().Any())
                {
                    settingsPart.Settings.AppendChild(new UpdateFieldsOnOpen() { Val = true });
                }
                settingsPart.Settings.Save();
            }
        }

        protected static void AddPageNumbers(WordprocessingDocument wordDoc, int sectionNumber)
        {
            EnsureDocumentParts(wordDoc);

            // Add footer part
            MainDocumentPart mainPart = wordDoc.MainDocumentPart;
            Body body = mainPart.Document.Body;
            FooterPart footerPart;
            String id;

            // Each call adds a new footer part; earlier footer parts stay in the package, but the
            // chosen section no longer references them.
            footerPart = mainPart.AddNewPart<FooterPart>();
            id = mainPart.GetIdOfPart(footerPart);

            // Build footer paragraph
            var footerParagraph = new Paragraph(new ParagraphProperties(new Justification() { Val = JustificationValues.Right }), 
                new SimpleField() { Instruction = "PAGE" });

            // The Footer style is applied only when the document defines it.
            if (mainPart.StyleDefinitionsPart.Styles.Elements<Style>().Any(x => (x.StyleId == "Footer")))
            {
                footerParagraph.ParagraphProperties.ParagraphStyleId = new ParagraphStyleId() { Val = "Footer" };
            }

            // Add footer structure to footer part
            footerPart.Footer = new Footer(footerParagraph);
            footerPart.Footer.Save();

            // Get SectionProperties and replace FooterReference with new Id
            List<SectionProperties> sectionPropertiesList = new List<SectionProperties>();
            // Paragraph-level section breaks are collected in body order, and the body-level final
            // section properties come after them, so the list follows document order.
            sectionPropertiesList.AddRange(body.Elements<Paragraph>().Select(r => r.ParagraphProperties?.SectionProperties)
                .Where(r => r != null));
            sectionPropertiesList.AddRange(body.Elements<SectionProperties>());

            var sectionPropertiesListInOrder = sectionPropertiesList;

            // When no section properties exist, the footer part is created but is not linked to
            // any section.
            if (sectionPropertiesListInOrder.Count > 0)
            {
                // Update footer reference (links this section to the footer we just created)
                int sectionIndex = Math.Max(0, Math.Min(sectionNumber - 1, sectionPropertiesListInOrder.Count - 1));
                // The index is clamped: a section number of 0 selects the first section, and 5
                // with three sections selects the last.
                var sectionProperties = sectionPropertiesListInOrder[sectionIndex];
                // Every existing footer reference is removed, not just the default one. The new
                // reference is prepended because header and footer references must come first in
                // section properties.
                sectionProperties.RemoveAllChildren<FooterReference>();
                sectionProperties.PrependChild(new FooterReference() { Type = HeaderFooterValues.Default, Id = id });
                // Allow for different header/footer on first page
                sectionProperties.AddChild(new TitlePage(), true);
            }
        }
    }
}
