/*
 * Builds two comma-separated summary tables from analysis output for a Word report on
 * susceptibility testing practice, and runs the batch epidemiology report. The nested classes fix
 * the names of the session files that analysis writes and that this code writes, and pair the
 * filtered files with column settings in TableInfo entries. Both table builders read a CSV whose
 * counts and breakpoint cells are found by header text. They map each drug code to a test method
 * through Globals.s_labDrugs, group by method, and write sorted rows. GenerateEpidemiologyReport
 * runs the quick analysis, then the export, then the Word document, and stops as soon as
 * Globals.CancelAnalysis is set.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using TorroTec;
using static TorroTec.Drug;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        public partial class DataQualityReport
        {
            /// <summary>
            /// Name of the report definition file for the test practices and quality report.
            /// </summary>
            public static readonly string ReportFileName = "2. Test practices and quality report (Word).rpt";

            /// <summary>
            /// Session files produced by earlier analysis that this report reads; callers join a
            /// FileName with Globals.TemporaryFilesPath, as GenerateQuantitativeMeasurementsFile
            /// does with RIS.All.
            /// </summary>
            private class AnalysisOutputFiles
            {
                public AnalysisOutputFiles() { }

                public class Tables
                {
                    public Tables() { }

                    public class IsolateListingSummary
                    {
                        public IsolateListingSummary() { }

                        public static SessionFile FastidiousOrganisms { get; private set; } = new SessionFile("Isolate listing summary - Organism - Fastidious.txt");
                        public static SessionFile OrganismResultsInBlood { get; private set; } = new SessionFile("Isolate listing summary - Organism results in blood.txt");
                        public static SessionFile QualityControl { get; private set; } = new SessionFile("Isolate alert summary - Quality control.txt");
                    }

                    public class RIS
                    {
                        public RIS() { }

                        public static SessionFile Staph_aureus { get; private set; } = new SessionFile("RIS - sau.txt");
                        public static SessionFile Esch_coli { get; private set; } = new SessionFile("RIS - eco.txt");
                        public static SessionFile All { get; private set; } = new SessionFile("RIS - ALL.txt");
                    }
                }

                public class Graphs
                {
                    public Graphs() { }

                    /// <summary>
                    /// Wildcard pattern that matches the session's RIS graph images. It is built
                    /// once, when the type is first initialised, so a later change to
                    /// Globals.SessionKey is not reflected in it.
                    /// </summary>
                    public static string NumberTestedPattern { get; private set; } = string.Format("{0}_RIS - *.png", Globals.SessionKey);
                }
            }

            /// <summary>
            /// Files written by this class from the analysis output, such as QuantitativeTesting,
            /// which GenerateQuantitativeMeasurementsFile writes under Globals.TemporaryFilesPath.
            /// </summary>
            private class FilteredOutputFiles
            {
                public FilteredOutputFiles() { }

                public static SessionFile InvalidStaphDrugBugCombinations { get; private set; } = new SessionFile("InvalidStaphDrugBugCombinations.txt");
                public static SessionFile InvalidEcoliDrugBugCombinations { get; private set; } = new SessionFile("InvalidEcoliDrugBugCombinations.txt");
                public static SessionFile QuantitativeTesting { get; private set; } = new SessionFile("QuantitativeTesting.txt");
                public static SessionFile PositiveBloodCultures { get; private set; } = new SessionFile("PositiveBloodCultures.txt");
                public static SessionFile QualityControl { get; private set; } = new SessionFile("QualityControl.txt");

            }

            /// <summary>
            /// Each entry pairs a session file with two integer arrays that TableInfo uses; new
            /// int[1] is an array holding a single 0.
            /// </summary>
            private class Tables
            {
                public Tables() { }

                public static TableInfo FastidiousOrganisms { get; private set; } = new TableInfo(AnalysisOutputFiles.Tables.IsolateListingSummary.FastidiousOrganisms, new int[] { 4, 9, 10, 11, 13 }, new int[1]);
                public static TableInfo OrganismResultsInBlood { get; private set; } = new TableInfo(FilteredOutputFiles.PositiveBloodCultures, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo QualityControl { get; private set; } = new TableInfo(FilteredOutputFiles.QualityControl, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo InvalidStaphTests { get; private set; } = new TableInfo(FilteredOutputFiles.InvalidStaphDrugBugCombinations, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo InvalidEcoliTests { get; private set; } = new TableInfo(FilteredOutputFiles.InvalidEcoliDrugBugCombinations, new int[] { 0, -1 }, new int[] { 0, 1 });
                public static TableInfo QuantitativeTesting { get; private set; } = new TableInfo(FilteredOutputFiles.QuantitativeTesting, new int[] { 0, -1 }, new int[1]);
            }

            /// <summary>
            /// Counts tests run without breakpoints, per test method. It reads a CSV whose header
            /// has a Breakpoints column and a Number column, at or after field 8. It keeps rows
            /// whose breakpoint cell reads "(None)" in the resource's wording. It maps the drug
            /// code in field 3 to a test method, and keys the first count found by the value in
            /// field 4. It writes one line per test method and key. When inputFile is absent,
            /// nothing happens.
            /// </summary>
            private static void GenerateIndividualFileInvalidDrugBugCombinations(string inputFile, string outputFile)
            {
                if (File.Exists(inputFile))
                {
                    string[] headerRow = Array.Empty<string>();
                    List<List<string>> dataRows = new List<List<string>> { };

                    using (StreamReader tsr = new StreamReader(inputFile))
                    {
                        int numFields = 0;
                        // The first line is parsed as the header; every later line is a data row.
                        Misc.ParseDelimitedLine(tsr.ReadLine(), Conversions.ToString(','), true, ref numFields, ref headerRow, 0, false);

                        while (!(tsr.EndOfStream))
                        {
                            string[] dataRow = Array.Empty<string>();
                            int fieldIndex = 0;
                            Misc.ParseDelimitedLine(tsr.ReadLine(), Conversions.ToString(','), true, ref fieldIndex, ref dataRow, 0, false);
                            // Rows are kept as parsed; later steps index fields 3, 4 and the found
                            // columns, so each row must reach those positions.
                            dataRows.Add(dataRow.ToList());
                        }
                    }

                    int breakpointField = -1;
                    int numTestedIndex = -1;
                    // The scan starts at field 8. The first Number column is taken as the count
                    // tested. A second Number column ends the scan, so a Breakpoints column after
                    // it is never found.
                    for (int idx = 8, loopTo = headerRow.Length - 1; idx <= loopTo; idx++)
                    {
                        if ((headerRow[idx] ?? "") == (Resources.Number ?? ""))
                        {
                            if (numTestedIndex == -1) { numTestedIndex = idx; }
                            else { break; }
                        }
                        else if ((headerRow[idx] ?? "") == (Resources.Breakpoints ?? ""))
                        {
                            breakpointField = idx;
                        }
                    }

                    Dictionary<TestCodes, Dictionary<string, long>> tempDictionary = new Dictionary<TestCodes, Dictionary<string, long>>();
                    // The marker is the resource None wrapped in parentheses; a breakpoint cell
                    // must equal it exactly to count.
                    var breakpointNone = string.Format("({0})", Resources.None);

                    for (int idx = 0, loopTo1 = dataRows.Count - 1; idx <= loopTo1; idx++)
                    {
                        string bpValue = dataRows[idx][breakpointField];

                        if ((bpValue ?? "") == (breakpointNone ?? ""))
                        {
                            string drugCodeValue = dataRows[idx][3];
                            string rowOrganismValue = dataRows[idx][4];

                            TestCodes testMethod = (TestCodes)(-1);

                            // Linear search by complete drug code, starting at 1, so entry 0 of
                            // s_labDrugs is never compared; the first match supplies the test
                            // method.
                            for (int drugIndex = 1, loopTo2 = Globals.s_labDrugs.Length - 1; drugIndex <= loopTo2; drugIndex++)
                            {
                                if ((Globals.s_labDrugs[drugIndex].DrugCodeComplete ?? "") == (drugCodeValue ?? ""))
                                {
                                    testMethod = Globals.s_labDrugs[drugIndex].TestMethod;
                                    break;
                                }
                            }

                            // -1 is the "no drug matched" sentinel; such rows are dropped without
                            // notice.
                            if (testMethod != (TestCodes)(-1))
                            {
                                // long.Parse throws on a count cell that is empty or not a whole
                                // number, which ends the whole method.
                                long nForOrgComboTested = long.Parse(dataRows[idx][numTestedIndex]);

                                if (tempDictionary.ContainsKey(testMethod))
                                {
                                    // When the same key appears again under a method, the first
                                    // count is kept and later ones are ignored, not added.
                                    if (!tempDictionary[testMethod].ContainsKey(rowOrganismValue))
                                    {
                                        tempDictionary[testMethod].Add(rowOrganismValue, nForOrgComboTested);
                                    }
                                }
                                else
                                {
                                    Dictionary<string, long> orgResultsDictionary = new Dictionary<string, long> { { rowOrganismValue, nForOrgComboTested } };
                                    tempDictionary.Add(testMethod, orgResultsDictionary);
                                }
                            }
                        }
                    }

                    // When no row matched, outputFile is neither created nor overwritten.
                    if (tempDictionary.Any())
                    {
                        List<string> outputHeaderRow = new List<string>(3) { Resources.TestMethod, Resources.Antibiotic, Resources.NumberTested };
                        using (StreamWriter tsw = new StreamWriter(outputFile))
                        {
                            tsw.WriteLine(String_Ext.ToLine(outputHeaderRow, Conversions.ToString(','), false, "\"\""));
                            // Methods are written in ascending enum value order, and the keys
                            // within each method are sorted.
                            foreach (TestCodes testMethod in tempDictionary.Keys.OrderBy(m => m))
                            {
                                string testMethodDescription = string.Empty;
                                // Only DD, MIC and GD get a description; any other test code is
                                // written with an empty first cell.
                                switch (testMethod)
                                {
                                    case TestCodes.DD:
                                        testMethodDescription = Resources.DiskDiffusion;
                                        break;
                                    case TestCodes.MIC:
                                        testMethodDescription = Resources.MIC;
                                        break;
                                    case TestCodes.GD:
                                        testMethodDescription = Resources.GradientDiffusion;
                                        break;
                                }
                                foreach (KeyValuePair<string, long> orgResultsDictionaryPair in tempDictionary[testMethod].OrderBy(a => a.Key))
                                {
                                    // Example: an MIC entry "eco" with 12 gives a line made of the
                                    // MIC description, eco and 12.
                                    tsw.WriteLine(String_Ext.ToLine(new[] { testMethodDescription, orgResultsDictionaryPair.Key, orgResultsDictionaryPair.Value.ToString() }, Conversions.ToString(','), false, "\"\""));
                                }
                            }
                        }
                    }
                }
            }

            /// <summary>
            /// Measures the share of quantitative results for each test method. It reads the RIS -
            /// ALL file from the temporary folder, maps each row's drug code to a test method, and
            /// stores two counts per drug. It then totals those counts per method and writes a
            /// small table to QuantitativeTesting. When the input file is absent, or a required
            /// column is missing, no file is written.
            /// </summary>
            private static void GenerateQuantitativeMeasurementsFile()
            {
                string inputFile = Globals.TemporaryFilesPath + AnalysisOutputFiles.Tables.RIS.All.FileName;

                if (File.Exists(inputFile))
                {
                    string[] headerRow = Array.Empty<string>();
                    List<List<string>> dataRows = new List<List<string>> { };

                    using (StreamReader tsr = new StreamReader(inputFile))
                    {
                        int numFields = 0;
                        Misc.ParseDelimitedLine(tsr.ReadLine(), ",", true, ref numFields, ref headerRow, 0, false);

                        while (!(tsr.EndOfStream))
                        {
                            string[] dataRow = Array.Empty<string>();
                            int fieldIndex = 0;
                            Misc.ParseDelimitedLine(tsr.ReadLine(), Conversions.ToString(','), true, ref fieldIndex, ref dataRow, 0, false);
                            dataRows.Add(dataRow.ToList());
                        }
                    }

                    int breakpointField = -1;
                    int nQntResultField = -1;
                    int numTestedIndex = -1;

                    // The first Number column from field 8 on holds the count tested, and the
                    // second holds the count of quantitative results. Finding the second one ends
                    // the scan.
                    for (int idx = 8, loopTo = headerRow.Length - 1; idx <= loopTo; idx++)
                    {
                        if ((headerRow[idx] ?? "") == (Resources.Number ?? ""))
                        {
                            if (numTestedIndex == -1) { numTestedIndex = idx; }
                            else { nQntResultField = idx; break; }
                        }
                        else if ((headerRow[idx] ?? "") == (Resources.Breakpoints ?? ""))
                        {
                            breakpointField = idx;
                        }
                    }
                    // All three columns must be present; otherwise the method returns before any
                    // file is touched.
                    if (new[] { breakpointField, nQntResultField, numTestedIndex }.Any(idx => idx == -1))
                    {
                        return;
                    }

                    Dictionary<TestCodes, Dictionary<string, Tuple<long, long>>> tempDictionary = new Dictionary<TestCodes, Dictionary<string, Tuple<long, long>>>();
                    var breakpointNone = string.Format("({0})", Resources.None);

                    for (int idx = 0, loopTo1 = dataRows.Count - 1; idx <= loopTo1; idx++)
                    {
                        string bpValue = dataRows[idx][breakpointField];
                        string drugCodeValue = dataRows[idx][3];
                        TestCodes testMethod = (TestCodes)(-1);

                        for (int drugIndex = 1, loopTo2 = Globals.s_labDrugs.Length - 1; drugIndex <= loopTo2; drugIndex++)
                        {
                            if ((Globals.s_labDrugs[drugIndex].DrugCodeComplete ?? "") == (drugCodeValue ?? ""))
                            {
                                testMethod = Globals.s_labDrugs[drugIndex].TestMethod;
                                break;
                            }
                        }

                        if (testMethod != (TestCodes)(-1))
                        {
                            // Item1 is the quantitative count and Item2 the count tested; for
                            // example, cells 30 and 40 give (30, 40).
                            long nQntResult = long.Parse(dataRows[idx][nQntResultField]);
                            long nForOrgComboTested = long.Parse(dataRows[idx][numTestedIndex]);
                            Tuple<long, long> resultsPair = new Tuple<long, long>(nQntResult, nForOrgComboTested);

                            if (tempDictionary.ContainsKey(testMethod))
                            {
                                // Only the first row for each drug code under a method is kept;
                                // repeats of that drug are ignored.
                                if (!tempDictionary[testMethod].ContainsKey(drugCodeValue))
                                {
                                    tempDictionary[testMethod].Add(drugCodeValue, resultsPair);
                                }
                            }
                            else
                            {
                                Dictionary<string, Tuple<long, long>> attemptsAndResultsDictionary = new Dictionary<string, Tuple<long, long>> { { drugCodeValue, resultsPair } };
                                tempDictionary.Add(testMethod, attemptsAndResultsDictionary);
                            }
                        }
                    }

                    if (tempDictionary.Any())
                    {
                        List<Tuple<string, long, long>> sectionTotalAndDataRows = new List<Tuple<string, long, long>>();
                        foreach (TestCodes testMethod in tempDictionary.Keys.OrderBy(m => m))
                        {
                            // Per method, the sum of Item1 is the total of quantitative results
                            // and the sum of Item2 is the total tested.
                            var sectionTotalResults = tempDictionary[testMethod].Sum(abx => abx.Value.Item1);
                            var sectionTotalNonNumericResults = tempDictionary[testMethod].Sum(abx => abx.Value.Item2);
                            string testMethodDescription = string.Empty;

                            switch (testMethod)
                            {
                                case TestCodes.DD:
                                    testMethodDescription = Resources.DiskDiffusion;
                                    break;
                                case TestCodes.MIC:
                                    testMethodDescription = Resources.MIC;
                                    break;
                                case TestCodes.GD:
                                    testMethodDescription = Resources.GradientDiffusion;
                                    break;
                            }
                            // Section tuples hold the description, then the quantitative total as
                            // Item2, then the tested total as Item3; the output rows below read
                            // them in that order.
                            sectionTotalAndDataRows.Add(new Tuple<string, long, long>(testMethodDescription, sectionTotalResults, sectionTotalNonNumericResults));
                        }

                        // Overwrites any existing QuantitativeTesting file in the temporary
                        // folder.
                        using (StreamWriter tsw = new StreamWriter(Globals.TemporaryFilesPath + FilteredOutputFiles.QuantitativeTesting.FileName))
                        {
                            // The header row starts with an empty cell above the row labels.
                            // Example: DD with 30 of 40 and MIC with 10 of 60 gives the rows:
                            // header; results 40, 60, 100; quantitative 30, 10, 40; percentage
                            // 75%, 17%, 40%; share of results 40%, 60%.
                            List<string> headerRowArray = new List<string>() { string.Empty };
                            headerRowArray.AddRange(sectionTotalAndDataRows.Select(t => t.Item1));
                            // A Total column is added only when more than one test method is
                            // present; with a single method each row has just a label and one
                            // value.
                            if (sectionTotalAndDataRows.Count > 1)
                            {
                                headerRowArray.Add(Resources.Total);
                            }
                            tsw.WriteLine(String_Ext.ToLine(headerRowArray, Conversions.ToString(','), false, "\"\""));
                            List<string> numAntibioticsArray = new List<string>() { Resources.NumberOfTestResults };
                            numAntibioticsArray.AddRange(sectionTotalAndDataRows.Select(t => t.Item3.ToString()));
                            if (sectionTotalAndDataRows.Count > 1)
                            {
                                numAntibioticsArray.Add(sectionTotalAndDataRows.Sum(t => t.Item3).ToString());
                            }
                            tsw.WriteLine(String_Ext.ToLine(numAntibioticsArray, Conversions.ToString(','), false, "\"\""));
                            List<string> numQntArray = new List<string>() { Resources.NumberOfQuantitativeTestResults };
                            numQntArray.AddRange(sectionTotalAndDataRows.Select(t => t.Item2.ToString()));
                            if (sectionTotalAndDataRows.Count > 1)
                            {
                                numQntArray.Add(sectionTotalAndDataRows.Sum(t => t.Item2).ToString());
                            }
                            tsw.WriteLine(String_Ext.ToLine(numQntArray, Conversions.ToString(','), false, "\"\""));
                            List<string> percentQntArray = new List<string>(1) { Resources.PercentageOfQuantitativeTestResults };
                            foreach (Tuple<string, long, long> rowTotalsCollection in sectionTotalAndDataRows)
                            {
                                // Quantitative over tested for each method, formatted as a whole
                                // percentage by the current culture, so 10/60 prints as about 17%.
                                percentQntArray.Add(string.Format("{0:P0}", Conversions.ToDouble(rowTotalsCollection.Item2) / Conversions.ToDouble(rowTotalsCollection.Item3)));
                            }
                            if (sectionTotalAndDataRows.Count > 1)
                            {
                                percentQntArray.Add(string.Format("{0:P0}", Conversions.ToDouble(sectionTotalAndDataRows.Sum(t => t.Item2)) / Conversions.ToDouble(sectionTotalAndDataRows.Sum(t => t.Item3))));
                            }
                            tsw.WriteLine(String_Ext.ToLine(percentQntArray, Conversions.ToString(','), false, "\"\""));
                            // This row exists only with several methods; it gives each method's
                            // share of all results tested, and the empty cell at the end fills the
                            // Total column.
                            if (sectionTotalAndDataRows.Count > 1)
                            {
                                long totalResults = sectionTotalAndDataRows.Sum(t => t.Item3);
                                List<string> percentAbxArray = new List<string>(1) { Resources.PercentTotalResults };
                                percentAbxArray.AddRange(sectionTotalAndDataRows.Select(t => string.Format("{0:P0}", Conversions.ToDouble(t.Item3) / totalResults)));
                                percentAbxArray.Add(string.Empty);
                                tsw.WriteLine(String_Ext.ToLine(percentAbxArray, Conversions.ToString(','), false, "\"\""));
                            }
                        }
                    }
                }
            }

            /// <summary>
            /// Numbering starts at 1, so the members run from TitlePage = 1 to QualityControlAlerts
            /// = 7.
            /// </summary>
            private enum SectionNumbers
            {
                TitlePage = 1,
                TOC,
                ReportSummary,
                DataEntryAndManagementVolume,
                OrganismResults,
                AntimicrobialSusceptibilityTestPractices,
                QualityControlAlerts
            }
        }

        public partial class MIMETIA_EpidemiologyReport
        {
            /// <summary>
            /// File name of the logo used by the epidemiology report.
            /// </summary>
            private const string LogoFileName = "MIMETIA_Logo.png";

            /// <summary>
            /// Runs the whole epidemiology report. It first deals with an existing output document.
            /// Then, in forced batch mode, it runs the QUICK_ANALYSIS macro over the report
            /// definition and the GLASS surveillance export. Last, it builds the Word document.
            /// Every stage is skipped once Globals.CancelAnalysis is true, so a cancel or a refused
            /// replace stops all later work.
            /// </summary>
            public static void GenerateEpidemiologyReport(AnalysisExportFiles wordDocumentOutputFileInfo, TorroTec.FileNameInfo[] inputDataFiles, string reportPath, string reportName)
            {
                var exists = false;
                // When the target document already exists, ReplaceFile decides whether it may be
                // replaced; it prompts only outside batch mode. A false result cancels the run.
                if (modDatabaseTools.FileExists(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, false, ref exists))
                {
                    if (!TorroTec.FileHelper.ReplaceFile(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, !Globals.s_batchMode)) { Globals.CancelAnalysis = true; }
                }

                AnalysisExportFiles workingAnalysisFile = default(AnalysisExportFiles);
                // Arrays of length 2 with only index 1 filled; index 0 keeps its default values.
                ReportComponent[] reportComponentInfoArray = new ReportComponent[2];
                bool[] uiReportComponentArray = new bool[2];

                reportComponentInfoArray[1].ComponentFilePath = reportPath;
                reportComponentInfoArray[1].ComponentFileName = reportName;
                uiReportComponentArray[1] = true;

                // Set to true, so that this can be changed programmatically without the dialog box being displayed
                bool prevBatchMode = Globals.s_batchMode;
                // The finally block restores the caller's batch mode even when a stage throws, so
                // later interactive use still shows its dialogs.
                try
                {
                    Globals.s_batchMode = true;
                    if (!Globals.CancelAnalysis)
                    {
                        // Analysis state is reset before each stage, and the cluster count is
                        // zeroed, so the second stage does not inherit settings or counts from the
                        // first.
                        modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                        Globals.s_saTScanClusterCount = 0;

                        string macroName = "QUICK_ANALYSIS";
                        TorroTec.Criteria[] s_suppliedFilters = new TorroTec.Criteria[1];
                        OutputModes outputMode = OutputModes.NotSet;
                        bool processInput = true;
                        bool cleanup = true;
                        int numAnalyses = 0;
                        // the saved report's macros write their tables ({SessionKey}_<table>.txt) to the
                        // temporary files folder, where the sections read them
                        string existingOutputPath = Globals.s_applicationOutputPathCurrent;
                        Globals.s_applicationOutputPathCurrent = Globals.TemporaryFilesPath;
                        try
                        {
                        // Runs the report definition at reportPath and reportName through the
                        // macro routine, with the input files and the component at index 1. Its
                        // arguments are passed by ref, so it may replace them, including
                        // inputDataFiles, which the export below then uses.
                        modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref macroName, ref reportPath, reportName, ref reportComponentInfoArray, ref uiReportComponentArray,
                        ref inputDataFiles, ref s_suppliedFilters, ref outputMode, ref workingAnalysisFile, ref processInput, ref cleanup, ref numAnalyses, -1, false,
                        default(DateTime), default(DateTime), -1, true, 20, 20, false, 0);
                        }
                        finally
                        {
                            Globals.s_applicationOutputPathCurrent = existingOutputPath;
                        }
                    }

                    if (!Globals.CancelAnalysis)
                    {
                        modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                        Globals.s_saTScanClusterCount = 0;

                        // Builds the report and macro files that the export needs from the same
                        // input files, using every macro template.
                        CALNEVIO.GLASS.Library.MacroPreparation.AnalysisFiles macroFiles = CALNEVIO.GLASS.Library.MacroPreparation.CreateReportAndMacros(inputDataFiles, CALNEVIO.GLASS.Library.MacroTemplates.AllMacros);
                        // Both parses yield DateTime.MinValue, which is passed as the date range
                        // of the export.
                        DateTime dateFrom = DateTime.Parse("0001-01-01");
                        DateTime dateTo = DateTime.Parse("0001-01-01");
                        // Writes the GLASS RIS and sample files to the temporary folder for the
                        // current calendar year, with "DS1" and the flags as given.
                        CALNEVIO.GLASS.Output.RunExport(
                            inputDataFiles,
                            macroFiles,
                            DateTime.Now.Year,
                            Globals.TemporaryFilesPath + WordReportLibrary.GLASS_AnalysisOutputFiles.RIS.FileName,
                            Globals.TemporaryFilesPath + WordReportLibrary.GLASS_AnalysisOutputFiles.Samples.FileName,
                            "DS1",
                            false,
                            dateFrom,
                            dateTo,
                            -1,
                            true
                        );
                    }
                }
                finally
                {
                    // Batch mode is restored before the Word step, so document generation runs
                    // with the caller's setting.
                    Globals.s_batchMode = prevBatchMode;
                }

                if (!Globals.CancelAnalysis)
                {
                    // The progress handler is raised only when one is attached.
                    ReportSummaryProgressMessage?.Invoke(TorroTec.TorroTec_Resources.Resources.GeneratingTheMicrosoftWordDocument);
                    GenerateEpidemiologyWordDocument(wordDocumentOutputFileInfo);
                }
            }
        }
    }
}
