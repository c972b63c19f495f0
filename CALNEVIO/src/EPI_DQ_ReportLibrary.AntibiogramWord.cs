/*
 * Builds Word report content for the country-profile and antibiogram reports from analysis results
 * held in shared Globals state and in temporary files. AddProfileDefinitionAndStatisticsTable
 * fills a table with one row per organism. Each row lists the organism's primary profile drugs and
 * a value read from a temporary session file. The antibiogram path runs in a fixed order.
 * GenerateReportBatchMode resolves the command-line paths and loads the configuration, and
 * GenerateAntibiogramReport runs the QUICK_ANALYSIS macro with its output redirected to the
 * temporary folder. GenerateAntibiogramWordDocument then builds the document, turning those
 * temporary files into filtered tables one stratification at a time, and Globals.CancelAnalysis is
 * the shared stop flag that failing steps set and later steps check.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml.Packaging;
using TorroTec;

namespace CALNEVIO
{
    partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        #region "Word Functions"

        #region "COUNTRY PROFILE MODULE REPORTS"
        // ----------------------------------------------------
        // CATEGORY: COUNTRY PROFILES MODULE REPORTS
        // ----------------------------------------------------

        protected static void AddProfileDefinitionAndStatisticsTable(WordprocessingDocument wordDoc, List<Tuple<string, int, SessionFile>> orgAndProfileInfo)
        {
            // Builds a header row plus one row per tuple: Item1 is the organism code, Item2 is the
            // index of its profile in the Globals profile arrays, and Item3 is the session file
            // whose text fills the last column.
            Table currentTable;
            TableRow tableRow;

            int numRowsInTable;

            // The extra row is the header, so 5 organisms give a 6-row table; an empty list still
            // yields a table holding only the header row.
            numRowsInTable = orgAndProfileInfo.Count + 1;

            int numColumnsInTable = 4;
            currentTable = AddEmptyTable(wordDoc, numRowsInTable, numColumnsInTable);
            SetTableAlignment(currentTable, JustificationValues.Left);

            // Row and column indices are 1-based here. The loop includes row 1, so the header
            // cells of columns 2 and 4 are centred too, while columns 1 and 3 keep their default
            // alignment.
            for (var aRow = 1; aRow <= numRowsInTable; ++aRow)
            {
                SetCellAlignment(GetTableCell(currentTable, aRow, 2), JustificationValues.Center);
                SetCellAlignment(GetTableCell(currentTable, aRow, 4), JustificationValues.Center);
            }

            tableRow = GetTableRow(currentTable, 1);
            // Header texts are written at 7 pt, the same size as the body cells below, before the
            // whole row is bolded, shaded and marked as the header row.
            SetCellText(tableRow, 1, TorroTec.TorroTec_Resources.Resources.Organism, true, 7.0f);
            SetCellText(tableRow, 2, TorroTec.TorroTec_Resources.Resources.NumberOfAntibiotics, true, 7.0f);
            SetCellText(tableRow, 3, TorroTec.TorroTec_Resources.Resources.Antibiotics, true, 7.0f);
            SetCellText(tableRow, 4, "Number of isolates tested against all antimicrobials (%)", true, 7.0f);
            SetRowBold(tableRow, true);
            SetRowShading(tableRow, "FFFF99");
            SetRowHeader(tableRow);
            // Row 1 holds the header, so incrementing before use puts the first organism in row 2
            // and the nth in row n + 1, which matches numRowsInTable.
            var orgRowCount = 1;
            foreach (var anOrganismAndProfileName in orgAndProfileInfo)
            {
                orgRowCount++;
                var profileDrugCount = new List<string>();
                // Based on the organism from the current row,
                // get the drugs from the profile of that organism

                for (var aDrug = 1; aDrug <= Globals.s_numProfileDrugsPrimary[anOrganismAndProfileName.Item2]; ++aDrug)
                {
                    // Drug slots run from 1 to the profile's primary drug count. Each slot of
                    // s_profileDrugs holds an index into s_labDrugs whose DrugName is listed, so a
                    // profile with three primary drugs shows "A, B, C" in column 3 and "3" in
                    // column 2.
                    profileDrugCount.Add(Globals.s_labDrugs[Globals.s_profileDrugs[anOrganismAndProfileName.Item2, aDrug]].DrugName);
                }
                // With a count of zero or less the loop above adds nothing, so the resource
                // message becomes the only text of column 3, while column 2 still shows the raw
                // count, for example "0".
                if (Globals.s_numProfileDrugsPrimary[anOrganismAndProfileName.Item2] <= 0)
                {
                    profileDrugCount.Add(TorroTec.TorroTec_Resources.Resources.NoAntibioticsHaveBeenDefinedForThisPanel);
                }

                TableRow rowToAddToTable = GetTableRow(currentTable, orgRowCount);
                // The organism code is translated first and the translated name is then formatted
                // for display.
                var formattedOrgName = Misc.FormatOrganismName(DynamicTranslator.Organism(anOrganismAndProfileName.Item1));
                SetCellText(rowToAddToTable, 1, formattedOrgName, false, 7.0f);
                SetCellText(rowToAddToTable, 2, Globals.s_numProfileDrugsPrimary[anOrganismAndProfileName.Item2].ToString(), false, 7.0f);
                SetCellText(rowToAddToTable, 3, string.Join(", ", profileDrugCount), false, 7.0f);
                // The value for column 4 comes from the session file in the temporary files
                // folder. Its whole text is trimmed and passed through String_Ext.Unquote; when
                // the file is absent, the no-results message is shown instead.
                if (File.Exists(Globals.TemporaryFilesPath + anOrganismAndProfileName.Item3.FileName))
                {
                    SetCellText(rowToAddToTable, 4, String_Ext.Unquote((File.ReadAllText(Globals.TemporaryFilesPath + anOrganismAndProfileName.Item3.FileName).Trim())), false, 7.0f);
                }
                else
                {
                    SetCellText(rowToAddToTable, 4, TorroTec.TorroTec_Resources.Resources.NoResultsFound, false, 7.0f);
                }
            }
        }
        #endregion "COUNTRY PROFILE MODULE REPORTS"
        #endregion "Word Functions"

        #region "ANTIBIOGRAM REPORT"
        public partial class AntibiogramWord
        {
            /// <summary>
            /// Name of the report macro file; batch mode passes it as reportName, with the standard
            /// reports template folder as its path.
            /// </summary>
            public static string ReportFileName { get; private set; } = "3. Antibiogram (Word).rpt";
            /// <summary>
            /// Logo image looked up in the standard reports template folder and placed on the title
            /// page.
            /// </summary>
            private const string CalnevioLogoFileName = "CALNEVIO_Logo.png";
            public static void GenerateAntibiogramReport(AnalysisExportFiles wordDocumentOutputFileInfo, FileNameInfo[] inputDataFiles, string reportPath, string reportName, int antibiogramMinimumNumberOfIsolates = 20, int antibiogramMinimumPercentageOfIsolates = 20, bool antibiogramUseNonResistantStatistics = false, bool antibiogramUseIntrinsicResistanceRules = false)
            {
                // Runs the antibiogram analysis and then builds the Word file. The isolate-count
                // and percentage thresholds and the non-resistant flag go straight to the macro
                // run, while the intrinsic-resistance flag temporarily overrides the laboratory's
                // AMR engine setting.
                bool fileExists;

                // Make sure we can write to the specified output files
                fileExists = false;
                // If the output document already exists it is handed to ReplaceFile, which
                // receives whether batch mode is off. A refusal sets CancelAnalysis, which skips
                // both the analysis and the document build below.
                if (modDatabaseTools.FileExists(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, false, ref fileExists))
                {
                    if (!FileHelper.ReplaceFile(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, !Globals.s_batchMode))
                    {
                        Globals.CancelAnalysis = true;
                    }
                }

                AnalysisExportFiles analysisOutputFileInfo = new AnalysisExportFiles();
                ReportComponent[] optionalReportComponents = new ReportComponent[2]; // Indicices 0 = application path (not used), 1 = report path
                bool[] inclusionOptions = new bool[2]; // Indicies 0 = reserved for indices in optionalReportComponents,
                                                       //          1 = component to include in the report
                optionalReportComponents[1].ComponentFilePath = reportPath;
                optionalReportComponents[1].ComponentFileName = reportName;
                // Marks report component 1, built from reportPath and reportName, as included in
                // the macro run.
                inclusionOptions[1] = true;

                var existingBatchMode = Globals.s_batchMode; // We can't create Word Docs unless Globals.s_batchMode = False, 
                                                             //however we want to avoid the windowForms dialog, so restore 
                                                             //existingBatchmode after the report runs (for WHONETplayer)
                var existingOutputPath = Globals.s_applicationOutputPathCurrent; // the report's macros write to the temporary files folder
                // Two nested try/finally blocks restore shared state. The inner one puts back the
                // intrinsic-resistance setting and the outer one the output path and batch mode,
                // so an exception from the macro run still leaves the globals as the caller had
                // them.
                try
                {
                    Globals.s_batchMode = true;
                    // Redirecting the current output path makes the analysis write into the
                    // temporary files folder, which is the folder the Word-building helpers below
                    // read from.
                    Globals.s_applicationOutputPathCurrent = Globals.TemporaryFilesPath;
                    // Checked here because the file-replacement step above may already have
                    // cancelled the run.
                    if (!Globals.CancelAnalysis)
                    {
                        //Initialize the analysis variables
                        modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

                        //Initialize SaTScan statistics
                        Globals.s_saTScanClusterCount = 0;
                        var existingIntrinsicResistanceStatus = false;
                        // The override only applies when dynamic breakpoints and an AMR engine
                        // configuration are in use. The same condition guards the restore in the
                        // finally block, so the saved value is only written back when it was
                        // actually captured.
                        if (Globals.Laboratory.UseDynamicBreakpoints && Globals.Laboratory.AMR_EngineConfig != null)
                        {
                            existingIntrinsicResistanceStatus = Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules;
                            Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = antibiogramUseIntrinsicResistanceRules;
                        }
                        try
                        {
                            // Public method to launch a macro analysis call, returns the LIS file name and the full QUICK_ANALYSIS.RPT name and path.
                            // It launches the macro without running the Quick Analysis reports. Requires passing the name of the QUICK_ANALYSIS
                            // macro report used as pass in argument.
                            var macroName = "QUICK_ANALYSIS";
                            // In order to limit the LIS tests that are found to only those used for antibiogram 
                            // generation we need to pass the criteria to attempt to limit the tests analyzed
                            // pass the generic drug class (etc...).
                            // It is nothing. Therefore, only generic tests will be found.
                            var analysisCriteria = new Criteria[1];
                            // These settings are held in locals because ReadRunReport takes them
                            // by reference.
                            OutputModes passedInOutputMode = OutputModes.NotSet;
                            var ignoreQualityControl = true;// This call of the analysis engine should ignore the collected qc data values
                            var retainDataFromFilesBeingRun = true;  // This call of the analysis engine shouldN'T ignore the qc data values from the files
                            var analysisSection = 0;
                            var analysisReportFile = reportName;
                            var testLab = -1;
                            var useDateCriteria = false;
                            var antiboigramMinNumberOfIsolates = antibiogramMinimumNumberOfIsolates;
                            var Antibiogram_minimumPercentageOfIsolates = antibiogramMinimumPercentageOfIsolates;
                            var antibiogramAddNonResistantToTotal = antibiogramUseNonResistantStatistics;
                            // Runs QUICK_ANALYSIS over inputDataFiles with the antibiogram
                            // thresholds. The ref locals may be updated by the call, but nothing
                            // after it reads them; only CancelAnalysis is consulted afterwards.
                            modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref macroName, ref reportPath, analysisReportFile, ref optionalReportComponents, ref inclusionOptions, ref inputDataFiles, ref analysisCriteria, ref passedInOutputMode, ref analysisOutputFileInfo, ref ignoreQualityControl, ref retainDataFromFilesBeingRun, ref analysisSection, testLab, useDateCriteria, new DateTime(), new DateTime(), -1, true, antiboigramMinNumberOfIsolates, Antibiogram_minimumPercentageOfIsolates, antibiogramAddNonResistantToTotal);
                        }
                        finally
                        {
                            if (Globals.Laboratory.UseDynamicBreakpoints && Globals.Laboratory.AMR_EngineConfig != null)
                            {
                                Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = existingIntrinsicResistanceStatus;
                            }
                        }
                    }
                }
                finally
                {
                    // Restored before the document is built, so GenerateAntibiogramWordDocument
                    // sees the caller's batch mode, which decides whether the user is offered to
                    // open the finished file.
                    Globals.s_applicationOutputPathCurrent = existingOutputPath;
                    Globals.s_batchMode = existingBatchMode;
                }
                // A cancellation from the replacement check or from the analysis skips document
                // creation entirely.
                if (!Globals.CancelAnalysis)
                {
                    // Build the Word document
                    ReportSummaryProgressMessage?.Invoke(TorroTec.TorroTec_Resources.Resources.GeneratingTheMicrosoftWordDocument);
                    // Writes to the same export path that was checked for replacement at the start
                    // of this method.
                    GenerateAntibiogramWordDocument(wordDocumentOutputFileInfo);
                }
            }

            public static void GenerateReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError = true)
            {
                // Reads arguments by position: index 2 is the configuration file, index 3 the Word
                // output file, and index 4 onwards the data files. Indices 0 and 1 are not read
                // here, and double quotes are stripped from every value that is used.
                var baseDataFilePath = DatabaseHelper.NullSafeString(commandLineArguments[2]).Replace(@"""", string.Empty);
                // A rooted path is accepted when it exists, and any path is also tried relative to
                // the configuration folder, so "lab.cfg" resolves to s_applicationConfigPath +
                // "lab.cfg". When neither exists, the method returns without running anything or
                // closing the application.
                if ((Path.IsPathRooted(baseDataFilePath) && File.Exists(baseDataFilePath)) || File.Exists(Globals.s_applicationConfigPath + baseDataFilePath))
                {
                    if (Path.IsPathRooted(baseDataFilePath))
                    {
                        // ReadConfigurationFile reads from the configuration folder: a full path names its own folder
                        Globals.s_applicationConfigPath = Path.GetDirectoryName(Path.GetFullPath(baseDataFilePath)) + Path.DirectorySeparatorChar;
                        Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(baseDataFilePath));
                    }
                    else
                    {
                        // For a relative name the configuration folder stays as it is, and only
                        // the file-name part is stored.
                        Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + baseDataFilePath));
                    }
                    // If the configuration fails to load, the method also ends silently, without a
                    // report, an exit code or a close call.
                    if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                    {
                        var wordDoc = DatabaseHelper.NullSafeString(commandLineArguments[3]).Replace(@"""", string.Empty);
                        // The output path is resolved only after the configuration is read, so a
                        // relative name uses the output folder as it stands once the configuration
                        // is loaded.
                        if (!Path.IsPathRooted(wordDoc))
                        {
                            wordDoc = Globals.s_applicationOutputPathCurrent + wordDoc;
                        }
                        var inputFiles = new List<string>();
                        // With only four arguments the loop does not run and the analysis receives
                        // no data files. Relative data paths are resolved against the current data
                        // folder.
                        for (var i = 4; i <= commandLineArguments.Count() - 1; ++i)
                        {
                            var dataPath = DatabaseHelper.NullSafeString(commandLineArguments[i]).Replace(@"""", string.Empty);
                            if (!Path.IsPathRooted(dataPath))
                            {
                                dataPath = Globals.s_applicationDataPathCurrent + dataPath;
                            }
                            inputFiles.Add(dataPath);
                        }

                        // The array starts with one default element, so after combining, index 0
                        // holds that element and the data files occupy indices 1 onwards; two data
                        // files give an array of length 3.
                        FileNameInfo[] inputDataFileInfo = new FileNameInfo[1];
                        var combinedFileList = new List<FileNameInfo>();
                        combinedFileList.AddRange(inputDataFileInfo);
                        combinedFileList.AddRange(inputFiles.Select(f => new FileNameInfo(f)));
                        inputDataFileInfo = combinedFileList.ToArray();

                        // The output folder keeps a trailing separator because later code joins
                        // FirstExportFilePath and FirstExportFileName by plain string
                        // concatenation.
                        GenerateAntibiogramReport(new AnalysisExportFiles {
                            OutputFileFormat = DataFileFormats.Word, 
                            NumExportFiles = 1, 
                            FirstExportFilePath = Path.GetDirectoryName(wordDoc) + System.IO.Path.DirectorySeparatorChar, 
                            FirstExportFileName = Path.GetFileName(wordDoc)
                        }, inputDataFileInfo, Globals.ApplicationStandardReportsMacroTemplatePath, ReportFileName);

                        // Notify the calling application of the results
                        if (terminateSystemOnError)
                        {
                            // Success is judged only by whether the output file exists afterwards;
                            // a missing file sets exit code 1 before closing with the conversion
                            // error message. When terminateSystemOnError is false, neither branch
                            // runs and the caller has to check the file itself.
                            if (File.Exists(wordDoc))
                            {
                                CALNEVIO_Main.CloseApplication(string.Empty);
                            }
                            else
                            {
                                Globals.s_batchModeExitCode = 1; // General failure
                                CALNEVIO_Main.CloseApplication(TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringTheConversion);
                            }
                        }
                    }
                }
            }

            private static void GenerateAntibiogramWordDocument(AnalysisExportFiles wordDocumentOutputFileInfo)
            {
                // Builds the document in order: title page, antibiogram section, then page
                // numbers. CancelAnalysis is checked before each step so that one failure stops
                // the rest, and saving, disposal and Word cleanup happen in the finally block.
                ReportProgress?.Invoke(true, TorroTec.TorroTec_Resources.Resources.CreatingTheDocumentTemplate, -1);

                // create the word document
                WordprocessingDocument wordDoc = null;
                try
                {
                    var wordTemplatePath = AnalysisOutputFiles.Tables.Placeholder.FileName;
                    // Cancels when no compatible Word is available or the document cannot be
                    // created at the export path. Short-circuiting means CreateDocument is not
                    // called at all in the first case.
                    if (!WordLibrary.CompatibleMicrosoftWordAvailable || !WordLibrary.CreateDocument(ref wordDoc, wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName))
                    {
                        Globals.CancelAnalysis = true;
                    }
                    else
                    {
                        // Document parts are ensured before the styles are read. The
                        // null-conditional chain below still tolerates a missing run-property base
                        // style, in which case the default formatting is left as it is.
                        EnsureDocumentParts(wordDoc);

                        // Set document default formatting
                        var rpdBaseStyle = wordDoc.MainDocumentPart.StyleDefinitionsPart?.Styles?.DocDefaults?.RunPropertiesDefault?.RunPropertiesBaseStyle;
                        if (rpdBaseStyle != null)
                        {
                            rpdBaseStyle.RunFonts = new RunFonts
                            {
                                Ascii = Globals.s_analysisReportsFont.TheFontName,
                                HighAnsi = Globals.s_analysisReportsFont.TheFontName,
                                ComplexScript = Globals.s_analysisReportsFont.TheFontName
                            };
                            // Word font sizes are in half-points, so the point size is doubled and
                            // rounded: 10 pt gives "20" and 10.5 pt gives "21". For 10.25 pt the
                            // doubled value is 20.5, which Math.Round rounds to the even value,
                            // "20".
                            var fontSize = ((int)Math.Round(Globals.s_analysisReportsFont.TheFontSize * 2)).ToString();
                            rpdBaseStyle.FontSize = new FontSize { Val = fontSize };
                            rpdBaseStyle.FontSizeComplexScript = new FontSizeComplexScript { Val = fontSize };
                        }

                        // Title page for the report
                        if (!Globals.CancelAnalysis)
                        {
                            // The logo path combines the standard reports template folder with the
                            // logo file name.
                            AddTitlePage(1, TorroTec.TorroTec_Resources.Resources.AntibiogramReport, Globals.ApplicationStandardReportsMacroTemplatePath + CalnevioLogoFileName, wordDoc, false);
                        }
                        if (!Globals.CancelAnalysis)
                        {
                            ExtendedAntibiogramSection(wordDoc);
                        }
                        if (!Globals.CancelAnalysis)
                        {
                            // Final formating of the report
                            ReportProgress?.Invoke(true, TorroTec.TorroTec_Resources.Resources.FinalizingDocument, -1);
                            AddPageNumbers(wordDoc, 1);
                        }
                    }
                }
                catch (Exception exceptObj)
                {
                    // The flag is set before rethrowing, so the finally block skips saving and the
                    // open prompt but still disposes the document.
                    Globals.CancelAnalysis = true;
                    // Don't swallow errors in function calls!
                    throw exceptObj;
                }
                finally
                {
                    // This block runs on success, on cancellation and on exceptions alike. The
                    // document is saved only when nothing has cancelled, but it is always
                    // disposed, followed by WordLibrary.CleanupWord.
                    if (wordDoc != null)
                    {
                        if (!Globals.CancelAnalysis)
                        {
                            ReportProgress?.Invoke(true, TorroTec.TorroTec_Resources.Resources.CreatingOutputFile, -1);
                            // Only the main document part is saved explicitly before the package
                            // is disposed below.
                            wordDoc.MainDocumentPart?.Document?.Save();
                        }

                        ReportProgress?.Invoke(true, TorroTec.TorroTec_Resources.Resources.FreeingSystemResources, -1);
                        wordDoc.Dispose();
                        WordLibrary.CleanupWord();

                        // Batch mode here is the caller's value, because GenerateAntibiogramReport
                        // has already restored it.
                        if (!Globals.CancelAnalysis && !Globals.s_batchMode)
                        {
                            WordLibrary.AskOpenWordFile(wordDocumentOutputFileInfo.FirstExportFilePath + wordDocumentOutputFileInfo.FirstExportFileName);
                        }
                    }
                }
            }
            private static void ExtendedAntibiogramSection(WordprocessingDocument wordDoc)
            {
                // Each stratification block first calls its helper, which writes filtered table
                // and legend files for both Gram groups into the temporary folder. The block then
                // adds four tables: the Gram-positive antibiogram and its legend, followed by the
                // Gram-negative antibiogram and its legend.
                ReportProgress?.Invoke(true, "Generating antibiograms", -1);
                // The whole antibiogram section goes into a new landscape section that follows the
                // title page.
                AddSection(wordDoc, DocumentFormat.OpenXml.Wordprocessing.PageOrientationValues.Landscape);

                // Without an organism field nothing is generated, not even the closing summaries.
                // Each stratification is then added only when its own field is present, so data
                // lacking sex or age simply omits those blocks.
                if (MinimumFieldsPresent(wordDoc, new string[] { TorroTec.CommonFields.Microbiology.Organism }))
                {
                    // Antibiogram without stratification
                    NoStratification();
                    AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveNoStratification, "Gram-positive antibiogram");
                    AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveNoStratificationLegend, "Gram-positive antibiotics", true, true, false, false, false, false);
                    AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeNoStratification, "Gram-negative antibiogram");
                    AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeNoStratificationLegend, "Gram-negative antibiotics", true, true, false, false, false, false);

                    // Antibiogram by laboratory
                    if (MinimumFieldsPresent(wordDoc, new string[] { TorroTec.CommonFields.Hidden.Laboratory }))
                    {
                        ByLaboratory();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByLaboratory, "Gram-positive antibiogram, by laboratory");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByLaboratoryLegend, "Gram-positive antibiogram, by laboratory antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByLaboratory, "Gram-negative antibiogram, by laboratory");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByLaboratoryLegend, "Gram-negative antibiogram, by laboratory antibiotics", true, true, false, false, false, false);
                    }

                    // Antibiogram by sex
                    if (MinimumFieldsPresent(wordDoc, new string[] { TorroTec.CommonFields.Origin.Sex }))
                    {
                        BySex();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveBySex, "Gram-positive antibiogram, by sex");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveBySexLegend, "Gram-positive antibiogram, by sex antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeBySex, "Gram-negative antibiogram, by sex");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeBySexLegend, "Gram-negative antibiogram, by sex antibiotics", true, true, false, false, false, false);
                    }

                    // Antibiogram by age group
                    if (MinimumFieldsPresent(wordDoc, new string[] { TorroTec.CommonFields.Origin.Age }))
                    {
                        ByAgeGroup();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByAgeGroup, "Gram-positive antibiogram, by age group");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByAgeGroupLegend, "Gram-positive antibiogram, by age group antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByAgeGroup, "Gram-negative antibiogram, by age group");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByAgeGroupLegend, "Gram-negative antibiogram, by age group antibiotics", true, true, false, false, false, false);
                    }

                    // Antibiogram by location type (Ward)
                    if (MinimumFieldsPresent(wordDoc, new string[] { TorroTec.CommonFields.Location.WardType }))
                    {
                        ByLocationType();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByLocationType, "Gram-positive antibiogram, by location type");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveByLocationTypeLegend, "Gram-positive antibiogram, by location type antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByLocationType, "Gram-negative antibiogram, by location type");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeByLocationTypeLegend, "Gram-negative antibiogram, by location type antibiotics", true, true, false, false, false, false);
                    }

                    // Antibiogram by specimen type
                    if (MinimumFieldsPresent(wordDoc, new string[] { TorroTec.CommonFields.Specimen.SpecimenType }))
                    {
                        BySpecimenType();
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveBySpecimenType, "Gram-positive antibiogram, by specimen type");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramPositiveBySpecimenTypeLegend, "Gram-positive antibiogram, by specimen type antibiotics", true, true, false, false, false, false);
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeBySpecimenType, "Gram-negative antibiogram, by specimen type");
                        AddTableFromFile(wordDoc, LocalTableInfo.GramNegativeBySpecimenTypeLegend, "Gram-negative antibiogram, by specimen type antibiotics", true, true, false, false, false, false);
                    }


                    // Summaries at the end
                    AddTableFromFile(wordDoc, LocalTableInfo.Staph_aureus, "%RIS for S. aureus", false, false, true, false, true, true);
                    // The three %RIS summaries follow all stratifications, are added without a
                    // preceding helper call, and need only the organism field.
                    AddTableFromFile(wordDoc, LocalTableInfo.Esch_coli, "%RIS for E. coli", false, false, true, false, true, true);
                    AddTableFromFile(wordDoc, LocalTableInfo.Strep_pneumoniae, "%RIS for S. pneumoniae", false, false, true, false, true, true);
                }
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

            private static void NoStratification()
            {
                // Reads the Gram-positive and Gram-negative percent-susceptible tables from the
                // temporary folder and writes a filtered table and a legend file for each. The
                // final argument is false here and true in every stratified helper below.
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveNoStratification.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveNoStratification.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveNoStratificationLegend.FileName, false);
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeNoStratification.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeNoStratification.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeNoStratificationLegend.FileName, false);
            }

            private static void ByLaboratory()
            {
                // Same pattern as NoStratification, for the by-laboratory tables, with the final
                // argument true.
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveByLaboratory.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByLaboratory.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByLaboratoryLegend.FileName, true);
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeByLaboratory.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByLaboratory.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByLaboratoryLegend.FileName, true);
            }
            private static void BySex()
            {
                // Same pattern for the by-sex tables of both Gram groups.
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveBySex.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveBySex.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveBySexLegend.FileName, true);
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeBySex.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeBySex.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeBySexLegend.FileName, true);
            }

            private static void ByAgeGroup()
            {
                // Same pattern for the by-age-group tables of both Gram groups.
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveByAgeGroup.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByAgeGroup.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByAgeGroupLegend.FileName, true);
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeByAgeGroup.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByAgeGroup.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByAgeGroupLegend.FileName, true);
            }

            private static void ByLocationType()
            {
                // Same pattern for the by-location-type tables of both Gram groups.
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveByLocationType.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByLocationType.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveByLocationTypeLegend.FileName, true);
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeByLocationType.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByLocationType.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeByLocationTypeLegend.FileName, true);
            }

            private static void BySpecimenType()
            {
                // Same pattern for the by-specimen-type tables of both Gram groups.
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramPositiveBySpecimenType.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveBySpecimenType.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramPositiveBySpecimenTypeLegend.FileName, true);
                WordReportLibrary.GenerateAntibiogramFile(Globals.TemporaryFilesPath + LocalAnalysisOutputFiles.Tables.PercentSusceptible.GramNegativeBySpecimenType.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeBySpecimenType.FileName, Globals.TemporaryFilesPath + LocalFilteredOutputFiles.GramNegativeBySpecimenTypeLegend.FileName, true);
            }
        }
        #endregion ANTIBIOGRAM REPORT
    }
}
