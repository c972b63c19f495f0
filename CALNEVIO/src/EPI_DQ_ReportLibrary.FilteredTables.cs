/*
 * Turns the analysis tables in the temporary files folder into the smaller comma-delimited tables
 * the report reads, each written back to the same folder under a filtered file name. Every
 * generator follows one path: check that its input exists, parse the header line and then every
 * data line into string arrays, choose or compute columns, and write a new header plus rows. None
 * of the methods share state with each other; each one reads only its own input files, so they can
 * run in any order once the analysis has produced them. Most skip their output file entirely when
 * there is nothing to write, so an absent output means the table has no content. The cluster alert
 * step also deletes graph images in the same folder, so that only the graphs matching the rows it
 * keeps are left.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        /// <summary>
        /// Copies the important-species alert table, keeping only a fixed set of columns. When the
        /// input file is missing, nothing is written and no output file is produced.
        /// </summary>
        private static void GenerateImportantSpeciesFile(bool multiLabReport)
        {
            var inputFile = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateAlertSummary.ImportantSpecies.FileName;
            if (File.Exists(inputFile) == true)
            {
                string[] headerFields = Array.Empty<string>();
                var rows = new List<string[]>();

                using (var reader = new StreamReader(inputFile))
                {
                    int length = 0;
                    // The first line is taken as the header; its field count also sets how many
                    // per-laboratory columns are copied in a multi-laboratory report.
                    Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref length, ref headerFields);
                    // Every remaining line becomes one row, in file order. Rows are not checked
                    // against the header length, so every selected index must exist in each row.
                    while (!reader.EndOfStream == true)
                    {
                        string[] fields = Array.Empty<string>();
                        int lineLength = 0;
                        Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref lineLength, ref fields);
                        rows.Add(fields);
                    }
                }

                var headerList = new List<string>();
                // Columns 2, 4 and 5 are always copied, in that order, ahead of any laboratory
                // columns.
                var fieldIndexList = new List<int>(3) { 2, 4, 5 };
                if (multiLabReport == true)
                {
                    // Adds every column from index 6 up to, but not including, the last eight. For
                    // example, a 20-column header adds indices 6 through 11. A header of 14
                    // columns or fewer adds none.
                    for (int index = 6, loopTo = headerFields.Count() - 8 - 1; index <= loopTo; index++)
                        fieldIndexList.Add(index);
                }

                // The header list and every data row use the same index list, so each output
                // column stays lined up with its title.
                foreach (int fieldIndex in fieldIndexList)
                    headerList.Add(headerFields[fieldIndex]);

                using (var writer = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.ImportantSpecies.FileName))
                {
                    writer.WriteLine(String_Ext.ToLine(headerList, ','.ToString(), false, "\"\""));

                    var writeFields = new List<string>();

                    // One output line per input row, with the selected fields written in the order
                    // of the index list.
                    for (int index = 0, loopTo = rows.Count - 1; index <= loopTo; index++)
                    {
                        foreach (int fieldIndex in fieldIndexList)
                            writeFields.Add((rows[index])[fieldIndex]);

                        writer.WriteLine(String_Ext.ToLine(writeFields, ','.ToString(), false, "\"\""));
                        // The buffer is reused for every row, so it must be cleared after each
                        // line is written.
                        writeFields.Clear();
                    }
                }
            }
        }

        /// <summary>
        /// Builds the Gram-positive and the Gram-negative percent-susceptible tables, each with its
        /// own legend file. Both calls pass false for the last argument.
        /// </summary>
        private static void GenerateAntibiogramFiles()
        {
            // Define files to be generated.
            GenerateAntibiogramFile(Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.PercentSusceptible.GramPositive.FileName, Globals.TemporaryFilesPath + FilteredOutputFiles.GramPositiveAntibiogram.FileName, Globals.TemporaryFilesPath + FilteredOutputFiles.GramPositiveLegend.FileName, false);
            GenerateAntibiogramFile(Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.PercentSusceptible.GramNegative.FileName, Globals.TemporaryFilesPath + FilteredOutputFiles.GramNegativeAntibiogram.FileName, Globals.TemporaryFilesPath + FilteredOutputFiles.GramNegativeLegend.FileName, false);
        }

        /// <summary>
        /// Builds the important-resistance table in the same way as the species table. The
        /// difference is that column 3 is also kept, and the first selected column is reformatted
        /// as an organism name.
        /// </summary>
        private static void GenerateImportantResistanceFile(bool multiLabReport)
        {
            var inputFile = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateAlertSummary.ImportantResistance.FileName;
            if (File.Exists(inputFile) == true)
            {
                string[] headerFields = Array.Empty<string>();
                var rows = new List<string[]>();

                using (var reader = new StreamReader(inputFile))
                {
                    int length = 0;
                    Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref length, ref headerFields);
                    while (!reader.EndOfStream == true)
                    {
                        var fields = Array.Empty<string>();
                        int lineLength = 0;
                        Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref lineLength, ref fields);
                        rows.Add(fields);
                    }
                }

                var headerList = new List<string>();
                // Columns 2 to 5 are always kept; in a multi-laboratory report, the per-laboratory
                // columns from index 6 up to the last eight are added.
                var fieldIndexList = new List<int>(4) { 2, 3, 4, 5 };
                if (multiLabReport == true)
                {
                    for (int index = 6, loopTo = headerFields.Count() - 8 - 1; index <= loopTo; index++)
                        fieldIndexList.Add(index);
                }

                foreach (int fieldIndex in fieldIndexList)
                    headerList.Add(headerFields[fieldIndex]);

                using (var writer = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.ImportantResistance.FileName))
                {
                    writer.WriteLine(String_Ext.ToLine(headerList, ','.ToString(), false, "\"\""));

                    var writeFields = new List<string>();

                    for (int index = 0, loopTo = rows.Count - 1; index <= loopTo; index++)
                    {
                        foreach (int fieldIndex in fieldIndexList)
                        {
                            // Only the first selected column, index 2, goes through organism-name
                            // formatting. Every other column is copied as read.
                            if (fieldIndex == fieldIndexList.First())
                                writeFields.Add(Misc.FormatOrganismName(rows[index][fieldIndex]));
                            else
                                writeFields.Add((rows[index])[fieldIndex]);
                        }

                        writer.WriteLine(String_Ext.ToLine(writeFields, ','.ToString(), false, "\"\""));
                        writeFields.Clear();
                    }
                }
            }
        }

        /// <summary>
        /// Maps each MDR/XDR/PDR input file name to a group number and a translated, formatted
        /// organism name. The group number is 0 for the staphylococcus and enterococcus entries and
        /// 1 for the rest. GenerateMDR_XDR_PDR_Files uses the group for ordering and the name for
        /// display.
        /// </summary>
        private static Dictionary<string, Tuple<int, string>> GenerateStandardMDR_XDR_PDR_FileMap()
        {
            var fileValueTupleMap = new Dictionary<string, Tuple<int, string>>{
                { AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.S_aureus.FileName, new Tuple<int, string>(0, Misc.FormatOrganismName(DynamicTranslator.Organism("Staphylococcus aureus ss. aureus"))) },
                { AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.E_faecalis.FileName, new Tuple<int, string>(0, Misc.FormatOrganismName(DynamicTranslator.Organism("Enterococcus faecalis"))) },
                { AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.E_faecium.FileName, new Tuple<int, string>(0, Misc.FormatOrganismName(DynamicTranslator.Organism("Enterococcus faecium"))) },
                { AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.E_coli.FileName, new Tuple<int, string>(1, Misc.FormatOrganismName(DynamicTranslator.Organism("Escherichia coli"))) },
                { AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.K_pneumoniae.FileName, new Tuple<int, string>(1, Misc.FormatOrganismName(DynamicTranslator.Organism("Klebsiella pneumoniae ss. pneumoniae"))) },
                { AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.P_aeruginosa.FileName, new Tuple<int, string>(1, Misc.FormatOrganismName(DynamicTranslator.Organism("Pseudomonas aeruginosa"))) },
                { AnalysisOutputFiles.Tables.ResistanceProfileSummary.MDR_XDR_PDR.Acinetobacter.FileName, new Tuple<int, string>(1, Misc.FormatOrganismName(DynamicTranslator.Organism("Acinetobacter sp."))) }
            };
            return fileValueTupleMap;
        }

        /// <summary>
        /// Builds one summary row per organism whose input file exists and writes them all to a
        /// single summary table. Rows are sorted first by group number and then by display name, so
        /// all group-0 organisms come before all group-1 organisms, each set in alphabetical order.
        /// </summary>
        private static void GenerateMDR_XDR_PDR_Files(Dictionary<string, Tuple<int, string>> fileToOrganismInfoMap)
        {
            var summaryContent = new List<string[]>();
            foreach (string filename in fileToOrganismInfoMap.Keys.OrderBy(k => fileToOrganismInfoMap[k].Item1).ThenBy(k => fileToOrganismInfoMap[k].Item2))
            {
                var inputFile = Globals.TemporaryFilesPath + filename;
                if (File.Exists(inputFile) == true)
                {
                    var headerFields = Array.Empty<string>();
                    var rows = new List<string[]>();

                    using (var reader = new StreamReader(inputFile))
                    {
                        int length = 0;
                        Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref length, ref headerFields, 0, false);
                        while (!reader.EndOfStream == true)
                        {
                            string[] fields = Array.Empty<string>();
                            int lineLength = 0;
                            Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref lineLength, ref fields, 0, false);
                            rows.Add(fields);
                        }
                    }

                    // The organism's isolate total is the sum of column 17 across all rows. Each
                    // value must parse as a whole number, or long.Parse throws.
                    long totalIsolated = rows.Sum(r => long.Parse(r[17]));

                    // Columns 10, 11 and 12 are summed as the MDR, possible-XDR and possible-PDR
                    // counts. Each count is then shown as a percentage of the column-17 total.
                    long isolatesMDR = rows.Sum(r => long.Parse(r[10]));
                    string formattedIsolatesMDR;
                    if (isolatesMDR > 0)
                    {
                        // Decimal division keeps the fraction exact before the P0 format rounds
                        // it. For example, 30 MDR isolates out of 200 gives 0.15, shown as the
                        // formatted count followed by "(15%)".
                        var proportionMDR = Convert.ToDecimal(isolatesMDR) / totalIsolated;
                        formattedIsolatesMDR = string.Format("{0} ({1:P0})", FormatWordTableValue(isolatesMDR.ToString(), false, true, false), proportionMDR);
                    }
                    else
                        formattedIsolatesMDR = string.Empty;

                    long isolatesPossibleXDR = rows.Sum(r => long.Parse(r[11]));
                    string formattedIsolatesPossibleXDR;
                    if (isolatesPossibleXDR > 0)
                    {
                        var proportionXDR = Convert.ToDecimal(isolatesPossibleXDR) / totalIsolated;
                        formattedIsolatesPossibleXDR = string.Format("{0} ({1:P0})", FormatWordTableValue(isolatesPossibleXDR.ToString(), false, true, false), proportionXDR);
                    }
                    else
                        formattedIsolatesPossibleXDR = string.Empty;

                    long isolatesPossiblePDR = rows.Sum(r => long.Parse(r[12]));
                    string formattedIsolatesPossiblePDR;
                    if (isolatesPossiblePDR > 0)
                    {
                        var proportionPDR = Convert.ToDecimal(isolatesPossiblePDR) / totalIsolated;
                        formattedIsolatesPossiblePDR = string.Format("{0} ({1:P0})", FormatWordTableValue(isolatesPossiblePDR.ToString(), false, true, false), proportionPDR);
                    }
                    else
                        formattedIsolatesPossiblePDR = string.Empty;

                    // The row holds the display name, the raw total, and the three formatted
                    // cells, in the same order as the summary header below.
                    summaryContent.Add(new string[] { fileToOrganismInfoMap[filename].Item2, totalIsolated.ToString(), formattedIsolatesMDR, formattedIsolatesPossibleXDR, formattedIsolatesPossiblePDR });
                }
            }

            // If none of the input files exist, no summary file is written at all.
            if (summaryContent.Any())
            {
                var summaryHeader = new List<string>(5) { Resources.Organism, Resources.NumberOfIsolates, CommonFields.ResistanceProfiles.MDR, Resources.PossibleXdr, Resources.PossiblePdr };
                var summaryHeaderText = String_Ext.ToLine(summaryHeader, ','.ToString(), false, "\"\"");

                using (var writer = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.MDR_XDR_PDR_Summary.FileName))
                {
                    writer.WriteLine(summaryHeaderText);
                    foreach (string[] summarySpecies in summaryContent)
                        writer.WriteLine(String_Ext.ToLine(summarySpecies, ','.ToString(), false, "\"\""));
                }
            }

        }

        /// <summary>
        /// For each input file that exists, writes the ten most frequent resistance profiles to the
        /// output name mapped to that input. Input files that are missing are skipped without
        /// creating an output.
        /// </summary>
        private static void GenerateTopResistanceProfileFiles(Dictionary<string, string> inputOutputMap)
        {
            foreach (string filename in inputOutputMap.Keys)
            {
                var inputFile = Globals.TemporaryFilesPath + filename;
                if (File.Exists(inputFile) == true)
                {
                    var headerFields = Array.Empty<string>();
                    var rows = new List<string[]>();

                    using (var reader = new StreamReader(inputFile))
                    {
                        int length = 0;
                        Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref length, ref headerFields, 0, false);
                        while (!reader.EndOfStream == true)
                        {
                            var fields = Array.Empty<string>();
                            int lineLength = 0;
                            Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref lineLength, ref fields, 0, false);
                            rows.Add(fields);
                        }
                    }

                    // Keeps the profile column (4) and columns 17 to 19. The titles are taken
                    // straight from the input header.
                    var writeHeaderFields = new List<string>(4) { headerFields[4], headerFields[17], headerFields[18], headerFields[19] };

                    // Rows are ranked by the number in column 17, highest first, and at most ten
                    // are kept. A file with fewer rows keeps all of them.
                    var readRows = rows.OrderByDescending(r => long.Parse(r[17])).Take(10);
                    using (var writer = new StreamWriter(Globals.TemporaryFilesPath + inputOutputMap[filename]))
                    {
                        writer.WriteLine(String_Ext.ToLine(writeHeaderFields, ','.ToString(), false, "\"\""));

                        var writeFields = new List<string>();
                        foreach (var r in readRows)
                        {
                            string s = r[4];
                            // A blank profile is shown as the localized word for susceptible in
                            // parentheses, so that no table cell is empty.
                            if (string.IsNullOrWhiteSpace(s))
                                s = $"({Resources.Susceptible})";

                            writeFields.Add(s);
                            writeFields.Add(r[17]);
                            writeFields.Add(r[18]);
                            writeFields.Add(r[19]);
                            writer.WriteLine(String_Ext.ToLine(writeFields, ','.ToString(), false, "\"\""));
                            writeFields.Clear();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Finds organisms whose quarterly isolate counts trend up or down and writes them to
        /// separate increasing and decreasing tables. Quarter counts start at column 15 and run to
        /// the second-to-last column. Columns with almost no isolates are trimmed, and organisms
        /// averaging fewer than three isolates per quarter are dropped before a linear regression
        /// is fitted.
        /// </summary>
        private static void GenerateOrganismTrendFiles()
        {
            var inputFile = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.IsolateListingSummary.OrganismByQuarter.FileName;
            if (File.Exists(inputFile) == true)
            {
                // 1. Read the input file, put each data row into a List<string> object in a List<List<string>> object. 
                string[] headerFields = Array.Empty<string>();
                // Rows are kept as lists rather than arrays so that columns and whole rows can be
                // removed in place later.
                var dataRows = new List<List<string>>();
                using (var reader = new StreamReader(inputFile))
                {
                    int length = 0;
                    Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref length, ref headerFields, 0, false);
                    while (!reader.EndOfStream == true)
                    {
                        string[] fields = Array.Empty<string>();
                        int lineLength = 0;
                        Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref lineLength, ref fields, 0, false);
                        dataRows.Add(fields.ToList());
                    }
                }

                // 3. Build the output header row from the organism column, the quarter columns and the slope.
                var outputHeaderFields = new List<string>(1) { Resources.Organism } ;
                // Quarter titles run from column 15 to the second-to-last header column; the last
                // column is never treated as a quarter. For a 21-column header, that gives
                // quarters 15 through 19.
                for (int column = 15, loopTo =  headerFields.Length - 2; column <= loopTo; column++)
                    outputHeaderFields.Add(headerFields[column]);
                outputHeaderFields.Add(Resources.Slope);

                // 4. Sum the counts so we can calculate the total number per quarter.
                var columnIndicesToRemove = new List<int>();

                // Holds one running total per quarter. The header has one organism title, the
                // quarter titles and one slope title, so Count − 2 entries are created; for five
                // quarters the header has seven entries and this gives five totals.
                var quarterlyCounts = new List<long>();
                for (int i = 0, loopTo = outputHeaderFields.Count - 3; i <= loopTo; i++)
                    quarterlyCounts.Add(0L);

                for (int index = 0, loopTo = dataRows.Count - 1; index <= loopTo; index++)
                {
                    var dataFields = dataRows[index];
                    var dependentValues = new List<double>();
                    var independentValues = new List<double>();
                    for (int column = 15, loopTo1 = dataFields.Count - 2; column <= loopTo1; column++)
                    {
                        // The x values are 1, 2, 3 and so on for successive quarters, so the slope
                        // is measured in isolates per quarter. In this first pass they are built
                        // but only the counts are used.
                        independentValues.Add(column + 1 - 15);
                        // An empty cell counts as zero isolates. Any other value must parse as an
                        // int, or int.Parse throws.
                        if (string.IsNullOrEmpty(dataFields[column]))
                            dependentValues.Add(0);
                        else
                            dependentValues.Add(int.Parse(dataFields[column]));
                    }

                    for (int index2 = 0, loopTo2 = dependentValues.Count - 1; index2 <= loopTo2; index2++)
                        quarterlyCounts[index2] += Convert.ToInt64(dependentValues[index2]);
                }

                // 5. Quarterly counts will be listed in the report so we need to find those quarters with no isolate counts and remove them.
                // The linear regression requires there not be then.
                List<int> removeColumnOffsets = WordReportLibrary.TrimColumns(quarterlyCounts, 0.5);

                foreach (int offset in removeColumnOffsets)
                {
                    // An offset is converted to a header position by adding 1, because the header
                    // starts with the organism title.
                    int index = 1 + offset;
                    outputHeaderFields.RemoveAt(index);
                }

                for (int index = 0, loopTo = dataRows.Count - 1; index <= loopTo; index++)
                {
                    foreach (int offset in removeColumnOffsets)
                    {
                        // The same offset is converted to a data-row position by adding 15,
                        // because that is where the quarter columns start.
                        int columnIndex = offset + 15;
                        dataRows[index].RemoveAt(columnIndex);
                    }
                }

                // 6. Remove all species that average less than 3 isolates per quarter.  We are not reporting trends for those species and so we don't need to
                // include them. They remain in the data for the overall report and the graphs.
                for (int index = 0, loopTo = dataRows.Count - 1; index <= loopTo; index++)
                {
                    // The quarter values are rebuilt from the trimmed rows, so the average covers
                    // only the quarters that remain.
                    var dataFields = dataRows[index];
                    var dependentValues = new List<double>();
                    var independentValues = new List<double>();
                    for (int column = 15, loopTo1 = dataFields.Count - 2; column <= loopTo1; column++)
                    {
                        independentValues.Add(column + 1 - 15);
                        if (string.IsNullOrEmpty(dataFields[column]))
                            dependentValues.Add(0);
                        else
                            dependentValues.Add(int.Parse(dataFields[column]));
                    }

                    double averageIsolateCounts = Convert.ToDouble(dependentValues.Sum()) / dependentValues.Count;
                    // For example, counts 2, 3, 4 and 5 average 3.5 and are kept, while 1, 2, 3
                    // and 4 average 2.5 and the row is marked for removal. Although the list is
                    // named for columns, it holds row indices.
                    if (averageIsolateCounts < 3)
                        columnIndicesToRemove.Add(index);
                }

                // 7.  We need to walk the index list in reverse order else the indices would become incorrect.
                columnIndicesToRemove.Reverse();

                foreach (var columnIndex in columnIndicesToRemove)
                    dataRows.RemoveAt(columnIndex);

                // 8.  Finally build the two tables by individually processing each species and add the species to the appropriate table.
                var increaseTrendRows = new List<List<string>>();
                var decreaseTrendRows = new List<List<string>>();
                for (int outerIndex = 0, loop = dataRows.Count - 1; outerIndex <= loop; outerIndex++)
                {
                    var dataFields = dataRows[outerIndex];
                    // Column 4 supplies the organism name written as the first cell of a trend
                    // row.
                    string species = dataFields[4];

                    var dependentValues = new List<double>();
                    var independentValues = new List<double>();
                    for (int column = 15, loopTo = dataFields.Count - 2; column <= loopTo; column++)
                    {
                        independentValues.Add(column + 1 - 15);
                        if (string.IsNullOrEmpty(dataFields[column]))
                            dependentValues.Add(0);
                        else
                            dependentValues.Add(int.Parse(dataFields[column]));
                    }

                    // A row with no quarter columns left is skipped, so no regression is run on
                    // empty input.
                    if (dependentValues.Count > 0)
                    {
                        TorroTec.Statistics.LinearRegressionStatistics regressionStats = Statistics.LinearRegression(independentValues.ToArray(), dependentValues.ToArray());

                        // Only rows that the regression flags as trending up or down are reported.
                        // A flat or non-significant organism appears in neither table.
                        if (regressionStats.TrendingUp == true || regressionStats.TrendingDown == true)
                        {
                            // A trend row is the organism, each remaining quarter count, and the
                            // slope with one decimal place. This matches the order of the header
                            // built earlier.
                            var outputValues = new List<string>() { species };
                            outputValues.AddRange(from x in dependentValues
                                          select x.ToString());
                            outputValues.Add(regressionStats.Slope.ToString("0.0"));

                            // A row flagged as trending down goes to the decreasing table even if
                            // it is also flagged as trending up.
                            if (regressionStats.TrendingDown == true)
                                decreaseTrendRows.Add(outputValues);
                            else
                                increaseTrendRows.Add(outputValues);
                        }
                    }
                }

                // Both trend tables share one header, because their rows have the same columns.
                string headerText = String_Ext.ToLine(outputHeaderFields, ','.ToString(), false, "\"\"");

                // Each table file is written only when it has at least one row, so a missing file
                // means there was no trend in that direction.
                if (increaseTrendRows.Count > 0)
                {
                    using (var writer = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.OrganismTrendsIncreasing.FileName))
                    {
                        writer.WriteLine(headerText);
                        foreach (var increasingTrend in increaseTrendRows)
                            writer.WriteLine(String_Ext.ToLine(increasingTrend, ','.ToString(), false, "\"\""));
                    }
                }

                if (decreaseTrendRows.Count > 0)
                {
                    using (var writer = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.OrganismTrendsDecreasing.FileName))
                    {
                        writer.WriteLine(headerText);
                        foreach (var decreasingTrend in decreaseTrendRows)
                            writer.WriteLine(String_Ext.ToLine(decreasingTrend, ','.ToString(), false, "\"\""));
                    }
                }
            }
        }

        /// <summary>
        /// Filters a cluster alert table by p-value and keeps only the graphs for the alerts that
        /// remain. It returns the threshold it used as text, or the localized not-applicable text
        /// when there is no input file or no alert passes any threshold. In the not-applicable
        /// case, every graph matching the image pattern is deleted and no output table is written.
        /// </summary>
        private static string ProcessClusterAlertsTableAndGraphs(TableAndGraphInfo tableAndGraphInfo)
        {
            // The output table contains only these input columns, in this order: 8 is the alert
            // variable used in graph names, and 18 is the p-value.
            int[] columnIndicesToKeep = new int[] { 8, 10, 11, 18, 23, 28 };
            // The thresholds are tried from smallest to largest, so the strictest one that still
            // keeps an alert is chosen.
            double[] pValueHurdles = new double[] { 0.05, 0.1, 0.2 };

            // The list of graphs is taken before anything is deleted. It includes every file in
            // the temporary folder that matches the image pattern.
            var existingGraphFileNames = Directory.GetFiles(Globals.TemporaryFilesPath, tableAndGraphInfo.ImagePattern, SearchOption.TopDirectoryOnly);

            var inputFile = Globals.TemporaryFilesPath + tableAndGraphInfo.InputFile.FileName;
            if (File.Exists(inputFile) == true)
            {
                // Read input lab report file.
                var headerFields = Array.Empty<string>();
                var dataRows = new List<string[]>();
                using (var reader = new StreamReader(inputFile))
                {
                    int length = 0;
                    Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref length, ref headerFields);
                    while (!reader.EndOfStream == true)
                    {
                        string[] fields = Array.Empty<string>();
                        int lineLength = 0;
                        Misc.ParseDelimitedLine(reader.ReadLine(), ','.ToString(), true, ref lineLength, ref fields);
                        dataRows.Add(fields);
                    }
                }

                // Find the smallest threshold of 0.05, 0.10, or 0.20 that the lowest p-value does not exceed.  
                double pValueThreshold = 1;
                // The value 1 means no threshold was found. It stays 1 when there are no rows or
                // when even the lowest p-value is above 0.2.
                if (dataRows.Count > 0)
                {
                    // For example, if the lowest p-value is 0.07, 0.05 is too small and 0.1 is the
                    // first threshold it does not exceed. Every row with a p-value up to 0.1 is
                    // then kept.
                    double lowestPValue = dataRows.Min(r => double.Parse(r[18]));
                    if (pValueHurdles.Any(t => lowestPValue <= t) == true)
                        pValueThreshold = pValueHurdles.First(t => lowestPValue <= t);
                }

                // Generate an output file with that name/suffix and delete image files for the ones that do not have p-values less or equal to the threshold found above.
                var keptGraphFileNames = new List<string>();
                if (pValueThreshold != 1)
                {
                    // The pattern must contain an asterisk, because Substring throws when given
                    // the −1 that IndexOf returns for a missing one.
                    int patternIndex = tableAndGraphInfo.ImagePattern.IndexOf("*");
                    var removeDataRows = new List<int>();
                    for (int index = 0, loopTo = dataRows.Count - 1; index <= loopTo; index++)
                    {
                        double pValue = double.Parse(dataRows[index][18]);
                        string organism = dataRows[index][8].Replace(":", "-");
                        // A graph's expected path is the folder, then the pattern text before the
                        // asterisk, then the column-8 value with colons replaced by hyphens, then
                        // ".png". For Except to keep a graph, this path must match the string
                        // returned by Directory.GetFiles exactly.
                        string graphFileName = $"{Globals.TemporaryFilesPath}{tableAndGraphInfo.ImagePattern.Substring(0, patternIndex)}{organism}.png";

                        // Rows above the threshold are marked for removal. Rows at or below it
                        // keep their graph.
                        if (pValue > pValueThreshold)
                            removeDataRows.Add(index);
                        else
                            keptGraphFileNames.Add(graphFileName);
                    }

                    // Deletes every graph that matched the pattern but whose name was not built
                    // from a kept row.
                    foreach (var graphFile in existingGraphFileNames.Except(keptGraphFileNames))
                        File.Delete(graphFile);

                    // Rows are removed from the highest index down, so that removing one row does
                    // not shift the ones still to be removed.
                    removeDataRows.Reverse();
                    foreach (var index in removeDataRows)
                        dataRows.RemoveAt(index);

                    var writeFields = new List<string>();
                    foreach (var columnIndex in columnIndicesToKeep)
                        writeFields.Add(headerFields[columnIndex]);

                    using (var writer = new StreamWriter(Globals.TemporaryFilesPath + tableAndGraphInfo.OutputFile.FileName))
                    {
                        writer.WriteLine(String_Ext.ToLine(writeFields, ','.ToString(), false, "\"\""));
                        for (int index = 0, loopTo1 = dataRows.Count - 1; index <= loopTo1; index++)
                        {
                            var writeFieldsActive = new List<string>();
                            foreach (var columnIndex in columnIndicesToKeep)
                            {
                                string s = dataRows[index][columnIndex];
                                // When the second variable is an organism code, a value of the
                                // form "prefix:code" is shown as the prefix, a spaced hyphen and
                                // the formatted organism description. A value that does not split
                                // into exactly two parts is written unchanged.
                                if (tableAndGraphInfo.SecondVariableIsOrganismCode == true && columnIndex == 8)
                                {
                                    string[] parts = s.Split(':');
                                    if (parts.Length == 2)
                                        s = $"{parts[0]} - {Misc.FormatOrganismName(Misc.LookupOrganismDescription(parts[1], Globals.s_currentOrganismsTable))}";
                                }
                                writeFieldsActive.Add(s);
                            }
                            writer.WriteLine(String_Ext.ToLine(writeFieldsActive, ','.ToString(), false, "\"\""));
                        }
                    }

                    // The chosen threshold is returned as text, for example "0.05". This return
                    // skips the clean-up below, so the kept graphs stay.
                    return pValueThreshold.ToString();
                }
            }

            // Reached only when the input is missing or no threshold applies; every graph found
            // earlier is deleted. The existence check skips any file that is no longer there.
            foreach (var existingGraph in existingGraphFileNames.Where(g => File.Exists(g) == true))
                File.Delete(existingGraph);

            return Resources.NotApplicable;
        }
    }
}
