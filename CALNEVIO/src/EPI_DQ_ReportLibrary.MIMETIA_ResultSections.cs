/*
 * Appends sections 9 to 15 of an epidemiology Word report to an open WordprocessingDocument,
 * writing headings, paragraphs, lists, tables and images through inherited helpers. Each section
 * method calls AddSection before writing its Heading1 title. Section 9 is the only one that reads
 * data: it adds GLASS summary tables and stacked RIS charts, each block gated by its own
 * MinimumFieldsPresent check. AddStackedRIS_Graph reads one delimited file from the temporary
 * files folder and tallies counts per code. It renders them as a 100% stacked column PNG and
 * inserts that image followed by a three-column key table.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

namespace CALNEVIO
{
    partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        public partial class MIMETIA_EpidemiologyReport
        {
            /// <summary>
            /// Writes section 9. The static text and pathogen table are always written; the two
            /// data blocks below are checked independently, so both, either or neither may appear.
            /// </summary>
            protected static void GLASS_AST_Profiles(WordprocessingDocument wordDoc)
            {
                AddSection(wordDoc);
                AddParagraph(wordDoc, "9. Antimicrobial susceptibility profiles for GLASS priority pathogen-antibiotic combinations for priority specimen types with ≥ 30 results, stratified by healthcare association status (outpatient vs inpatient)", "Heading1", false);
                AddParagraph(wordDoc, "The WHO GLASS collects annual data on specific antimicrobials from eight pathogens from four specimen types.");
                AddWHO_GLASS_PathogensTable(wordDoc);

                // enough data?
                if (MinimumFieldsPresent(wordDoc, TorroTec.CommonFields.Microbiology.Organism, TorroTec.CommonFields.Hidden.SpecimenTypeNumeric))
                {
                    AddParagraph(wordDoc, "The below tables present the statistics for the number of patients with the samples, organisms, and antibiotics requested by the WHO GLASS protocol.");
                    // Runs before the two AddTableFromFile calls that read the GLASS_Tables
                    // entries.
                    GenerateGLASS_Tables();

                    AddTableFromFile(wordDoc, GLASS_Tables.GLASS_SpecimenSummary,
                        "The number of patients with the specimen types requested by WHO GLASS.",
                        true, false, true, false, false, false);
                    AddTableFromFile(wordDoc, GLASS_Tables.GLASS_SpecimenPathogenSummary,
                        "The number of patients with the specimen types and organisms requested by WHO GLASS.",
                        true, false, true, false, false, false);
                }

                // enough data?
                if (MinimumFieldsPresent(wordDoc, TorroTec.CommonFields.Microbiology.Organism, TorroTec.CommonFields.Location.WardType))
                {
                    // Six charts are requested: three organisms, each split into inpatient and
                    // outpatient. Each call pairs a source table file with its output image file.
                    // A call adds nothing when its file is missing or no code reaches 30 results,
                    // so any subset of the six may end up in the document.
                    AddStackedRIS_Graph(wordDoc, $"{TorroTec.DynamicTranslator.Organism("Escherichia coli")} - {TorroTec.TorroTec_Resources.Resources.Inpatient}",
                        AnalysisOutputFiles.Tables.RIS.Esch_coli_inpatient, Graphs.RIS.Esch_coli_inpatient);
                    AddStackedRIS_Graph(wordDoc, $"{TorroTec.DynamicTranslator.Organism("Escherichia coli")} - {TorroTec.TorroTec_Resources.Resources.Outpatient}",
                        AnalysisOutputFiles.Tables.RIS.Esch_coli_outpatient, Graphs.RIS.Esch_coli_outpatient);

                    AddStackedRIS_Graph(wordDoc, $"{TorroTec.DynamicTranslator.Organism("Staphylococcus aureus")} - {TorroTec.TorroTec_Resources.Resources.Inpatient}",
                        AnalysisOutputFiles.Tables.RIS.Staph_aureus_inpatient, Graphs.RIS.Staph_aureus_inpatient);
                    AddStackedRIS_Graph(wordDoc, $"{TorroTec.DynamicTranslator.Organism("Staphylococcus aureus")} - {TorroTec.TorroTec_Resources.Resources.Outpatient}",
                        AnalysisOutputFiles.Tables.RIS.Staph_aureus_outpatient, Graphs.RIS.Staph_aureus_outpatient);

                    AddStackedRIS_Graph(wordDoc, $"{TorroTec.DynamicTranslator.Organism("Klebsiella pneumoniae")} - {TorroTec.TorroTec_Resources.Resources.Inpatient}",
                        AnalysisOutputFiles.Tables.RIS.Kleb_pneumo_inpatient, Graphs.RIS.Kleb_pneumo_inpatient);
                    AddStackedRIS_Graph(wordDoc, $"{TorroTec.DynamicTranslator.Organism("Klebsiella pneumoniae")} - {TorroTec.TorroTec_Resources.Resources.Outpatient}",
                        AnalysisOutputFiles.Tables.RIS.Kleb_pneumo_outpatient, Graphs.RIS.Kleb_pneumo_outpatient);
                }
            }

            /// <summary>
            /// Writes section 10 as a heading plus three bracketed text paragraphs; nothing is read
            /// from the data.
            /// </summary>
            protected static void GLASS_Susceptibility(WordprocessingDocument wordDoc)
            {
                AddSection(wordDoc);
                AddParagraph(wordDoc, "10. Comparison of antimicrobial susceptibility profiles of GLASS pathogens, distinguishing healthcare association status", "Heading1", false);
                AddParagraph(wordDoc, "[Antibiogram for blood specimens and GLASS pathogens.]");
                AddParagraph(wordDoc, "[Antibiogram for urine specimens and GLASS pathogens.]");
                AddParagraph(wordDoc, "[Table defining antibiotic codes]");
            }

            protected static void ChangesInPercentSusceptibilityOverTime(WordprocessingDocument wordDoc)
            {
                AddSection(wordDoc);
                AddParagraph(wordDoc, "11. Analysis of changes in percent antimicrobial susceptibility over time (when multiple years of data available)", "Heading1", false);
                AddParagraph(wordDoc, "[Chart with caption: Quarterly trend of Methicillin-resistant Staphylococcus aureus]");
            }

            protected static void BSI_EventsByHealthAssociationStatus(WordprocessingDocument wordDoc)
            {
                AddSection(wordDoc);
                AddParagraph(wordDoc, "12. Analysis of significant bloodstream infection events by healthcare association status (inpatient, non-inpatient, ICU associated or not), organism, susceptibility profiles", "Heading1", false);
                AddParagraph(wordDoc, "[Table for organism vs health association status]");
            }

            /// <summary>
            /// Writes section 13 as fixed text only. The urine and non-urine halves each end with
            /// the same bracketed key paragraph.
            /// </summary>
            protected static void AntibiogramUrineNonUrine(WordprocessingDocument wordDoc)
            {
                AddSection(wordDoc);
                AddParagraph(wordDoc, "13. Summary of antimicrobial resistance (cumulative hospital antibiogram), stratified into urine and non-urine isolates", "Heading1", false);
                AddParagraph(wordDoc, "[Table with caption: Urinary isolate antibiogram (adult and children)]");
                AddParagraph(wordDoc, "Notes and key:");
                AddParagraph(wordDoc, "Note that many urinary isolates were collected by specimen collection techniques that may be contaminated by skin flora around the groin. Without linking inflammatory changes in the urine (white cell count) we cannot be sure they are all causing urinary tract infections. Isolates from urinary catheter tips were excluded. This is not a suitable specimen for testing.");
                AddParagraph(wordDoc, "Where the result cell indicates that < 20 isolates were tested or where only a proportion of isolates were tested for an antibiotic (e.g. amikacin), the result may not be a true reflection on overall susceptibility.");
                AddParagraph(wordDoc, "[Antibiogram color and symbol key]");

                AddParagraph(wordDoc, "[Table with caption: Non-urine sample cumulative antibiogram (adults and children)]");
                AddParagraph(wordDoc, "All isolates of MRSA are expected to be susceptible to intravenous vancomycin.");
                AddParagraph(wordDoc, "[Antibiogram color and symbol key]");
            }

            protected static void Discussion(WordprocessingDocument wordDoc)
            {
                AddSection(wordDoc);
                AddParagraph(wordDoc, "14. Discussion", "Heading1", false);
                // The flat array interleaves the two headings with their tab-prefixed entries in
                // display order; the tab characters are passed to AddList unchanged.
                AddList(wordDoc, new string[] { "Limitations",
                                                "\tConvenience sampling is not representative of community AMR",
                                                "\tLow count numbers for certain pathogens/antibiotic preclude precise rate determination",
                                                "\tStock out of antibiotic discs leads to missed opportunities for testing which can affect susceptibility rate",
                                                "Recommendations",
                                                "\t[To be site-specific according to the results]" });
            }

            protected static void References(WordprocessingDocument wordDoc)
            {
                AddSection(wordDoc);
                AddParagraph(wordDoc, "15. References", "Heading1", false);
                AddParagraph(wordDoc, "Government of Papua New Guinea 2019, National Action Plan on Antimicrobial Resistance (AMR) 2019-2023, Government of Papua New Guinea, Port Moresby.");
                AddParagraph(wordDoc, "World Health Organization (WHO) 2015, Global Antimicrobial Resistance Surveillance System: manual for early implementation, WHO, Geneva.");
            }

            /// <summary>
            /// Generate a stacked RIS graph from a data file
            /// </summary>
            private static void AddStackedRIS_Graph(WordprocessingDocument wordDoc, string graphTitle, SessionFile dataFile, SessionFile outputGraphFile)
            {
                // The path is built by plain concatenation, so TemporaryFilesPath must already end
                // with a directory separator for the file to resolve inside that folder.
                string dataFilePath = $"{Globals.TemporaryFilesPath}{dataFile.FileName}";
                // A missing data file ends the method with no chart, no table and no message.
                if (!File.Exists(dataFilePath))
                    return;

                // cols maps header text to column index. stats and codeDescList are both keyed by
                // code and always gain keys together.
                Dictionary<string, int> cols = new Dictionary<string, int>();
                Dictionary<string, RIS_Stats> stats = new Dictionary<string, RIS_Stats>();
                Dictionary<string, string> codeDescList = new Dictionary<string, string>();

                using (StreamReader sr = new StreamReader(dataFilePath))
                {
                    int idx = 0;
                    // read the first line
                    string[] headerNames = { };
                    TorroTec.Misc.ParseDelimitedLine(sr.ReadLine(), ",", true, ref idx, ref headerNames, 0, false);

                    for (int i = 0; i < headerNames.Length; i++)
                    {
                        // For a repeated header the first index is kept, except for the Code
                        // header, where the last one wins. For example, headers Code, Desc, Code
                        // give cols[Code] = 2.
                        if (!cols.ContainsKey(headerNames[i]))
                            cols.Add(headerNames[i], i);
                        else if (headerNames[i] == TorroTec.TorroTec_Resources.Resources.Code)
                            // if duplications of the Code column, override with the last column (should be the CSV export)
                            cols[headerNames[i]] = i;
                    }
                    // An index of -1 means the header is absent. Every read below checks for -1
                    // before indexing the row. The R? and S? keys are the resource strings with a
                    // question mark appended, while SpecialAMR looks up a header that is exactly
                    // "?".
                    int R = -1, I = -1, S = -1, R_NT = -1, S_NT = -1, NoBreaks = -1, SpecialAMR = -1;
                    if (cols.ContainsKey(TorroTec.TorroTec_Resources.Resources.R))
                        R = cols[TorroTec.TorroTec_Resources.Resources.R];
                    if (cols.ContainsKey($"{TorroTec.TorroTec_Resources.Resources.R}?"))
                        R_NT = cols[$"{TorroTec.TorroTec_Resources.Resources.R}?"];
                    if (cols.ContainsKey(TorroTec.TorroTec_Resources.Resources.I))
                        I = cols[TorroTec.TorroTec_Resources.Resources.I];
                    if (cols.ContainsKey(TorroTec.TorroTec_Resources.Resources.S))
                        S = cols[TorroTec.TorroTec_Resources.Resources.S];
                    if (cols.ContainsKey($"{TorroTec.TorroTec_Resources.Resources.S}?"))
                        S_NT = cols[$"{TorroTec.TorroTec_Resources.Resources.S}?"];
                    if (cols.ContainsKey(TorroTec.TorroTec_Resources.Resources.NotTested))
                        NoBreaks = cols[TorroTec.TorroTec_Resources.Resources.NotTested];
                    if (cols.ContainsKey("?"))
                        SpecialAMR = cols["?"];

                    // read lines until the end of the CSV
                    while (!sr.EndOfStream)
                    {
                        string[] line = { };
                        int lineIdx = 0;
                        TorroTec.Misc.ParseDelimitedLine(sr.ReadLine(), ",", true, ref lineIdx, ref line, 0, false);

                        // Code and description come from fixed positions 3 and 4, not from the
                        // header map, so every data row must have at least five fields.
                        string code = line[3];
                        string description = line[4];

                        // Rows with an empty code are skipped. When a code repeats, only the
                        // counts from its first row are kept.
                        if (!string.IsNullOrEmpty(code) && !stats.ContainsKey(code))
                        {
                            int valueR = 0;
                            int valueI = 0;
                            int valueS = 0;
                            int valueNT = 0;
                            int valueNoBrk = 0;

                            // A count is taken only when its column exists, the cell is non-empty
                            // and it parses as an integer; otherwise it stays 0. R? counts are
                            // added to R, and S? to S. For example, R = 4 and R? = 2 give valueR =
                            // 6.
                            if (R != -1 && !string.IsNullOrEmpty(line[R]) && Int32.TryParse(line[R], out int i))
                                valueR = i;
                            if (R_NT != -1 && !string.IsNullOrEmpty(line[R_NT]) && Int32.TryParse(line[R_NT], out i))
                                valueR += i;

                            if (I != -1 && !string.IsNullOrEmpty(line[I]) && Int32.TryParse(line[I], out i))
                                valueI = i;

                            if (S != -1 && !string.IsNullOrEmpty(line[S]) && Int32.TryParse(line[S], out i))
                                valueS = i;
                            if (S_NT != -1 && !string.IsNullOrEmpty(line[S_NT]) && Int32.TryParse(line[S_NT], out i))
                                valueS += i;

                            // The NotTested column feeds the fourth RIS_Stats argument. The "?"
                            // column feeds the fifth, which is charted later as the NoBreakpoints
                            // series.
                            if (NoBreaks != -1 && !string.IsNullOrEmpty(line[NoBreaks]) && Int32.TryParse(line[NoBreaks], out i))
                                valueNT = i;

                            if (SpecialAMR != -1 && !string.IsNullOrEmpty(line[SpecialAMR]) && Int32.TryParse(line[SpecialAMR], out i))
                                valueNoBrk = i;

                            // This Add cannot hit a duplicate key, because codeDescList only gains
                            // a code in the same step as stats, behind the ContainsKey guard.
                            codeDescList.Add(code, description);
                            stats.Add(code, new RIS_Stats(valueR, valueI, valueS, valueNT, valueNoBrk));
                        }
                    }
                }

                // The chart is drawn when at least one code has a Total of 30 or more, and then
                // every code is drawn. For example, totals of 12 and 31 produce a chart with both
                // columns.
                if (!stats.Values.Any(x => x.Total >= 30))
                    return;

                // N is the Total of the entry that First() returns, not a sum across codes.
                graphTitle += $" - (N={stats.First().Value.Total})";
                string outputGraphPath = $"{Globals.TemporaryFilesPath}{outputGraphFile.FileName}";

                // The using block disposes the chart once the image has been saved.
                using (System.Windows.Forms.DataVisualization.Charting.Chart RIS_Chart = new System.Windows.Forms.DataVisualization.Charting.Chart())
                {
                    RIS_Chart.Height = 500;
                    RIS_Chart.Width = WordReportLibrary.WideGraphWidth;

                    RIS_Chart.Titles.Add(graphTitle);
                    // Replaces the title font with one of the same family at
                    // DefaultGraphTitleFontSize.
                    RIS_Chart.Titles[0].Font = new System.Drawing.Font(RIS_Chart.Titles[0].Font.FontFamily, DefaultGraphTitleFontSize);
                    RIS_Chart.Titles[0].ForeColor = System.Drawing.Color.Navy;

                    RIS_Chart.ChartAreas.Add("Default");
                    // An interval of 1 gives every code its own label on the X axis.
                    RIS_Chart.ChartAreas[0].AxisX.Interval = 1;

                    RIS_Chart.Legends.Add("Default");
                    RIS_Chart.Legends[0].Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Bottom;

                    // All five series use StackedColumn100, so at each code the values are scaled
                    // to fill one full-height column. The raw Ratio values therefore set only the
                    // relative proportions.
                    var dataYSeriesR = new System.Windows.Forms.DataVisualization.Charting.Series(TorroTec.TorroTec_Resources.Resources.Resistant)
                    {
                        ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.StackedColumn100,
                        Color = System.Drawing.Color.Red
                    };
                    var dataYSeriesI = new System.Windows.Forms.DataVisualization.Charting.Series(TorroTec.TorroTec_Resources.Resources.Intermediate)
                    {
                        ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.StackedColumn100,
                        Color = System.Drawing.Color.Yellow
                    };
                    var dataYSeriesS = new System.Windows.Forms.DataVisualization.Charting.Series(TorroTec.TorroTec_Resources.Resources.Susceptible)
                    {
                        ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.StackedColumn100,
                        Color = System.Drawing.Color.Green
                    };
                    var dataYSeriesNT = new System.Windows.Forms.DataVisualization.Charting.Series(TorroTec.TorroTec_Resources.Resources.NotTested)
                    {
                        ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.StackedColumn100,
                        Color = System.Drawing.Color.LightGray,
                    };
                    var dataYSeriesNoBreaks = new System.Windows.Forms.DataVisualization.Charting.Series(TorroTec.TorroTec_Resources.Resources.NoBreakpoints)
                    {
                        ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.StackedColumn100,
                        Color = System.Drawing.Color.RoyalBlue
                    };

                    // Every code adds one point to each of the five series with the same X key, so
                    // the series stay aligned for stacking.
                    foreach (var stat in stats)
                    {
                        dataYSeriesR.Points.AddXY(stat.Key, stat.Value.Ratio(stat.Value.R));
                        dataYSeriesI.Points.AddXY(stat.Key, stat.Value.Ratio(stat.Value.I));
                        dataYSeriesS.Points.AddXY(stat.Key, stat.Value.Ratio(stat.Value.S));
                        dataYSeriesNT.Points.AddXY(stat.Key, stat.Value.Ratio(stat.Value.NotTested));
                        dataYSeriesNoBreaks.Points.AddXY(stat.Key, stat.Value.Ratio(stat.Value.NoBreakpoints));
                    }

                    // The order of adding sets the stacking and legend order, which differs from
                    // the order the series were created in.
                    RIS_Chart.Series.Add(dataYSeriesS);
                    RIS_Chart.Series.Add(dataYSeriesI);
                    RIS_Chart.Series.Add(dataYSeriesR);
                    RIS_Chart.Series.Add(dataYSeriesNT);
                    RIS_Chart.Series.Add(dataYSeriesNoBreaks);

                    RIS_Chart.SaveImage(outputGraphPath, System.Windows.Forms.DataVisualization.Charting.ChartImageFormat.Png);
                }

                // The key table is written only if the PNG exists on disk after saving.
                if (File.Exists(outputGraphPath))
                {
                    // chart image
                    AddImage(wordDoc, outputGraphPath, JustificationValues.Center);

                    // Rows are the ceiling of count / 3. For example, 7 codes give 7 / 3 = 2, and
                    // the remainder of 1 adds a row, giving 3 rows with one filled cell in the
                    // last.
                    int tableCols = 3;
                    int rows = stats.Count / tableCols;
                    if ((stats.Count % tableCols) > 0)
                        rows++;

                    Table tbl = AddEmptyTable(wordDoc, rows, tableCols);
                    // Row and column are 1-based as passed to GetTableCell. After column 3 the
                    // column resets to 1 and the row advances, filling the table left to right.
                    int r = 1, c = 1;
                    foreach (string key in stats.Keys)
                    {
                        // Each cell reads "code = description", using the description from the
                        // first row seen for that code.
                        string cellText = $"{key} = {codeDescList[key]}";
                        SetCellText(GetTableCell(tbl, r, c), cellText, false, 7);

                        if (c == tableCols)
                        {
                            c = 1;
                            r++;
                        }
                        else
                            c++;
                    }
                }
            }
        }
    }
}
