/*
 * Produces the Word antibiogram from a quick analysis run. GenerateReportBatchMode resolves
 * command-line paths and calls GenerateAntibiogramReport. That method runs the analysis into
 * temporary files and then calls GenerateAntibiogramWordDocument, which builds the document.
 * ExtendedAntibiogramSection turns each stratification's percent-susceptible output into filtered
 * table and legend files, then reads those files into tables. The steps share static state:
 * chiefly CancelAnalysis, which every later step checks and skips on, and s_batchMode, which
 * controls prompts and is forced on during the analysis. AddProfileDefinitionAndStatisticsTable
 * separately builds a table of profile antibiotics and per-organism counts read from session
 * files.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.IO;
using System.Text;
using System.Windows.Forms;
using TorroTec;
using static TorroTec.TorroTec_Resources;

using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

using static CALNEVIO.Globals;
using System.Runtime.InteropServices;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        /// <summary>
        /// Builds a four-column table with one row per tuple. Item1 is the organism code shown in
        /// column 1, Item2 indexes the profile arrays for the antibiotic count and names, and Item3
        /// names a session file in the temporary folder whose text fills column 4.
        /// </summary>
        protected static void AddProfileDefinitionAndStatisticsTable(WordprocessingDocument wordDoc, List<Tuple<string, int, SessionFile>> orgAndProfileInfo)
        {
            // One extra row holds the header, so three tuples give a four-row table with data in
            // rows 2 to 4.
            int numRows = orgAndProfileInfo.Count + 1;
            int numCols = 4;

            //  create empty table
            Table table = AddEmptyTable(wordDoc, numRows, numCols, true, true);

            //  set each row alignment
            {
                SetTableAlignment(table, JustificationValues.Left);

                // Rows and cells are addressed from 1, and the loop includes the header row, so
                // the count columns 2 and 4 are centred in every row while the table itself stays
                // left-aligned.
                for (int rowIndex = 1; rowIndex <= numRows; rowIndex++)
                {
                    SetCellAlignment(GetTableCell(table, rowIndex, 2), JustificationValues.Center);
                    SetCellAlignment(GetTableCell(table, rowIndex, 4), JustificationValues.Center);
                }
            }

            //  header row
            {
                var row = GetTableRow(table, 1);

                SetCellText(row, 1, Resources.Organism, true, 7.0f);
                SetCellText(row, 2, Resources.NumberOfAntibiotics, true, 7.0f);
                SetCellText(row, 3, Resources.Antibiotics, true, 7.0f);
                SetCellText(row, 4, "Number of isolates tested against all antimicrobials (%)", true, 7.0f);

                // Header cells use the same 7-point size as the data rows; the whole row is then
                // bolded, shaded and marked as a header row.
                SetRowBold(row, true);
                SetRowShading(row, "FFFF99");
                SetRowHeader(row);
            }

            //  standard rows
            int rowNum = 1;
            // rowNum starts at the header row, so the increment puts the first tuple in row 2 and
            // the last in row numRows.
            foreach (var _ in orgAndProfileInfo)
            {
                rowNum++;

                List<string> drugNames = new List<string>();
                // A profile with no primary antibiotics still shows 0 in column 2, but column 3
                // gets the placeholder message instead of an empty list.
                if (s_numProfileDrugsPrimary[_.Item2] > 0)
                {
                    // Profile antibiotic slots are numbered from 1, and each slot holds an index
                    // into s_labDrugs, so a profile with 3 primary drugs reads
                    // s_profileDrugs[profile, 1] through s_profileDrugs[profile, 3].
                    for (int antIndex = 1; antIndex <= s_numProfileDrugsPrimary[_.Item2]; antIndex++)
                    {
                        drugNames.Add(s_labDrugs[s_profileDrugs[_.Item2, antIndex]].DrugName);
                    }
                }
                else
                {
                    drugNames.Add(Resources.NoAntibioticsHaveBeenDefinedForThisPanel);
                }

                var row = GetTableRow(table, rowNum);
                // The organism code is translated first, and the translated name is then formatted
                // for display.
                SetCellText(row, 1, Misc.FormatOrganismName(DynamicTranslator.Organism(_.Item1)), false, 7.0f);
                SetCellText(row, 2, s_numProfileDrugsPrimary[_.Item2].ToString(), false, 7.0f);
                SetCellText(row, 3, String.Join(", ", drugNames), false, 7.0f);

                // Column 4 shows the session file's whole text, trimmed of surrounding white space
                // and then unquoted; when the file was not written, the no-results message is
                // shown instead.
                if (File.Exists(TemporaryFilesPath + _.Item3.FileName))
                {
                    SetCellText(row, 4, File.ReadAllText(TemporaryFilesPath + _.Item3.FileName).Trim().Unquote(), false, 7.0f);
                }
                else
                {
                    SetCellText(row, 4, Resources.NoResultsFound, false, 7.0f);
                }
            }
        }
        public partial class AntibiogramWord
        {
            /// <summary>
            /// Resolved against ApplicationStandardReportsMacroTemplatePath when the title page is
            /// added.
            /// </summary>
            private const string CalnevioLogoFileName = "CALNEVIO_Logo.png";

            //------------------------------------------------------------------------------------------
            //  GENERATE REPORT - CREATE ANALYSIS RESULTS, EXPORT FILES

            public static string ReportFileName { get; private set; } = "3. Antibiogram (Word).rpt";

            /// <summary>
            /// Runs the quick analysis and then builds the document. An existing output file is
            /// replaced first; if that is refused, CancelAnalysis is set and both the analysis and
            /// the document are skipped. During the analysis, s_batchMode is forced on and the
            /// intrinsic resistance rule setting is replaced by the caller's value. Both are put
            /// back in finally blocks, even when the analysis throws. The default thresholds are 20
            /// isolates and 20 percent.
            /// </summary>
            public static void GenerateAntibiogramReport(AnalysisExportFiles wordDocumentOutputFileInfo, FileNameInfo[] inputDataFiles, string reportPath, string reportName, int antibiogramMinimumNumberOfIsolates = 20, int antibiogramMinimumPercentageOfIsolates = 20, bool antibiogramUseNonResistantStatistics = false, bool antibiogramUseIntrinsicResistanceRules = false)
            {
                //  check and delete first export file name - create if doesn't exist
                bool fileExistsFlag = false;
                if (modDatabaseTools.FileExists(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, false, ref fileExistsFlag))
                {
                    // The prompt flag is read from s_batchMode before it is forced on below, so an
                    // interactive user can still be asked about replacing the file.
                    if (!FileHelper.ReplaceFile(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, !s_batchMode))
                    {
                        CancelAnalysis = true;
                    }
                }

                AnalysisExportFiles analysisExportFiles = new AnalysisExportFiles();

                {
                    // Both arrays are sized for the two report export components, but only the
                    // Statistics entry is filled and flagged for export; the other stays at its
                    // defaults.
                    ReportComponent[] reportComponent = new ReportComponent[2];
                    bool[] exportComponent = new bool[2];

                    {
                        reportComponent[(int)ReportExportComponent.Statistics].ComponentFilePath = reportPath;
                        reportComponent[(int)ReportExportComponent.Statistics].ComponentFileName = reportName;
                        exportComponent[(int)ReportExportComponent.Statistics] = true;
                    }

                    bool preservedBatchMode = s_batchMode;
                    try
                    {
                        // Forcing batch mode keeps the analysis itself from prompting; the
                        // caller's value is restored by the outer finally.
                        s_batchMode = true;
                        if (!CancelAnalysis)
                        {
                            // Resets the shared analysis, options, alerts, export files and
                            // cluster detection settings before the run, and the cluster count is
                            // cleared along with them.
                            modAnalysisRoutines.InitializeAnalysis(ref Analysis, ref s_analysisOptions, ref s_analysisAlerts, ref s_analysisExportFiles, ref s_analysisClusterDetectionOptions);
                            s_saTScanClusterCount = 0;

                            //  apply the requested intrinsic resistance rule setting for the duration of the analysis
                            bool preservedUseIntrinsicResistanceRules = false;
                            // The override applies only when dynamic breakpoints are used and an
                            // engine configuration exists. The finally block tests the same
                            // condition, so the saved value is written back only when it was
                            // actually taken.
                            if (Laboratory.UseDynamicBreakpoints && Laboratory.AMR_EngineConfig != null)
                            {
                                preservedUseIntrinsicResistanceRules = Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules;
                                Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = antibiogramUseIntrinsicResistanceRules;
                            }
                            try
                            {
                                string analysisName = "QUICK_ANALYSIS";
                                Criteria[] criteria = new Criteria[1];
                                OutputModes outputMode = OutputModes.NotSet;
                                bool waitForAnalysisCompletion = true;
                                bool averageTestsPerformed = true;
                                int analysisStatus = 0;

                                // Waits for the analysis to finish. The trailing arguments pass
                                // the antibiogram minimum isolate count, minimum percentage and
                                // non-resistant statistics choice to the report run. The analysis
                                // writes its tables as files that the document steps read later.
                                modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref analysisName, ref reportPath, reportName, ref reportComponent, ref exportComponent, ref inputDataFiles, ref criteria, ref outputMode, ref analysisExportFiles, ref waitForAnalysisCompletion, ref averageTestsPerformed, ref analysisStatus,
                                    -1, false, default(DateTime), default(DateTime), -1, true,
                                    antibiogramMinimumNumberOfIsolates, antibiogramMinimumPercentageOfIsolates, antibiogramUseNonResistantStatistics, AMR_PenicillinStudy.None);
                            }
                            finally
                            {
                                if (Laboratory.UseDynamicBreakpoints && Laboratory.AMR_EngineConfig != null)
                                {
                                    Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = preservedUseIntrinsicResistanceRules;
                                }
                            }
                        }
                    }
                    finally
                    {
                        s_batchMode = preservedBatchMode; // Restore original value
                    }
                }

                //  create tables and graphs

                if (!CancelAnalysis)
                {
                    // The document is built only when neither the file replacement nor the
                    // analysis set CancelAnalysis.
                    ReportSummaryProgressMessage?.Invoke(Resources.GeneratingTheMicrosoftWordDocument);
                    GenerateAntibiogramWordDocument(wordDocumentOutputFileInfo);
                }
            }

            /// <summary>
            /// Runs the report without a user interface from command-line arguments. If the
            /// configuration file cannot be found or read, it returns without producing anything
            /// and without closing the application. Relative export and data paths are resolved
            /// against the current output and data folders. When terminateSystemOnError is true,
            /// the application is closed afterwards, with exit code 1 and an error message if the
            /// export file does not exist.
            /// </summary>
            public static void GenerateReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError = true)
            {
                //  commandLineArguments[2] - Configuration file path
                //  commandLineArguments[3] - Export file path
                //  commandLineArguments[4+] - Data files

                //  get configuration file path - and try absolute, then with expected application folder link
                string userSpecifiedConfigurationFileName = DatabaseHelper.NullSafeString(commandLineArguments[2]).Replace("\"", string.Empty);
                // A rooted path must exist as given; otherwise the name is tried under
                // s_applicationConfigPath. Quotes were stripped from the argument above, so a
                // quoted path still matches.
                if (((Path.IsPathRooted(userSpecifiedConfigurationFileName)) && File.Exists(userSpecifiedConfigurationFileName)) || File.Exists(s_applicationConfigPath + userSpecifiedConfigurationFileName))
                {
                    //  we found a configuration file, so read it
                    //  store in Laboratory.
                    if (Path.IsPathRooted(userSpecifiedConfigurationFileName))
                    {
                        // Only the file name is stored, so D:\Cfg\lab.cfg becomes lab.cfg.
                        Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(userSpecifiedConfigurationFileName));
                    }
                    else
                    {
                        Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(s_applicationConfigPath + userSpecifiedConfigurationFileName));
                    }

                    //  read config file (no prompts in batch mode)
                    if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                    {
                        //  get export file path
                        string userSpecifiedExportFileName = DatabaseHelper.NullSafeString(commandLineArguments[3]).Replace("\"", string.Empty);
                        if (!Path.IsPathRooted(userSpecifiedExportFileName))
                        {
                            userSpecifiedExportFileName = s_applicationOutputPathCurrent + userSpecifiedExportFileName;
                        }

                        //  get data export path(s)
                        List<string> userSpecifiedDataFilenames = new List<string>();
                        // Every argument from index 4 to the end is a data file; with only four
                        // arguments the list stays empty.
                        for (int parameterIndex = 4; parameterIndex <= commandLineArguments.Count() - 1; parameterIndex++)
                        {
                            string dataFileName = DatabaseHelper.NullSafeString(commandLineArguments[parameterIndex]).Replace("\"", string.Empty);
                            if (!Path.IsPathRooted(dataFileName))
                            {
                                dataFileName = s_applicationDataPathCurrent + dataFileName;
                            }
                            userSpecifiedDataFilenames.Add(dataFileName);
                        }

                        //  setup input and output data files
                        FileNameInfo[] inputDataFiles = new FileNameInfo[1];
                        // The array starts with one default element, so the user's data files
                        // occupy indices 1 upward; two data files give an array of length 3.
                        inputDataFiles = inputDataFiles.Concat(userSpecifiedDataFilenames.Select(_ => new FileNameInfo(_)).ToArray()).ToArray();

                        // The directory keeps a trailing separator because the path and file name
                        // are later joined by plain concatenation.
                        AnalysisExportFiles analysisExportFiles = new AnalysisExportFiles()
                        {
                            OutputFileFormat = DataFileFormats.Word,
                            NumExportFiles = 1,
                            FirstExportFilePath = Path.GetDirectoryName(userSpecifiedExportFileName) + Path.DirectorySeparatorChar,          //  remove file name
                            FirstExportFileName = Path.GetFileName(userSpecifiedExportFileName),
                        };
                        // Uses the standard report from the template folder, with the default
                        // thresholds and rule settings.
                        GenerateAntibiogramReport(analysisExportFiles, inputDataFiles, ApplicationStandardReportsMacroTemplatePath, ReportFileName);

                        //  close and export information
                        if (terminateSystemOnError)
                        {
                            // Success is judged only by whether the export file exists after the
                            // run.
                            if (File.Exists(userSpecifiedExportFileName))
                            {
                                //  close application
                                CALNEVIO_Main.CloseApplication(string.Empty);
                            }
                            else
                            {
                                //  close application with error code
                                s_batchModeExitCode = 1;
                                // The exit code is set before the application closes so that the
                                // failed run is reported to the calling process.
                                CALNEVIO_Main.CloseApplication(Resources.ThereWasAnErrorDuringTheConversion);
                            }
                        }
                    }
                }
            }

            //  word
            private static void GenerateAntibiogramWordDocument(AnalysisExportFiles wordDocumentOutputFileInfo)
            {
                // Creates the Word file and sets the default font, then adds the title page, the
                // antibiogram section and page numbers, each skipped once CancelAnalysis is set.
                // The finally block saves only when nothing was cancelled. It always disposes the
                // document and cleans up Word whenever a document object was created, and offers
                // to open the file only outside batch mode.
                ReportProgress?.Invoke(true, Resources.CreatingTheDocumentTemplate, -1);

                WordprocessingDocument wordDoc = null;
                try
                {
                    //  create document
                    if ((!WordLibrary.CompatibleMicrosoftWordAvailable) || (!WordLibrary.CreateDocument(ref wordDoc, wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName)))
                    {
                        CancelAnalysis = true;
                    }
                    else
                    {
                        //  ensure document parts for everything
                        EnsureDocumentParts(wordDoc);

                        //  update styles for font name and size
                        {
                            // Every step is null-conditional, so a document without a styles part
                            // or default run properties keeps its existing fonts.
                            var runPropertiesBaseStyle = wordDoc.MainDocumentPart.StyleDefinitionsPart?.Styles?.DocDefaults?.RunPropertiesDefault?.RunPropertiesBaseStyle;
                            if (runPropertiesBaseStyle != null)
                            {
                                runPropertiesBaseStyle.RunFonts = new RunFonts()
                                {
                                    Ascii = s_analysisReportsFont.TheFontName,
                                    HighAnsi = s_analysisReportsFont.TheFontName,
                                    ComplexScript = s_analysisReportsFont.TheFontName,
                                };

                                // Word font sizes are stored in half-points, so the point size is
                                // doubled and rounded. For example, 10 points gives "20", and
                                // 10.25 points gives 20.5, which Math.Round rounds to the even
                                // value, giving "20".
                                string formattedDefaultFontSize = ((int)Math.Round(s_analysisReportsFont.TheFontSize * 2)).ToString();
                                runPropertiesBaseStyle.FontSize = new FontSize() { Val = formattedDefaultFontSize };
                                runPropertiesBaseStyle.FontSizeComplexScript = new FontSizeComplexScript() { Val = formattedDefaultFontSize };
                            }
                        }

                        //  add title page
                        if (!CancelAnalysis)
                        {
                            AddTitlePage(1, Resources.AntibiogramReport, ApplicationStandardReportsMacroTemplatePath + CalnevioLogoFileName, wordDoc);
                        }

                        //  add tables and graphs
                        if (!CancelAnalysis)
                        {
                            ExtendedAntibiogramSection(wordDoc);
                        }

                        //  add page numbers at the bottom of each section (section 1 - is tables and not landscape)
                        if (!CancelAnalysis)
                        {
                            ReportProgress?.Invoke(true, Resources.FinalizingDocument, -1);
                            AddPageNumbers(wordDoc, 1);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Setting CancelAnalysis makes the finally block skip saving and the open
                    // prompt before the exception propagates.
                    CancelAnalysis = true;
                    throw ex;
                }
                finally
                {
                    //  save and close the document
                    if (wordDoc != null)
                    {
                        // A cancelled document is disposed without its main document part being
                        // saved.
                        if (!CancelAnalysis)
                        {
                            ReportProgress?.Invoke(true, Resources.CreatingOutputFile, -1);
                            wordDoc.MainDocumentPart?.Document?.Save();
                        }

                        //  release resources
                        ReportProgress?.Invoke(true, Resources.FreeingSystemResources, -1);
                        // The package is disposed before Word is cleaned up and before the open
                        // prompt, so the file is closed when the user opens it.
                        wordDoc.Dispose();

                        //  shutdown word!
                        WordLibrary.CleanupWord();

                        // The prompt appears only in interactive mode. The full path is the
                        // directory, which ends in a separator, joined to the file name.
                        if ((!CancelAnalysis) && (!s_batchMode))
                        {
                            WordLibrary.AskOpenWordFile(wordDocumentOutputFileInfo.FirstExportFilePath + wordDocumentOutputFileInfo.FirstExportFileName);
                        }
                    }
                }
            }

            //------------------------------------------------------------------------------------------

            private static void ExtendedAntibiogramSection(WordprocessingDocument wordDoc)
            {
                // Adds a landscape section and fills it with antibiograms. Nothing is added unless
                // the organism field is present, and each stratification is added only when its
                // own field is present. Each stratification first writes its filtered table and
                // legend files and then reads them into tables, so each Generate call must stay
                // before its AddTableFromFile calls.
                ReportProgress?.Invoke(true, "Generating antibiograms", -1);

                AddSection(wordDoc, PageOrientationValues.Landscape, false);

                //  all data - antibiogram count section
                if (MinimumFieldsPresent(wordDoc, CommonFields.Microbiology.Organism))
                {
                    NoStratification();
                    // Antibiogram tables and their legends use two different fixed flag patterns
                    // for AddTableFromFile; the key organism tables at the end differ from the
                    // antibiogram tables only in the last flag.
                    AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveNoStratification, "Gram-positive antibiogram", false, false, true, false, true, false);
                    AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveNoStratificationLegend, "Gram-positive antibiotics", true, true, false, false, false, false);
                    AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeNoStratification, "Gram-negative antibiogram", false, false, true, false, true, false);
                    AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeNoStratificationLegend, "Gram-negative antibiotics", true, true, false, false, false, false);

                    //  laboratory section
                    if (MinimumFieldsPresent(wordDoc, CommonFields.Hidden.Laboratory))
                    {
                        ByLaboratory();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByLaboratory, "Gram-positive antibiogram, by laboratory", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByLaboratoryLegend, "Gram-positive antibiogram, by laboratory antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByLaboratory, "Gram-negative antibiogram, by laboratory", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByLaboratoryLegend, "Gram-negative antibiogram, by laboratory antibiotics", true, true, false, false, false, false);
                    }

                    //  by sex
                    if (MinimumFieldsPresent(wordDoc, CommonFields.Origin.Sex))
                    {
                        BySex();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveBySex, "Gram-positive antibiogram, by sex", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveBySexLegend, "Gram-positive antibiogram, by sex antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeBySex, "Gram-negative antibiogram, by sex", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeBySexLegend, "Gram-negative antibiogram, by sex antibiotics", true, true, false, false, false, false);
                    }

                    //  age group
                    if (MinimumFieldsPresent(wordDoc, CommonFields.Origin.Age))
                    {
                        ByAgeGroup();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByAgeGroup, "Gram-positive antibiogram, by age group", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByAgeGroupLegend, "Gram-positive antibiogram, by age group antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByAgeGroup, "Gram-negative antibiogram, by age group", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByAgeGroupLegend, "Gram-negative antibiogram, by age group antibiotics", true, true, false, false, false, false);
                    }

                    //  location type
                    if (MinimumFieldsPresent(wordDoc, CommonFields.Location.WardType))
                    {
                        ByLocationType();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByLocationType, "Gram-positive antibiogram, by location type", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByLocationTypeLegend, "Gram-positive antibiogram, by location type antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByLocationType, "Gram-negative antibiogram, by location type", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByLocationTypeLegend, "Gram-negative antibiogram, by location type antibiotics", true, true, false, false, false, false);
                    }

                    //  specimen type
                    if (MinimumFieldsPresent(wordDoc, CommonFields.Specimen.SpecimenType))
                    {
                        BySpecimenType();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveBySpecimenType, "Gram-positive antibiogram, by specimen type", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveBySpecimenTypeLegend, "Gram-positive antibiogram, by specimen type antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeBySpecimenType, "Gram-negative antibiogram, by specimen type", false, false, true, false, true, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeBySpecimenTypeLegend, "Gram-negative antibiogram, by specimen type antibiotics", true, true, false, false, false, false);
                    }

                    //  specific bugs
                    AddTableFromFile(wordDoc, LocalTableInfo.Staph_aureus, "%RIS for S. aureus", false, false, true, false, true, true);
                    // The E. coli and S. pneumoniae tables, like the S. aureus table before them,
                    // are added whenever the organism field is present, and no
                    // GenerateAntibiogramFile call precedes them in this method.
                    AddTableFromFile(wordDoc, LocalTableInfo.Esch_coli, "%RIS for E. coli", false, false, true, false, true, true);
                    AddTableFromFile(wordDoc, LocalTableInfo.Strep_pneumoniae, "%RIS for S. pneumoniae", false, false, true, false, true, true);
                }
            }

            /// <summary>
            /// Each call reads one percent-susceptible analysis output file from the temporary
            /// folder and writes a filtered table file and a legend file there, first for
            /// Gram-positive and then for Gram-negative organisms. The last argument is false here
            /// and true for every stratified version below.
            /// </summary>
            private static void NoStratification()
            {
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveNoStratification.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveNoStratification.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveNoStratificationLegend.FileName, false);
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeNoStratification.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeNoStratification.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeNoStratificationLegend.FileName, false);
            }
            /// <summary>
            /// Follows the same pattern as NoStratification, using the by-laboratory files and
            /// setting the last argument to true; the other By methods differ only in which files
            /// they name.
            /// </summary>
            private static void ByLaboratory()
            {
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveByLaboratory.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByLaboratory.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByLaboratoryLegend.FileName, true);
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeByLaboratory.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByLaboratory.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByLaboratoryLegend.FileName, true);
            }
            private static void BySex()
            {
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveBySex.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveBySex.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveBySexLegend.FileName, true);
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeBySex.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeBySex.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeBySexLegend.FileName, true);
            }
            private static void ByAgeGroup()
            {
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveByAgeGroup.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByAgeGroup.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByAgeGroupLegend.FileName, true);
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeByAgeGroup.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByAgeGroup.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByAgeGroupLegend.FileName, true);
            }
            private static void ByLocationType()
            {
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveByLocationType.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByLocationType.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByLocationTypeLegend.FileName, true);
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeByLocationType.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByLocationType.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByLocationTypeLegend.FileName, true);
            }
            private static void BySpecimenType()
            {
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveBySpecimenType.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveBySpecimenType.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveBySpecimenTypeLegend.FileName, true);
                GenerateAntibiogramFile(TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeBySpecimenType.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeBySpecimenType.FileName, TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeBySpecimenTypeLegend.FileName, true);
            }

            private partial class LocalAnalysisOutputFiles
            {
                public partial class Tables
                {
                    public partial class PercentSusceptible
                    {
                    }
                }
            }
        }
    }
}
