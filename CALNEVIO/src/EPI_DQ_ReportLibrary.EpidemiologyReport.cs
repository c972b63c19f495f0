/*
 * The epidemiology Word reports: EpidemiologyReport (the CALNEVIO report, also run with the
 * antibiogram options of the quick analysis), QUARIVAN_EpidemiologyReport (the same sections in
 * the wording for animals) and CYRETIX_EpidemiologyReport. Like AntibiogramWord, each runs its
 * saved analysis report over the data files with batch mode on, then builds the document from the
 * analysis output: title page, contents, 1 data volume, 2 patient and sample details, 3 organism
 * statistics, 4 antimicrobial statistics, 5 reporting to the WHO and UN, 6 cluster detection,
 * appendix A antibiograms, page numbers. GenerateReportBatchMode takes the
 * configuration file (argument 2), the output document (3) and the data files (4 onward).
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        private const string CalnevioLogoFileName = "CALNEVIO_Logo.png";

        public partial class EpidemiologyReport
        {
            public static string ReportFileName { get; private set; } = "1. Epidemiology report (Word).rpt";

            /// <summary>
            /// Unlike the other two reports, this one always hands RunWordReportAnalysis a value
            /// for the intrinsic resistance flag. That value, false by default, therefore replaces
            /// the AMR engine setting for the run whenever dynamic breakpoints are on and an engine
            /// configuration exists.
            /// </summary>
            public static void GenerateEpidemiologyReport(AnalysisExportFiles wordDocumentOutputFileInfo, FileNameInfo[] inputDataFiles, string reportPath, string reportName, int antibiogramMinimumNumberOfIsolates = 20, int antibiogramMinimumPercentageOfIsolates = 20, bool antibiogramUseNonResistantStatistics = false, bool antibiogramUseIntrinsicResistanceRules = false)
            {
                // The document is built only when the analysis returns true. A refused overwrite
                // or a cancelled run leaves no document.
                if (RunWordReportAnalysis(wordDocumentOutputFileInfo, inputDataFiles, reportPath, reportName, antibiogramMinimumNumberOfIsolates, antibiogramMinimumPercentageOfIsolates, antibiogramUseNonResistantStatistics, antibiogramUseIntrinsicResistanceRules))
                    GenerateEpidemiologyWordDocument(wordDocumentOutputFileInfo, Resources.EpidemiologyReport, true);
            }

            public static void GenerateReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError = true)
            {
                // The lambda passes only the four common arguments, so a batch run always uses 20
                // isolates, 20 percent, resistant statistics and intrinsic resistance rules turned
                // off.
                GenerateWordReportBatchMode(commandLineArguments, terminateSystemOnError, ReportFileName, (output, inputFiles, path, name) => GenerateEpidemiologyReport(output, inputFiles, path, name));
            }
        }

        public partial class QUARIVAN_EpidemiologyReport
        {
            public static string ReportFileName { get; private set; } = "4. QUARIVAN animal health report (Word).rpt";

            /// <summary>
            /// There are no antibiogram options here, so RunWordReportAnalysis gets a null
            /// intrinsic flag and leaves the engine setting as configured. The document is built
            /// with the animal-health title and humanDocument false.
            /// </summary>
            public static void GenerateEpidemiologyReport(AnalysisExportFiles wordDocumentOutputFileInfo, FileNameInfo[] inputDataFiles, string reportPath, string reportName)
            {
                if (RunWordReportAnalysis(wordDocumentOutputFileInfo, inputDataFiles, reportPath, reportName))
                    GenerateEpidemiologyWordDocument(wordDocumentOutputFileInfo, Resources.QUARIVANAnimalHealth, false);
            }

            public static void GenerateReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError = true)
            {
                // The method group already has the four-argument shape the batch helper expects,
                // so no lambda is needed.
                GenerateWordReportBatchMode(commandLineArguments, terminateSystemOnError, ReportFileName, GenerateEpidemiologyReport);
            }
        }

        public partial class CYRETIX_EpidemiologyReport
        {
            public static string ReportFileName { get; private set; } = "6. CYRETIX report (Word).rpt";

            /// <summary>
            /// Uses the same title and humanDocument true as the CALNEVIO report, but keeps the
            /// default antibiogram options and the configured intrinsic resistance setting.
            /// </summary>
            public static void GenerateEpidemiologyReport(AnalysisExportFiles wordDocumentOutputFileInfo, FileNameInfo[] inputDataFiles, string reportPath, string reportName)
            {
                if (RunWordReportAnalysis(wordDocumentOutputFileInfo, inputDataFiles, reportPath, reportName))
                    GenerateEpidemiologyWordDocument(wordDocumentOutputFileInfo, Resources.EpidemiologyReport, true);
            }

            public static void GenerateReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError = true)
            {
                GenerateWordReportBatchMode(commandLineArguments, terminateSystemOnError, ReportFileName, GenerateEpidemiologyReport);
            }
        }

        /// <summary>
        /// Reads the configuration named by argument 2, then makes the report named reportFileName
        /// from the standard reports folder. Relative paths are taken in the configuration, output
        /// and data folders. With terminateSystemOnError the program closes afterwards, with exit
        /// code 1 when no document was written.
        /// </summary>
        private static void GenerateWordReportBatchMode(string[] commandLineArguments, bool terminateSystemOnError, string reportFileName, Action<AnalysisExportFiles, FileNameInfo[], string, string> generateReport)
        {
            // Indexes 2 and 3 are read without a length check, so the array must hold at least
            // four entries. Quotes anywhere in the argument are removed, not only surrounding
            // ones.
            string configurationFile = DatabaseHelper.NullSafeString(commandLineArguments[2]).Replace("\"", string.Empty);
            if (!Path.IsPathRooted(configurationFile))
                configurationFile = Globals.s_applicationConfigPath + configurationFile;
            // A missing configuration returns without closing the application or setting an exit
            // code, even when terminateSystemOnError is true.
            if (!File.Exists(configurationFile))
                return;
            // ReadConfigurationFile reads from the configuration folder: a full path names its own folder
            Globals.s_applicationConfigPath = Path.GetDirectoryName(Path.GetFullPath(configurationFile)) + Path.DirectorySeparatorChar;
            // Only the bare file name is stored; its folder was just made the configuration
            // folder.
            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFile));
            // A failed read also returns before any document or exit code is produced.
            if (!modConfigurationRoutines.ReadConfigurationFile(false, false))
                return;

            // The output argument is resolved only after the configuration is loaded, so a
            // relative name uses the output folder in effect at that point.
            string outputFullName = DatabaseHelper.NullSafeString(commandLineArguments[3]).Replace("\"", string.Empty);
            if (!Path.IsPathRooted(outputFullName))
                outputFullName = Globals.s_applicationOutputPathCurrent + outputFullName;
            // The list starts with one empty entry, so the data files take indexes 1 onward, the
            // same one-based use seen in the component arrays of RunWordReportAnalysis.
            var inputFiles = new List<FileNameInfo>(new FileNameInfo[1]);
            // With no arguments after index 3, only the empty entry is passed on.
            foreach (string argument in commandLineArguments.Skip(4))
            {
                string dataPath = DatabaseHelper.NullSafeString(argument).Replace("\"", string.Empty);
                inputFiles.Add(new FileNameInfo(Path.IsPathRooted(dataPath) ? dataPath : Globals.s_applicationDataPathCurrent + dataPath));
            }

            // The output path is split into folder and name; for example "C:\Out\r.docx" gives
            // FirstExportFilePath "C:\Out\" and FirstExportFileName "r.docx".
            generateReport(new AnalysisExportFiles
            {
                OutputFileFormat = DataFileFormats.Word,
                NumExportFiles = 1,
                FirstExportFilePath = Path.GetDirectoryName(outputFullName) + Path.DirectorySeparatorChar,
                FirstExportFileName = Path.GetFileName(outputFullName)
            }, inputFiles.ToArray(), Globals.ApplicationStandardReportsMacroTemplatePath, reportFileName);

            if (terminateSystemOnError)
            {
                // Success is judged only by whether a file exists at the output path after the
                // run.
                if (File.Exists(outputFullName))
                {
                    CALNEVIO_Main.CloseApplication(string.Empty);
                }
                else
                {
                    // The exit code is set before CloseApplication is called.
                    Globals.s_batchModeExitCode = 1;
                    CALNEVIO_Main.CloseApplication(Resources.ThereWasAnErrorDuringTheConversion);
                }
            }
        }

        /// <summary>
        /// Asks to replace an existing document (not in batch mode), then runs the saved report
        /// with batch mode on, the intrinsic resistance rules of the AMR engine set as given for
        /// the run. False when the run was cancelled.
        /// </summary>
        private static bool RunWordReportAnalysis(AnalysisExportFiles wordDocumentOutputFileInfo, FileNameInfo[] inputDataFiles, string reportPath, string reportName, int antibiogramMinimumNumberOfIsolates = 20, int antibiogramMinimumPercentageOfIsolates = 20, bool antibiogramUseNonResistantStatistics = false, bool? antibiogramUseIntrinsicResistanceRules = null)
        {
            bool fileExists = false;
            // The prompt is shown only outside batch mode. If replacing is refused, the shared
            // cancel flag is set, which skips the analysis below and makes the method return
            // false. This method sets that flag but never clears it.
            if (modDatabaseTools.FileExists(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, false, ref fileExists)
                && !FileHelper.ReplaceFile(wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName, !Globals.s_batchMode))
                Globals.CancelAnalysis = true;

            AnalysisExportFiles analysisOutputFileInfo = new AnalysisExportFiles();
            // Both arrays have two slots but only index 1 is filled, with the saved report's
            // folder and name.
            var reportComponents = new ReportComponent[2];
            var componentSelected = new bool[2];
            reportComponents[1].ComponentFilePath = reportPath;
            reportComponents[1].ComponentFileName = reportName;
            componentSelected[1] = true;

            // The globals changed for the run are saved first so the finally block can put them
            // back.
            bool existingBatchMode = Globals.s_batchMode;
            string existingOutputPath = Globals.s_applicationOutputPathCurrent;
            // The engine setting is touched only when a flag value was given, dynamic breakpoints
            // are on and an engine configuration exists. In every other case,
            // setIntrinsicResistance is false and both changing and restoring the setting are
            // skipped.
            bool setIntrinsicResistance = antibiogramUseIntrinsicResistanceRules.HasValue && Globals.Laboratory.UseDynamicBreakpoints && Globals.Laboratory.AMR_EngineConfig != null;
            bool existingIntrinsicResistanceStatus = setIntrinsicResistance && Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules;
            try
            {
                // Batch mode stays on for the whole run and is restored in finally, even when the
                // analysis throws.
                Globals.s_batchMode = true;
                // the saved report's macros name their outputs "{SessionKey}_<table>.txt"; the
                // sections read them from the temporary files folder
                Globals.s_applicationOutputPathCurrent = Globals.TemporaryFilesPath;
                if (setIntrinsicResistance)
                    Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = antibiogramUseIntrinsicResistanceRules.Value;
                if (!Globals.CancelAnalysis)
                {
                    // Resets the shared analysis globals before the saved report is read and run.
                    modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                    Globals.s_saTScanClusterCount = 0;
                    // These locals are passed by reference, so they hold only starting values that
                    // ReadRunReport may change.
                    string macroName = "QUICK_ANALYSIS";
                    var analysisCriteria = new Criteria[1];
                    OutputModes outputMode = OutputModes.NotSet;
                    bool ignoreQualityControl = true;
                    bool retainDataFromFilesBeingRun = true;
                    int analysisSection = 0;
                    modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref macroName, ref reportPath, reportName, ref reportComponents, ref componentSelected, ref inputDataFiles, ref analysisCriteria, ref outputMode, ref analysisOutputFileInfo, ref ignoreQualityControl, ref retainDataFromFilesBeingRun, ref analysisSection, -1, false, new DateTime(), new DateTime(), -1, true, antibiogramMinimumNumberOfIsolates, antibiogramMinimumPercentageOfIsolates, antibiogramUseNonResistantStatistics);
                }
                // the GLASS files that the sections 5.2 (GLASS tables) and 5.3 (SDG) read, made as the MIMETIA report makes them;
                // the GLASS tables are stratified by sex, so without a SEX field these sections stay empty
                if (!Globals.CancelAnalysis && Globals.s_labDataFields.Skip(1).Any(df => df.dbName == CommonFields.Origin.Sex))
                {
                    var glassFiles = GLASS.Library.MacroPreparation.CreateReportAndMacros(inputDataFiles, GLASS.Library.MacroTemplates.AllMacros);
                    // The RIS and samples files are written to the temporary files folder using
                    // the current calendar year.
                    GLASS.Output.RunExport(inputDataFiles, glassFiles, DateTime.Now.Year, Globals.TemporaryFilesPath + GLASS_AnalysisOutputFiles.RIS.FileName, Globals.TemporaryFilesPath + GLASS_AnalysisOutputFiles.Samples.FileName, "DS1", false, default, default, -1, true);
                }
            }
            finally
            {
                // Restoring happens in finally, so an exception inside the run cannot leave the
                // engine flag, output folder or batch mode changed.
                if (setIntrinsicResistance)
                    Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules = existingIntrinsicResistanceStatus;
                Globals.s_applicationOutputPathCurrent = existingOutputPath;
                Globals.s_batchMode = existingBatchMode;
            }

            // The flag may have been set by the refused overwrite above or during the analysis
            // itself.
            if (Globals.CancelAnalysis)
                return false;
            ReportSummaryProgressMessage?.Invoke(Resources.GeneratingTheMicrosoftWordDocument);
            return true;
        }

        /// <summary>
        /// Each section runs only while nothing is cancelled, so a cancel inside one section skips
        /// all later ones. WriteWordReportDocument then also skips saving.
        /// </summary>
        private static void GenerateEpidemiologyWordDocument(AnalysisExportFiles wordDocumentOutputFileInfo, string reportTitle, bool humanDocument)
        {
            WriteWordReportDocument(wordDocumentOutputFileInfo, reportTitle, wordDoc =>
            {
                // The laboratory count is worked out once and shared by the data-volume, organism
                // and antimicrobial sections.
                int laboratoryCount = GetLaboratoryCount();
                if (!Globals.CancelAnalysis)
                    AddDataVolumeSection(wordDoc, laboratoryCount, humanDocument, false);
                if (!Globals.CancelAnalysis)
                    PatientAndSampleDetailsSection(wordDoc);
                if (!Globals.CancelAnalysis)
                    OrganismStatisticsSection(wordDoc, laboratoryCount, humanDocument);
                if (!Globals.CancelAnalysis)
                    AntimicrobialStatisticsSection(wordDoc, laboratoryCount, humanDocument, GenerateStandardMDR_XDR_PDR_FileMap());
                if (!Globals.CancelAnalysis)
                    ReportingToWHO_UN_Section(wordDoc, humanDocument);
                if (!Globals.CancelAnalysis)
                    ClusterDetectionSection(wordDoc, humanDocument, 6, "Cluster detection by organism",
                        new TableAndGraphInfo(string.Empty, AnalysisOutputFiles.Tables.ClusterAlerts.ByOrganism, FilteredOutputFiles.ClusterAlertsByOrganism, AnalysisOutputFiles.Graphs.ClusterAlerts.ByOrganismPattern, false, Tables.ClusterAlertsByOrganism),
                        GenerateStandardClusterResProByOrganismOptions());
                if (!Globals.CancelAnalysis)
                    AntibiogramSection(wordDoc, humanDocument);
            });
        }

        /// <summary>
        /// Creates the document, sets the report font, adds the title page and the contents, then
        /// the sections, refreshes the contents and adds page numbers. The document is saved only
        /// when nothing was cancelled; opening it is offered outside batch mode unless the caller
        /// publishes the document itself.
        /// </summary>
        private static void WriteWordReportDocument(AnalysisExportFiles wordDocumentOutputFileInfo, string reportTitle, Action<WordprocessingDocument> addSections, bool offerToOpen = true)
        {
            ReportProgress?.Invoke(true, Resources.CreatingTheDocumentTemplate, -1);
            WordprocessingDocument wordDoc = null;
            try
            {
                // The short-circuit skips CreateDocument when no compatible Word is available. The
                // return still passes through finally, which acts only on a document that was
                // actually created.
                if (!WordLibrary.CompatibleMicrosoftWordAvailable || !WordLibrary.CreateDocument(ref wordDoc, wordDocumentOutputFileInfo.FirstExportFilePath, wordDocumentOutputFileInfo.FirstExportFileName))
                {
                    Globals.CancelAnalysis = true;
                    return;
                }
                // Document parts are ensured before the style chain below is read.
                EnsureDocumentParts(wordDoc);
                // If any part of the style chain is missing, the null-conditional chain yields
                // null and the document keeps its default fonts.
                var baseStyle = wordDoc.MainDocumentPart.StyleDefinitionsPart?.Styles?.DocDefaults?.RunPropertiesDefault?.RunPropertiesBaseStyle;
                if (baseStyle != null)
                {
                    baseStyle.RunFonts = new RunFonts
                    {
                        Ascii = Globals.s_analysisReportsFont.TheFontName,
                        HighAnsi = Globals.s_analysisReportsFont.TheFontName,
                        ComplexScript = Globals.s_analysisReportsFont.TheFontName
                    };
                    // Word stores font size in half-points, so the point size is doubled. For
                    // example, 10.5 gives "21", while 10.25 gives 20.5, which Math.Round turns
                    // into "20" by rounding to even.
                    string fontSize = ((int)Math.Round(Globals.s_analysisReportsFont.TheFontSize * 2)).ToString();
                    baseStyle.FontSize = new FontSize { Val = fontSize };
                    baseStyle.FontSizeComplexScript = new FontSizeComplexScript { Val = fontSize };
                }

                // The logo is read from the standard reports folder under the fixed file name.
                AddTitlePage(1, reportTitle, Globals.ApplicationStandardReportsMacroTemplatePath + CalnevioLogoFileName, wordDoc);
                AddTableOfContents(2, wordDoc);
                // The sections are added after the contents placeholder, so the refresh below
                // picks up their headings.
                addSections(wordDoc);
                if (!Globals.CancelAnalysis)
                {
                    ReportProgress?.Invoke(true, Resources.FinalizingDocument, -1);
                    UpdateTableOfContents(wordDoc);
                    AddPageNumbers(wordDoc, 1);
                }
            }
            catch
            {
                // Setting the flag before rethrowing keeps finally from saving a half-built
                // document.
                Globals.CancelAnalysis = true;
                throw;
            }
            finally
            {
                if (wordDoc != null)
                {
                    // Only an uncancelled document is saved, but it is disposed either way.
                    if (!Globals.CancelAnalysis)
                    {
                        ReportProgress?.Invoke(true, Resources.CreatingOutputFile, -1);
                        wordDoc.MainDocumentPart?.Document?.Save();
                    }
                    ReportProgress?.Invoke(true, Resources.FreeingSystemResources, -1);
                    // The document is disposed and Word cleaned up before the file is offered for
                    // opening.
                    wordDoc.Dispose();
                    WordLibrary.CleanupWord();
                    // Callers that publish the document themselves pass offerToOpen false to
                    // suppress the prompt.
                    if (offerToOpen && !Globals.CancelAnalysis && !Globals.s_batchMode)
                        WordLibrary.AskOpenWordFile(wordDocumentOutputFileInfo.FirstExportFilePath + wordDocumentOutputFileInfo.FirstExportFileName);
                }
            }
        }
    }
}
