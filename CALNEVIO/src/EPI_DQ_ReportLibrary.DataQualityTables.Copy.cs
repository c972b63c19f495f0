/*
 * Builds the data-quality and epidemiology Word reports by preparing the CSV files that their
 * tables read. DataQualityReport names its analysis output files and the filtered files it derives
 * from them, and its Tables entries pair each of those files with the column indexes passed to
 * TableInfo. Its two generators each read a comma-delimited analysis file into memory and match
 * drug codes against Globals.s_labDrugs to find each drug's test method. They then write a smaller
 * summary grouped by test method. MIMETIA_EpidemiologyReport runs two analysis passes in batch
 * mode and then writes its Word document, stopping early whenever Globals.CancelAnalysis is set.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        public partial class DataQualityReport
        {
            /// <summary>
            /// Name of the report definition file for the data quality report.
            /// </summary>
            public static readonly string ReportFileName = "2. Test practices and quality report (Word).rpt";
            /// <summary>
            /// Report sections, numbered 1 to 7 in the order they appear in the document.
            /// </summary>
            private enum SectionNumbers
            {
                TitlePage = 1,
                TOC = 2,
                ReportSummary = 3,
                DataEntryAndManagementVolume = 4,
                OrganismResults = 5,
                AntimicrobialSusceptibilityTestPractices = 6,
                QualityControlAlerts = 7
            }

            /// <summary>
            /// Session files written by the analysis runs, which the report's tables and graphs
            /// read from.
            /// </summary>
            private class AnalysisOutputFiles
            {
                public class Tables
                {
                    public class IsolateListingSummary
                    {
                        public static SessionFile FastidiousOrganisms { get; private set; } = new SessionFile("Isolate listing summary - Organism - Fastidious.txt");
                        public static SessionFile OrganismResultsInBlood { get; private set; } = new SessionFile("Isolate listing summary - Organism results in blood.txt");
                        public static SessionFile QualityControl { get; private set; } = new SessionFile("Isolate alert summary - Quality control.txt");
                    }
                    public class RIS
                    {
                        public static SessionFile Staph_aureus { get; private set; } = new SessionFile("RIS - sau.txt");
                        public static SessionFile Esch_coli { get; private set; } = new SessionFile("RIS - eco.txt");
                        public static SessionFile All { get; private set; } = new SessionFile("RIS - ALL.txt");
                    }
                }
                public class Graphs
                {
                    /// <summary>
                    /// Static initializers run once, when the type is first used, so this pattern
                    /// keeps the Globals.SessionKey value from that moment; a later change of
                    /// session key will not show up here.
                    /// </summary>
                    public static string NumberTestedPattern { get; private set; } = $"{Globals.SessionKey}_RIS - *.png";
                }
            }

            /// <summary>
            /// Files that this class derives from the analysis output; the QuantitativeTesting file
            /// is written by GenerateQuantitativeMeasurementsFile below.
            /// </summary>
            private class FilteredOutputFiles
            {
                public static SessionFile InvalidStaphDrugBugCombinations { get; private set; } = new SessionFile("InvalidStaphDrugBugCombinations.txt");
                public static SessionFile InvalidEcoliDrugBugCombinations { get; private set; } = new SessionFile("InvalidEcoliDrugBugCombinations.txt");
                public static SessionFile QuantitativeTesting { get; private set; } = new SessionFile("QuantitativeTesting.txt");
                public static SessionFile PositiveBloodCultures { get; private set; } = new SessionFile("PositiveBloodCultures.txt");
                public static SessionFile QualityControl { get; private set; } = new SessionFile("QualityControl.txt");
            }

            /// <summary>
            /// Each entry pairs a source file with column index arrays for TableInfo. Only the
            /// fastidious organisms table reads an analysis output file directly; the others read
            /// the derived files in FilteredOutputFiles.
            /// </summary>
            private class Tables
            {
                public static TableInfo FastidiousOrganisms { get; private set; } = new TableInfo(AnalysisOutputFiles.Tables.IsolateListingSummary.FastidiousOrganisms, new int[] { 4, 9, 10, 11, 13 }, new int[] { 0 });
                public static TableInfo OrganismResultsInBlood { get; private set; } = new TableInfo(FilteredOutputFiles.PositiveBloodCultures, MergeColumn: new int[] { 0, -1 }, ColumnForRowSelection: new int[] { 0, 1 });
                public static TableInfo QualityControl { get; private set; } = new TableInfo(FilteredOutputFiles.QualityControl, MergeColumn: new int[] { 0, -1 }, ColumnForRowSelection: new int[] { 0, 1 });
                public static TableInfo InvalidStaphTests { get; private set; } = new TableInfo(FilteredOutputFiles.InvalidStaphDrugBugCombinations, MergeColumn: new int[] { 0, -1 }, ColumnForRowSelection: new int[] { 0, 1 });
                public static TableInfo InvalidEcoliTests { get; private set; } = new TableInfo(FilteredOutputFiles.InvalidEcoliDrugBugCombinations, MergeColumn: new int[] { 0, -1 }, ColumnForRowSelection: new int[] { 0, 1 });
                public static TableInfo QuantitativeTesting { get; private set; } = new TableInfo(FilteredOutputFiles.QuantitativeTesting, MergeColumn: new int[] { 0, -1 }, ColumnForRowSelection: new int[] { 0 });
            }

            /// <summary>
            /// Lists the antibiotics tested without any breakpoints, one per test method, with the
            /// number tested, and writes them to outputFile as CSV. If the input file is missing,
            /// or no row qualifies, nothing is written. In that case any outputFile left from an
            /// earlier run stays as it is.
            /// </summary>
            private static void GenerateIndividualFileInvalidDrugBugCombinations(string inputFile, string outputFile)
            {
                if (File.Exists(inputFile))
                {
                    string[] headers = new string[] { };
                    List<List<string>> inputData = new List<List<string>>();
                    using (StreamReader reader = new StreamReader(inputFile))
                    {
                        int StartIndex = 0;
                        // The first line holds the column headers; StartIndex is reset before each
                        // parse so that every line is read from its start.
                        Misc.ParseDelimitedLine(reader.ReadLine(), ",", true, ref StartIndex, ref headers);
                        while (!reader.EndOfStream)
                        {
                            string[] a = new string[] { };
                            StartIndex = 0;
                            Misc.ParseDelimitedLine(reader.ReadLine(), ",", true, ref StartIndex, ref a);
                            inputData.Add(a.ToList());
                        }
                    }
                    int idx_BreakPoints = -1;
                    int idx_NumberTested = -1;
                    // Columns before index 8 are not searched. The scan stops at the first Number
                    // header, so a Breakpoints header is only found if it comes before that
                    // column.
                    for (int i = 8; i <= headers.Length - 1; i++)
                    {
                        if (headers[i] == Resources.Number)
                        {
                            idx_NumberTested = i;
                            break;
                        }
                        if (headers[i] == Resources.Breakpoints)
                        {
                            idx_BreakPoints = i;
                        }
                    }
                    SortedDictionary<Drug.TestCodes, SortedDictionary<string, long>> antibiotics = new SortedDictionary<Drug.TestCodes, SortedDictionary<string, long>>();
                    // Rows whose Breakpoints cell holds exactly this text, the localized None word
                    // in brackets, count as having no breakpoints.
                    string none = $"({Resources.None})";
                    for (int i = 0; i <= inputData.Count - 1; i++)
                    {
                        if (inputData[i][idx_BreakPoints] == none)
                        {
                            // Column 3 holds the full drug code used for the lookup, and column 4
                            // holds the agent name written to the output.
                            string code = inputData[i][3];
                            string agent = inputData[i][4];
                            Drug.TestCodes dt = (Drug.TestCodes)(-1);
                            // The search starts at index 1 and stops at the first drug whose
                            // complete code matches. The -1 sentinel marks a code with no match.
                            for (int e = 1; e <= Globals.s_labDrugs.Length - 1; e++)
                            {
                                if (Globals.s_labDrugs[e].DrugCodeComplete == code)
                                {
                                    dt = Globals.s_labDrugs[e].TestMethod;
                                    break;
                                }
                            }
                            // Rows whose drug code matches no lab drug are dropped.
                            if (dt != (Drug.TestCodes)(-1))
                            {
                                long numberTested = long.Parse(inputData[i][idx_NumberTested]);
                                if (antibiotics.ContainsKey(dt))
                                {
                                    SortedDictionary<string, long> added = antibiotics[dt];
                                    // When an agent appears on several rows for the same test
                                    // method, only the count from its first row is kept.
                                    if (!added.ContainsKey(agent))
                                    {
                                        antibiotics[dt].Add(agent, numberTested);
                                    }
                                }
                                else
                                {
                                    SortedDictionary<string, long> added = new SortedDictionary<string, long>
                                    {
                                        { agent, numberTested }
                                    };
                                    antibiotics.Add(dt, added);
                                }
                            }
                        }
                    }
                    // An output file is only created when at least one antibiotic qualified.
                    if (antibiotics.Any())
                    {
                        List<string> outputFileHeaders = new List<string> { 
                            Resources.TestMethod, 
                            Resources.Antibiotic, 
                            Resources.NumberTested // number tested
                        };
                        using (StreamWriter writer = new StreamWriter(outputFile))
                        {
                            writer.WriteLine(outputFileHeaders.ToLine(",", false, "\"\""));
                            // Rows are written grouped by test method in enum order, and by agent
                            // name within each method.
                            foreach (Drug.TestCodes testMethod in antibiotics.Keys.OrderBy(m => m))
                            {
                                string testMethodString = string.Empty;
                                // Test methods other than these three are written with an empty
                                // label.
                                switch (testMethod)
                                {
                                    case Drug.TestCodes.DD:
                                        testMethodString = Resources.DiskDiffusion;
                                        break;
                                    case Drug.TestCodes.MIC:
                                        testMethodString = Resources.MIC;
                                        break;
                                    case Drug.TestCodes.ETest:
                                        testMethodString = Resources.GradientDiffusion;
                                        break;
                                }
                                foreach (KeyValuePair<string, long> antibiotic in antibiotics[testMethod].OrderBy(a => a.Key))
                                {
                                    writer.WriteLine(new string[] { testMethodString, antibiotic.Key, antibiotic.Value.ToString() }.ToLine(",", false, "\"\""));
                                }
                            }
                        }
                    }
                }
            }

            /// <summary>
            /// Summarises how many results each test method has and how many of them are
            /// quantitative, reading the combined RIS file. It writes one column per method, plus a
            /// Total column when there is more than one method.
            /// </summary>
            private static void GenerateQuantitativeMeasurementsFile()
            {
                // The input is the combined RIS file in the temporary files folder; if it is
                // absent, no output is produced.
                string inputFile = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.RIS.All.FileName;
                if (File.Exists(inputFile))
                {
                    string[] headers = new string[] { };
                    List<List<string>> inputData = new List<List<string>>();
                    using (StreamReader reader = new StreamReader(inputFile))
                    {
                        int StartIndex = 0;
                        Misc.ParseDelimitedLine(reader.ReadLine(), ",", true, ref StartIndex, ref headers);
                        while (!reader.EndOfStream)
                        {
                            string[] a = new string[] { };
                            StartIndex = 0;
                            Misc.ParseDelimitedLine(reader.ReadLine(), ",", true, ref StartIndex, ref a);
                            inputData.Add(a.ToList());
                        }
                    }
                    int idx_BreakPoints = -1;
                    int idx_TotalTestedCount = -1;
                    int idx_ResultCount = -1;
                    // Searching from index 8, the first Number column is taken as the result count
                    // and the second Number column as the quantitative count. The scan stops at
                    // the second Number column.
                    for (int i = 8; i <= headers.Length - 1; i++)
                    {
                        if (headers[i] == Resources.Breakpoints)
                        {
                            idx_BreakPoints = i;
                        }
                        else if (headers[i] == Resources.Number)
                        {
                            if (idx_ResultCount == -1)
                            {
                                idx_ResultCount = i;
                            }
                            else
                            {
                                idx_TotalTestedCount = i;
                                break;
                            }
                        }
                    }
                    // If any of the three columns is missing, the method returns without writing,
                    // which leaves any earlier QuantitativeTesting file in place.
                    if (new int[] { idx_BreakPoints, idx_TotalTestedCount, idx_ResultCount}.Any(idx => idx == -1))
                    {
                        return;
                    }

                    SortedDictionary<Drug.TestCodes, SortedDictionary<string, Tuple<long, long>>> antibiotics = new SortedDictionary<Drug.TestCodes, SortedDictionary<string, Tuple<long, long>>>();
                    for (int i = 0; i <= inputData.Count - 1; i++)
                    {
                        // Rows are keyed by drug code within each test method, and only the first
                        // row for a code is kept.
                        string code = inputData[i][3];
                        Drug.TestCodes dt = (Drug.TestCodes)(-1);
                        for (int e = 1; e <= Globals.s_labDrugs.Length - 1; e++)
                        {
                            if (Globals.s_labDrugs[e].DrugCodeComplete == code)
                            {
                                dt = Globals.s_labDrugs[e].TestMethod;
                                break;
                            }
                        }
                        if (dt != (Drug.TestCodes)(-1))
                        {
                            // Item1 of counts comes from the second Number column and Item2 from
                            // the first Number column; both must parse as whole numbers.
                            long totalTested = long.Parse(inputData[i][idx_TotalTestedCount]);
                            long resultsCount = long.Parse(inputData[i][idx_ResultCount]);
                            Tuple<long, long> counts = new Tuple<long, long>(totalTested, resultsCount);

                            if (antibiotics.ContainsKey(dt))
                            {
                                if (!antibiotics[dt].ContainsKey(code))
                                {
                                    antibiotics[dt].Add(code, counts);
                                }
                            }
                            else
                            {
                                SortedDictionary<string, Tuple<long, long>> added = new SortedDictionary<string, Tuple<long, long>>
                                {
                                    { code, counts }
                                };
                                antibiotics.Add(dt, added);
                            }
                        }
                    }
                    if (antibiotics.Any())
                    {
                        // the data is organized by type of test method. Create a new list that will make it easier to access the data later on.
                        List<Tuple<string, long, long>> resultCounts = new List<Tuple<string, long, long>>();
                        foreach (Drug.TestCodes testMethod in antibiotics.Keys.OrderBy(m => m))
                        {
                            // For each method, total is the sum of the second-column counts and
                            // resultCount is the sum of the first-column counts. These become
                            // Item2 and Item3 of the tuple added below.
                            long total = antibiotics[testMethod].Sum(abx => abx.Value.Item1);
                            long resultCount = antibiotics[testMethod].Sum(abx => abx.Value.Item2);

                            string testMethodString = string.Empty;
                            switch (testMethod)
                            {
                                case Drug.TestCodes.DD:
                                    testMethodString = Resources.DiskDiffusion;
                                    break;
                                case Drug.TestCodes.MIC:
                                    testMethodString = Resources.MIC;
                                    break;
                                case Drug.TestCodes.ETest:
                                    testMethodString = Resources.GradientDiffusion;
                                    break;
                            }
                            resultCounts.Add(new Tuple<string, long, long>(testMethodString, total, resultCount));
                        }
                        using (StreamWriter writer = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.QuantitativeTesting.FileName))
                        {
                            // The layout is transposed, with methods as columns and measures as
                            // rows. The header row starts with an empty cell above the row labels.
                            List<string> outputStrings;
                            outputStrings = new List<string> { string.Empty };
                            outputStrings.AddRange(resultCounts.Select(t => t.Item1));
                            // A Total column is only added when more than one test method is
                            // present, and every row below follows the same rule so the columns
                            // stay aligned.
                            if (resultCounts.Count > 1)
                            {
                                outputStrings.Add(Resources.Total);
                            }
                            writer.WriteLine(outputStrings.ToLine(",", false, "\"\""));

                            // The result count row uses Item3, which is the sum of the first
                            // Number column.
                            outputStrings = new List<string> { Resources.NumberOfTestResults };
                            outputStrings.AddRange(resultCounts.Select(t => t.Item3.ToString()));
                            if (resultCounts.Count > 1)
                            {
                                outputStrings.Add(resultCounts.Sum(t => t.Item3).ToString());
                            }
                            writer.WriteLine(outputStrings.ToLine(",", false, "\"\""));

                            // The quantitative row uses Item2, which is the sum of the second
                            // Number column.
                            outputStrings = new List<string> { Resources.NumberOfQuantitativeTestResults };
                            outputStrings.AddRange(resultCounts.Select(t => t.Item2.ToString()));
                            if (resultCounts.Count > 1)
                            {
                                outputStrings.Add(resultCounts.Sum(t => t.Item2).ToString());
                            }
                            writer.WriteLine(outputStrings.ToLine(",", false, "\"\""));

                            outputStrings = new List<string> { Resources.PercentageOfQuantitativeTestResults };
                            foreach (Tuple<string, long, long> tuple in resultCounts)
                            {
                                // Quantitative share per method, Item2 / Item3, shown as a whole
                                // percentage; for example, 30 quantitative out of 120 results
                                // gives 25%.
                                outputStrings.Add($"{((double)tuple.Item2 / tuple.Item3):P0}");
                            }
                            if (resultCounts.Count > 1)
                            {
                                // The total share divides the summed counts and does not average
                                // the per-method percentages. For example, DD (30 of 120) and MIC
                                // (60 of 80) give 90 of 200, which is 45%.
                                outputStrings.Add($"{((double)resultCounts.Sum(t => t.Item2) / resultCounts.Sum(t => t.Item3)):P0}");
                            }
                            writer.WriteLine(outputStrings.ToLine(",", false, "\"\""));

                            // Each method's share of all results, written only when there are
                            // several methods. In the example above, DD is 60% and MIC is 40%.
                            if (resultCounts.Count > 1)
                            {
                                outputStrings = new List<string> { Resources.PercentTotalResults };
                                long totalResults = resultCounts.Sum(t => t.Item3);
                                outputStrings.AddRange(resultCounts.Select(t => $"{((double)t.Item3 / totalResults):P0}"));
                                // The Total column has no value in this row, so an empty cell
                                // keeps the row the same width as the others.
                                outputStrings.Add(string.Empty);
                                writer.WriteLine(outputStrings.ToLine(",", false, "\"\""));
                            }

                        }
                    }
                }
            }
        }

        public partial class MIMETIA_EpidemiologyReport
        {
            /// <summary>
            /// File name of the logo image for the epidemiology report.
            /// </summary>
            private const string LogoFileName = "MIMETIA_Logo.png";
            /// <summary>
            /// Produces the epidemiology Word document in three steps, each skipped once
            /// Globals.CancelAnalysis is set. The steps are running the named report, then the
            /// GLASS macros and export, then writing the document. Batch mode is forced on for the
            /// two analysis steps and restored afterwards.
            /// </summary>
            public static void GenerateEpidemiologyReport(AnalysisExportFiles wordDocumentOutputFileInfo, TorroTec.FileNameInfo[] inputDataFiles, string reportPath, string reportName)
            {
                bool fileExists = false;
                // If the target Word file already exists and FileHelper.ReplaceFile returns false,
                // the whole run is cancelled. The last argument is true only when not in batch
                // mode.
                if (modDatabaseTools.FileExists(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, false, ref fileExists) && !FileHelper.ReplaceFile(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, !Globals.s_batchMode))
                {
                    Globals.CancelAnalysis = true;
                }
                AnalysisExportFiles exportFiles = default;
                // Only element 1 of these two-element arrays is filled in and marked as selected;
                // element 0 keeps its default value.
                ReportComponent[] reportComponents = new ReportComponent[2];
                bool[] componentSelected = new bool[2];
                reportComponents[1].ComponentFilePath = reportPath;
                reportComponents[1].ComponentFileName = reportName;
                componentSelected[1] = true;
                // The caller's batch mode setting is saved so that the finally block can restore
                // it, even if one of the analysis steps throws.
                bool previousBatchMode = Globals.s_batchMode;
                try
                {
                    Globals.s_batchMode = true;
                    if (!Globals.CancelAnalysis)
                    {
                        // Analysis state is reset before each pass, so that the report run and the
                        // export each start from fresh options, alerts and export files.
                        modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                        Globals.s_saTScanClusterCount = 0;
                        // The report is run under a fixed session key, not under the current
                        // Globals.SessionKey.
                        string sessionKey = "QUICK_ANALYSIS";
                        Criteria[] criteria = new Criteria[1];
                        OutputModes outputMode = OutputModes.NotSet;
                        bool getAlertsAndErrors = true;
                        bool showAlertsAndErrors = true;
                        int count = 0;
                        int startTestIndex = -1;
                        bool isQuickStart = false;
                        DateTime minimumDate = default;
                        DateTime maximumDate = default;
                        modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref sessionKey, ref reportPath, reportName, ref reportComponents, ref componentSelected, ref inputDataFiles, ref criteria, ref outputMode, ref exportFiles, ref getAlertsAndErrors, ref showAlertsAndErrors, ref count, startTestIndex, isQuickStart, minimumDate, maximumDate, -1, true, 20, 20, false);
                    }
                    // Checked again, since the report run may itself have cancelled the analysis.
                    if (!Globals.CancelAnalysis)
                    {
                        modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                        Globals.s_saTScanClusterCount = 0;
                        // Macros are built from every GLASS macro template for the same input
                        // files, and the result is handed to the export below.
                        CALNEVIO.GLASS.Library.MacroPreparation.AnalysisFiles prepareMyAnalysisFilesResult = CALNEVIO.GLASS.Library.MacroPreparation.CreateReportAndMacros(inputDataFiles, CALNEVIO.GLASS.Library.MacroTemplates.AllMacros);
                        // Both dates are parsed from the same literal, which is the same value as
                        // DateTime.MinValue.
                        DateTime minimumDate = DateTime.Parse("0001-01-01");
                        DateTime maximumDate = DateTime.Parse("0001-01-01");
                        int startTestIndex = -1;
                        bool isQuickStart = false;
                        // The export writes the GLASS RIS and Samples files into the temporary
                        // files folder for the current calendar year.
                        CALNEVIO.GLASS.Output.RunExport(inputDataFiles, prepareMyAnalysisFilesResult, DateTime.Now.Year, Globals.TemporaryFilesPath + WordReportLibrary.GLASS_AnalysisOutputFiles.RIS.FileName, Globals.TemporaryFilesPath + WordReportLibrary.GLASS_AnalysisOutputFiles.Samples.FileName, "DS1", isQuickStart, minimumDate, maximumDate, startTestIndex, true);
                    }
                }
                finally
                {
                    // Restored whether the analysis steps finish, cancel or throw.
                    Globals.s_batchMode = previousBatchMode;
                }
                // The Word document is only generated if neither the file check nor either
                // analysis pass cancelled the run.
                if (!Globals.CancelAnalysis)
                {
                    EPI_DQ_ReportLibrary.ReportSummaryProgressMessage?.Invoke(Resources.GeneratingTheMicrosoftWordDocument);
                    GenerateEpidemiologyWordDocument(wordDocumentOutputFileInfo);
                }
            }
        }
    }
}
