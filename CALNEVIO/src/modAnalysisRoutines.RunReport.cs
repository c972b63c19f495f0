/*
 * Runs a saved report definition line by line and provides helpers for macro analyses.
 * ReadRunReport first offers the whole file to MacroProcessReport.TryRun. If that does not handle
 * it, the first line is read as the report-name header. Each later line then runs a built-in
 * module, deletes an output file, builds a Word report, runs a macro through ReadRunMacro, or
 * recurses into a nested report. Each component that runs is appended to the caller's 1-based
 * component arrays. RunMacro swaps quick-analysis files, output mode, export files and extra
 * criteria into the shared Globals state around BeginAnalysis and restores them afterwards.
 * GetDataFieldNumber and ParseRowsColumns turn macro text into field indexes and row and column
 * layouts.
 */
#nullable disable
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;
using ExcelWorksheet = OfficeOpenXml.ExcelWorksheet;
using WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument;
using Paragraph = DocumentFormat.OpenXml.Wordprocessing.Paragraph;
using Run = DocumentFormat.OpenXml.Wordprocessing.Run;
using Text = DocumentFormat.OpenXml.Wordprocessing.Text;

namespace CALNEVIO;

internal static partial class modAnalysisRoutines
{
    internal partial class MacroAnalyses
    {
        /// <summary>
        /// Report lines that begin with this text are skipped by ReadRunReport before any component
        /// matching.
        /// </summary>
        public static string MacroComment { get; private set; } = "//";

        public static string BlankValuePlaceholder { get; private set; } = "{Blank}";

        /// <summary>
        /// Resolves the organism field with no fallback name, so it throws the ArgumentException
        /// from GetDataFieldNumber when the field list has no organism column.
        /// </summary>
        public static int GetOrganismFieldNumber(DataField[] TheDataFields)
        {
            return GetDataFieldNumber(CommonFields.Microbiology.Organism, "", TheDataFields);
        }

        /// <summary>
        /// Runs or lists the report at TheReportFilePath + TheReportFileName and appends every
        /// component found to TheSubReportComponentFiles and TheSubReportComponentFilesFound. Those
        /// arrays are 1-based with slot 0 unused. When IfRunReport is false, macro lines are passed
        /// to ReadRunMacro with runMacro true. Nested reports are then listed without being run or
        /// checked for duplicates.
        /// </summary>
        public static void ReadRunReport(ref string TheCallingRoutine, ref string TheReportFilePath, string TheReportFileName, ref ReportComponent[] TheSubReportComponentFiles, ref bool[] TheSubReportComponentFilesFound, ref FileNameInfo[] TheQuickAnalysisFiles, ref Criteria[] TheQuickAnalysisDateCriteria, ref OutputModes TheQuickAnalysisOutputChoice, ref AnalysisExportFiles TheOutputFileInfo, ref bool IfRunReport, ref bool IfInitializeCheckSameDataset, ref int TheRowHeight, int GLASS_Year = -1, bool GLASS_UseDateFilter = false, DateTime GLASS_StartDateOverride = default, DateTime GLASS_EndDateOverride = default, int GLASS_VariableOverride = -1, bool continueReportOnMacroErrors = false, int antibiogramMinimumNumberOfIsolates = 20, int antibiogramMinimumPercentageOfIsolates = 20, bool antibiogramUseNonResistantStatistics = false, int epiMacroWorkers = 0)
        {
            // Receives the values of the Execution mode and Maximum workers directive lines so
            // those lines are recognized and skipped rather than treated as file paths.
            string ExecutionMode = default;

            string StringParameter = String.Empty, strSubReportPath = String.Empty, strSubReportfileName = string.Empty, componentName = String.Empty;
            bool IfReportThere = false;

            string theComponentType = string.Empty;
            int i;
            string[] parenthelements = Array.Empty<string>();

            try
            {
                bool checkFileNameOnly = false; // first we check if the report file there and can be opened
                if (modDatabaseTools.FileExists(TheReportFilePath, TheReportFileName, true, ref checkFileNameOnly))
                {
                    // When the macro report processor handles the whole file, the method returns
                    // at once: no header is read, no component is listed, and the finally block
                    // still clears the report and macro names.
                    if (MacroProcessReport.TryRun(TheReportFilePath + TheReportFileName, TheReportFilePath, TheCallingRoutine, TheQuickAnalysisFiles, TheQuickAnalysisDateCriteria, TheQuickAnalysisOutputChoice, IfRunReport, continueReportOnMacroErrors, antibiogramMinimumNumberOfIsolates, antibiogramMinimumPercentageOfIsolates, antibiogramUseNonResistantStatistics, epiMacroWorkers, message => ReportSummaryProgressMessage?.Invoke(message)))
                    {
                        return;
                    }

                    using (StreamReader reportReader = new StreamReader(TheReportFilePath + TheReportFileName))
                    {
                        // True only while the first line is being read; that line is always
                        // handled as the header, never as a component.
                        bool reportFileType = true;
                        while (!(reportReader.EndOfStream))
                        {
                            if (reportFileType)
                            {
                                reportFileType = false;
                                StringParameter = reportReader.ReadLine();
                                i = 0;
                                // The parser fills the array from index 1, so for a header "Report
                                // name = X" slot 1 holds the key and slot 2 holds X, which is the
                                // only part used.
                                Misc.ParseDelimitedLine(StringParameter, "=", true, ref i, ref parenthelements, 2);

                                Globals.Analysis.ReportFileName = TheReportFileName;
                                Globals.Analysis.ReportFilePath = TheReportFilePath;

                                Globals.Analysis.ReportName = DynamicTranslator.Report(parenthelements[2]);
                            }
                            else
                            {
                                StringParameter = reportReader.ReadLine();

                                if (!StringParameter.StartsWith(MacroComment)
                                    && !MacroReportPlan.TryDirective(StringParameter, "Execution mode", ref ExecutionMode)
                                    && !MacroReportPlan.TryDirective(StringParameter, "Maximum workers", ref ExecutionMode))
                                {

                                    // The line is trimmed before the first six characters are
                                    // upper-cased, so leading spaces and any letter case still
                                    // match.
                                    if (Strings.Left(StringParameter.Trim(), 6).NullSafeUpperInvariant() == "CALNEVIO")
                                    {
                                        theComponentType = "CALNEVIO";
                                        // When the line has no colon, InStr returns 0 and Mid from
                                        // position 1 yields the whole line as the component name.
                                        i = Strings.InStr(StringParameter, ":");
                                        componentName = Strings.Mid(StringParameter, i + 1).Trim();
                                        IfReportThere = IfCalnevioReportIdentified(componentName);

                                        // Built-in modules are run only for quick analyses that
                                        // have not been cancelled; in every other case the line is
                                        // only identified and listed.
                                        if (TheCallingRoutine == "QUICK_ANALYSIS" && !Globals.CancelAnalysis)
                                        {
                                            bool runSpecialCalnevioModule = true;
                                            ReadRunSpecialCalnevioModule(ref runSpecialCalnevioModule, ref IfInitializeCheckSameDataset, ref TheQuickAnalysisFiles, ref TheQuickAnalysisOutputChoice, ref TheOutputFileInfo);
                                        }
                                    }
                                    else if (StringParameter.NullSafeUpperInvariant().StartsWith("DELETE OUTPUT FILE"))
                                    {
                                        // Expects exactly one '=' in the line; any other count
                                        // leaves the line with no effect.
                                        string[] args = StringParameter.Split('=');
                                        if (args.Count() == 2)
                                        {
                                            // Quotes and parentheses are stripped, so forms such
                                            // as ("name") and "name" give the same file name.
                                            string fileName = args[1].Replace("\"", string.Empty).Replace("(", string.Empty).Replace(")", string.Empty).Trim();
                                            // A bare file name with no directory separator is
                                            // resolved against the current output folder; a name
                                            // that contains a separator is used as written.
                                            if (!fileName.Contains(Path.DirectorySeparatorChar))
                                            {
                                                fileName = string.Format(@"{0}{1}", Globals.s_applicationOutputPathCurrent, fileName);
                                            }
                                            if (File.Exists(fileName)) { File.Delete(fileName); }
                                        }
                                    }
                                    else if (StringParameter.NullSafeUpperInvariant().StartsWith("WORD_REPORT"))
                                    {
                                        string[] wordReportArgs = Array.Empty<string>();
                                        int q = 0;
                                        // Splits on spaces into slots from index 1, so for
                                        // "WORD_REPORT EPI a b" slot 1 is WORD_REPORT and slot 2
                                        // is EPI.
                                        Misc.ParseDelimitedLine(StringParameter, " ", true, ref q, ref wordReportArgs);
                                        if (wordReportArgs.Length >= 3)
                                        {
                                            // Drops slot 0 and the keyword and puts an empty slot
                                            // 0 in front, so the example becomes {null, "EPI",
                                            // "a", "b"} and the report type sits in slot 1 as the
                                            // batch generators read it. Unrecognized types are
                                            // ignored.
                                            wordReportArgs = new string[1].Concat(wordReportArgs.Skip(2)).ToArray();
                                            switch (wordReportArgs[1].NullSafeUpperInvariant())
                                            {
                                                case "EPI":
                                                    EPI_DQ_ReportLibrary.EpidemiologyReport.GenerateReportBatchMode(wordReportArgs, false);
                                                    break;
                                                case "DQ":
                                                    EPI_DQ_ReportLibrary.DataQualityReport.GenerateReportBatchMode(wordReportArgs, false);
                                                    break;
                                                case "ANTIBIOGRAM":
                                                    EPI_DQ_ReportLibrary.AntibiogramWord.GenerateReportBatchMode(wordReportArgs, false);
                                                    break;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        theComponentType = "FILE";
                                        // Relative paths in the line are resolved against the
                                        // folder of the report being read, so nested reports find
                                        // files next to themselves.
                                        modDatabaseTools.ExtractFileNamePath(StringParameter, ref strSubReportPath, ref strSubReportfileName, TheReportFilePath);
                                        IfReportThere = false;

                                        // Only the last four characters of the file name are
                                        // compared, case-insensitively, with the macro extension.
                                        // A line that matches neither extension adds no component.
                                        if (Strings.Right(strSubReportfileName, 4).NullSafeUpperInvariant() == TorroTec.FileExtensions.Macro.ToUpperInvariant())
                                        {
                                            IfReportThere = true;
                                            bool runMacro = !IfRunReport; // set to false to just parse the file
                                            bool keepAnalysisTempFile = true;
                                            // Macros run under this report's name, passed by
                                            // reference through Globals.Analysis.ReportName.
                                            ReadRunMacro(ref TheCallingRoutine, ref strSubReportPath, ref strSubReportfileName, ref runMacro, ref Globals.Analysis.ReportName, ref keepAnalysisTempFile, ref IfInitializeCheckSameDataset, ref TheQuickAnalysisFiles, ref TheQuickAnalysisDateCriteria, ref TheQuickAnalysisOutputChoice, ref TheOutputFileInfo, GLASS_Year, GLASS_UseDateFilter, GLASS_VariableOverride, antibiogramMinimumNumberOfIsolates, antibiogramMinimumPercentageOfIsolates, antibiogramUseNonResistantStatistics, GLASS_StartDateOverride, GLASS_EndDateOverride);
                                            // Cleared after the first macro, so only the first
                                            // macro of a report run is told to initialize the
                                            // same-dataset check.
                                            IfInitializeCheckSameDataset = false;
                                        }
                                        else if (Strings.Right(strSubReportfileName, 4).NullSafeUpperInvariant() == TorroTec.FileExtensions.Report.ToUpperInvariant())
                                        {
                                            bool previouslyRanSubReport = false;
                                            if (IfRunReport)
                                            {
                                                // Matches path and file name with case-sensitive
                                                // string equality from slot 1; a sub-report already
                                                // recorded is skipped so that it runs only once per
                                                // run.
                                                for (int subReportCounter = 1; subReportCounter <= Information.UBound(TheSubReportComponentFiles, 1); subReportCounter++)
                                                {
                                                    if (strSubReportPath == TheSubReportComponentFiles[subReportCounter].ComponentFilePath)
                                                    {
                                                        if (strSubReportfileName == TheSubReportComponentFiles[subReportCounter].ComponentFileName)
                                                        {
                                                            previouslyRanSubReport = true;
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                            // When IfRunReport is false no scan is made, so every
                                            // nested report line is listed.
                                            IfReportThere = !previouslyRanSubReport;

                                            if (IfReportThere)
                                            {
                                                // The component name comes from the nested file's
                                                // header line and is empty when the file is missing
                                                // or has no valid "Report name" header.
                                                componentName = GetTranslatedReportName(strSubReportPath, strSubReportfileName);

                                                if (IfRunReport)
                                                {
                                                    // Recurses with the same component arrays, so
                                                    // components of the nested report are appended to
                                                    // the caller's list before the nested report itself
                                                    // is appended below.
                                                    ReadRunReport(ref TheCallingRoutine, ref strSubReportPath, strSubReportfileName, ref TheSubReportComponentFiles, ref TheSubReportComponentFilesFound, ref TheQuickAnalysisFiles, ref TheQuickAnalysisDateCriteria, ref TheQuickAnalysisOutputChoice, ref TheOutputFileInfo, ref IfRunReport, ref IfInitializeCheckSameDataset, ref TheRowHeight, continueReportOnMacroErrors: continueReportOnMacroErrors, antibiogramMinimumNumberOfIsolates: antibiogramMinimumNumberOfIsolates, antibiogramMinimumPercentageOfIsolates: antibiogramMinimumPercentageOfIsolates, antibiogramUseNonResistantStatistics: antibiogramUseNonResistantStatistics, epiMacroWorkers: epiMacroWorkers);

                                                    // Temporary files are removed after each nested
                                                    // report so they do not build up across the parent's
                                                    // remaining lines.
                                                    TorroTec.FileHelper.CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath);
                                                }
                                            }
                                        }
                                    }

                                    if (IfReportThere)
                                    {
                                        // UBound + 1 is the current length, so the extra + 1 grows
                                        // both arrays by one slot; both are resized together so
                                        // they share the new last index.
                                        Array.Resize(ref TheSubReportComponentFiles, Information.UBound(TheSubReportComponentFiles, 1) + 1 + 1);
                                        Array.Resize(ref TheSubReportComponentFilesFound, Information.UBound(TheSubReportComponentFilesFound, 1) + 1 + 1);

                                        TheSubReportComponentFiles[Information.UBound(TheSubReportComponentFiles, 1)].ComponentType = theComponentType;
                                        TheSubReportComponentFiles[Information.UBound(TheSubReportComponentFiles, 1)].ComponentName = componentName;
                                        TheSubReportComponentFiles[Information.UBound(TheSubReportComponentFiles, 1)].ComponentFilePath = strSubReportPath;
                                        TheSubReportComponentFiles[Information.UBound(TheSubReportComponentFiles, 1)].ComponentFileName = strSubReportfileName;
                                        // Records whether a display name was obtained for the
                                        // component, in the slot that matches the component entry.
                                        TheSubReportComponentFilesFound[Information.UBound(TheSubReportComponentFiles, 1)] = (!String.IsNullOrEmpty(componentName));
                                    }

                                    // Cancellation is checked after each line. A plain cancel, or
                                    // an error while continueReportOnMacroErrors is false, stops
                                    // the report. An error with that option set clears both flags
                                    // so the next line still runs.
                                    if (Globals.CancelAnalysis)
                                    {
                                        if (!Globals.s_errorEncounteredDuringAnalysis || !continueReportOnMacroErrors)
                                        {
                                            break;
                                        }
                                        else
                                        {
                                            Globals.CancelAnalysis = false;
                                            Globals.s_errorEncounteredDuringAnalysis = false;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

            }
            catch (OperationCanceledException)
            {
                // A cancellation exception counts as a user request, not an error, and in batch
                // mode it sets the Cancelled exit code.
                Globals.CancelAnalysis = true;
                Globals.s_userRequestedCancellation = true;
                Globals.s_errorEncounteredDuringAnalysis = false;
                if (Globals.s_batchMode)
                {
                    Globals.s_batchModeExitCode = (int)BatchModeExitCodes.Cancelled;
                }
            }
            catch (Exception ex)
            {
                bool ifUserRequestedCancel = false;
                // The handler reports whether the user chose to cancel, and that choice becomes
                // the global cancellation flag.
                modMiscellaneous.SystemErrorHandler(ex, "ReadRunReport", ModuleName, Globals.s_batchMode, ref ifUserRequestedCancel);
                Globals.s_userRequestedCancellation = ifUserRequestedCancel;
            }
            finally
            {
                // Runs on every exit path, including a nested call's return, so the report and
                // macro names in Globals.Analysis are empty afterwards.
                Globals.Analysis.ReportName = String.Empty;
                Globals.Analysis.MacroName = String.Empty;
            }
        }

        /// <summary>
        /// Replaces every case-sensitive occurrence of the three bracketed tokens with asOf
        /// formatted by ToInvarientString; the tokens never contain one another, so the order of
        /// replacement does not change the result.
        /// </summary>
        internal static string ResolveOutputDateTokens(string fileName, DateTime asOf)
        {
            return fileName
                .Replace("[YYYY-MM-DD]", asOf.ToInvarientString("yyyy-MM-dd"))
                .Replace("[YYYY-MM]", asOf.ToInvarientString("yyyy-MM"))
                .Replace("[YYYY]", asOf.ToInvarientString("yyyy"));
        }

        /// <summary>
        /// Reads only the first line. It returns the translated value when that line is "Report
        /// name = value" (key compared case-insensitively) with a non-empty value. A missing file,
        /// empty file or any other header gives an empty string.
        /// </summary>
        public static string GetTranslatedReportName(string fileFullName)
        {
            if (File.Exists(fileFullName))
            {
                string header = string.Empty;
                using (StreamReader reader = new StreamReader(fileFullName))
                {
                    if (!reader.EndOfStream) { header = reader.ReadLine(); }
                }

                if (!string.IsNullOrEmpty(header))
                {
                    string[] components = Array.Empty<string>();
                    int counter = 0;
                    Misc.ParseDelimitedLine(header, "=", true, ref counter, ref components, 2);

                    // UBound of 2 means exactly two fields were parsed, in slots 1 and 2.
                    if (Information.UBound(components) == 2 &&
                        components[1].NullSafeUpperInvariant() == "REPORT NAME" &&
                        !string.IsNullOrEmpty(components[2]))
                    {
                        return DynamicTranslator.Report(components[2]);
                    }
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Concatenates without adding a separator, so TheReportFilePath must already end with one.
        /// </summary>
        public static string GetTranslatedReportName(string TheReportFilePath, string TheReportFileName)
        {
            return GetTranslatedReportName(TheReportFilePath + TheReportFileName);
        }

        /// <summary>
        /// Returns 0 for an empty name, -1 for the resistance profile name, and NoneOptionValue for
        /// "[NONE]". Otherwise it returns the 1-based index of the first matching field, then of
        /// the default name. Names are compared case-insensitively, and duplicates resolve to the
        /// lowest index. When neither name matches it throws an ArgumentException that lists the
        /// non-empty names.
        /// </summary>
        static int GetDataFieldNumber(string theFieldName, string theDefaultFieldName, DataField[] theDataFields)
        {
            if (String.IsNullOrEmpty(theFieldName))
            {
                return 0;
            }

            // The profile check compares against the upper-cased name, so it runs before any field
            // lookup and needs no match in theDataFields.
            if (theFieldName.NullSafeUpperInvariant() == CommonFields.ResistanceProfiles.Profile)
            {
                return -1;
            }

            if (theFieldName.NullSafeUpperInvariant() == "[NONE]")
            {
                return NoneOptionValue;
            }

            // Slot 0 of theDataFields is never searched; fields are looked up from index 1.
            for (var f = 1; f <= theDataFields.Count() - 1; f++)
            {
                if (theDataFields[f].dbName.NullSafeUpperInvariant() == theFieldName.NullSafeUpperInvariant())
                {
                    return f;
                }
            }

            if (!String.IsNullOrEmpty(theDefaultFieldName))
            {
                for (var f = 1; f <= theDataFields.Count() - 1; f++)
                {
                    if (theDataFields[f].dbName.NullSafeUpperInvariant() == theDefaultFieldName.NullSafeUpperInvariant())
                    {
                        return f;
                    }
                }
            }

            string errorMessage = string.Join(", ", new[] { theFieldName, theDefaultFieldName }.Where(f => !string.IsNullOrEmpty(f)));
            throw new ArgumentException($"{TorroTec.TorroTec_Resources.Resources.ARequiredFieldIsMissing} ({errorMessage})");
        }

        /// <summary>
        /// Runs one analysis only when the study is not antibiotic selection and at least one
        /// organism and one file are set. In quick analysis the files come from
        /// TheQuickAnalysisFiles, otherwise from the globals. On success it restores the shared
        /// criteria, files, output mode and export files it changed. It then sets every
        /// reinitialize flag and ifAnalysisHasAlreadyRun so the caller reloads its settings. When
        /// the setup is invalid only s_analysisName changes.
        /// </summary>
        static void RunMacro(string TheCallingRoutine, ref bool IfInitializeCheckSameDataset, ref bool IfKeepAnalysisTempFile, string TheMacroFileName, string TheMacroFilePath, AnalysisExportFiles TheOutputFileInfo, Criteria[] quickAnalysisAdditionalCriteria,
                             FileNameInfo[] TheQuickAnalysisFiles, OutputModes TheQuickAnalysisOutputChoice, ref bool ifAnalysisHasAlreadyRun,
                            string theParametervalue, // this is the name of the analysis or STARTMONTH or FINISHMONTH or STARTDATE
                            ref bool ifReinitializeCriteria,
                            ref bool ifReinitializeDrugCriteria, ref bool ifReinitializeFiles, ref bool ifReinitializeHistogramAntibiotics, ref bool ifReinitializeOrganisms, ref bool ifReinitializePhenotypeAntibiotics)
        {
            // Snapshot copy of the global criteria, restored after the analysis so merged
            // quick-analysis criteria never outlast this run.
            Criteria[] criteriaOriginal = Globals.s_criteria.ToArray();
            FileNameInfo[] analysisFilesOriginal = Array.Empty<FileNameInfo>();

            OutputModes analysisOutputModeOriginal = OutputModes.NotSet;
            AnalysisExportFiles analysisExportFilesOriginal = new AnalysisExportFiles();
            Globals.s_analysisName = theParametervalue;

            bool IsValidSetup = true;

            //now we check based on the info above what the user wants to do and whether they are have a valid setup
            if (Globals.Analysis.Study == AnalysisStudyTypes.NotSet)
            {
                IsValidSetup = false;
            }
            else if (Information.UBound(Globals.s_analysisOrganisms, 1) == 0)
            {
                IsValidSetup = false;
            }

            if (TheCallingRoutine != "QUICK_ANALYSIS")
            {
                if (Information.UBound(Globals.s_analysisFiles, 1) == 0)
                {
                    IsValidSetup = false;
                }
            }
            else
            {
                if (Information.UBound(TheQuickAnalysisFiles, 1) == 0)
                {
                    IsValidSetup = false;
                }
            }

            if (IsValidSetup)
            {
                // While the macro report processor is running, the macro path and name come from
                // its original macro file instead of the values passed in.
                Globals.Analysis.MacroFilePath = MacroProcessReport.Current == null
                    ? TheMacroFilePath
                    : Path.GetDirectoryName(MacroProcessReport.Current.OriginalMacro) + Path.DirectorySeparatorChar;

                Globals.Analysis.MacroFileName = MacroProcessReport.Current == null ? TheMacroFileName : Path.GetFileName(MacroProcessReport.Current.OriginalMacro);

                if (TheCallingRoutine == "QUICK_ANALYSIS")
                {
                    Globals.s_analysisFiles = TheQuickAnalysisFiles.ToArray();
                }

                // Rebuilds the abridged drug criteria from the current drug criteria before any
                // analysis starts.
                ParseDrugCriteriaAbridged(ref Globals.s_drugCriteria, ref Globals.s_drugCriteriaAbridged);
            }

            //now the fils are retrieved and stored in the structures on the main form
            //now do the actual analysis
            if (IsValidSetup)
            {
                // A quick-analysis output choice swaps files, output mode and export files into
                // the globals and keeps the originals for restoring after BeginAnalysis.
                if (TheQuickAnalysisOutputChoice != OutputModes.NotSet)
                {
                    analysisFilesOriginal = Globals.s_analysisFiles.ToArray();
                    Globals.s_analysisFiles = TheQuickAnalysisFiles.ToArray();

                    analysisOutputModeOriginal = Globals.Analysis.OutputMode;
                    Globals.Analysis.OutputMode = TheQuickAnalysisOutputChoice;

                    analysisExportFilesOriginal = Globals.s_analysisExportFiles;
                    Globals.s_analysisExportFiles = TheOutputFileInfo;
                    // Forces at least one export file so an output is produced even when the
                    // caller supplied none.
                    if (Globals.s_analysisExportFiles.NumExportFiles == 0) { Globals.s_analysisExportFiles.NumExportFiles = 1; }
                }

                // Skips slot 0 and merges each extra criterion by field number. For example, if
                // the globals hold fields 5 and 7 in slots 1 and 2 and the extras hold fields 7
                // and 9, slot 2 is overwritten and field 9 is appended as slot 3.
                foreach (Criteria analysisCriteria in quickAnalysisAdditionalCriteria.Skip(1))
                {
                    int theCriteriaID = 0;
                    for (var i = 1; i <= Globals.s_criteria.Length - 1; i++)
                    {
                        if (Globals.s_criteria[i].VariableFieldNumber == analysisCriteria.VariableFieldNumber)
                        {
                            theCriteriaID = i;
                            break;
                        }
                    }

                    if (theCriteriaID > 0)
                    {
                        Globals.s_criteria[theCriteriaID] = analysisCriteria;
                    }
                    else
                    {
                        Array.Resize(ref Globals.s_criteria, Information.UBound(Globals.s_criteria, 1) + 1 + 1);
                        Globals.s_criteria[Information.UBound(Globals.s_criteria, 1)] = analysisCriteria;
                    }
                }

                int theAnalysisStudyNumber = 0;

                // The analysis runs in a background worker only outside batch mode.
                bool runAnalysisInBackgroundWorker = !Globals.s_batchMode; // batch mode cannot use async
                bool ifErrorFound = false, ifCloseAfterAnalysis = true;
                bool continueAfterGeneratingTemporaryFiles = false, isGLASSBatch = false;
                BeginAnalysis(ref theAnalysisStudyNumber, ref runAnalysisInBackgroundWorker,
                    ref ifErrorFound, ref IfKeepAnalysisTempFile, ref ifCloseAfterAnalysis,
                                    ref IfInitializeCheckSameDataset,
                                    ref continueAfterGeneratingTemporaryFiles, default, "", isGLASSBatch, default, default, false);
                // Passes the study number set by BeginAnalysis to the macro report processor.
                MacroProcessReport.AnalysisCompleted(theAnalysisStudyNumber);

                if (TheQuickAnalysisOutputChoice != OutputModes.NotSet)
                {
                    Globals.s_analysisFiles = analysisFilesOriginal.ToArray();
                    Globals.Analysis.OutputMode = analysisOutputModeOriginal;
                    Globals.s_analysisExportFiles = analysisExportFilesOriginal;
                }

                // Restored whether or not extra criteria were merged, using a fresh copy of the
                // snapshot.
                Globals.s_criteria = criteriaOriginal.ToArray();

                ifAnalysisHasAlreadyRun = true;
                ifReinitializeOrganisms = true;
                ifReinitializeFiles = true;
                ifReinitializeCriteria = true;
                ifReinitializeDrugCriteria = true;
                ifReinitializePhenotypeAntibiotics = true;
                ifReinitializeHistogramAntibiotics = true;
            }
        }

        /// <summary>
        /// Maps DAY, WEEK, MONTH, QUARTER and YEAR, in any case, to the codes d, w, m, q and yyyy.
        /// Any other value, including null, gives "m".
        /// </summary>
        static string GetTimeIntervalTextShort(ref string theTimeInterval)
        {
            string GetTimeIntervalTextShortRet = default;
            switch (theTimeInterval.NullSafeUpperInvariant() ?? "")
            {
                case "DAY":
                    {
                        GetTimeIntervalTextShortRet = "d";
                        break;
                    }

                case "WEEK":
                    {
                        GetTimeIntervalTextShortRet = "w";
                        break;
                    }

                case "MONTH":
                    {
                        GetTimeIntervalTextShortRet = "m";
                        break;
                    }

                case "QUARTER":
                    {
                        GetTimeIntervalTextShortRet = "q";
                        break;
                    }

                case "YEAR":
                    {
                        GetTimeIntervalTextShortRet = "yyyy";
                        break;
                    }

                default:
                    {
                        GetTimeIntervalTextShortRet = "m"; // we currently don't allow all these options
                        break;
                    }
            }

            return GetTimeIntervalTextShortRet;
        }

        /// <summary>
        /// Parses text such as "ROWS = A + B BY MONTH, COLUMNS = C BY YEAR". It fills up to three
        /// row names with optional time intervals and one column with an optional interval. Row and
        /// column texts are reset first, but the interval outputs are written only for parts that
        /// are found, so callers keep whatever values they passed in otherwise.
        /// </summary>
        static void ParseRowsColumns(ref string columnText, ref string columnTimeInterval, string parameterParenth, ref string rowText1, ref string rowText2, ref string rowText3, ref string rowTimeInterval1, ref string rowTimeInterval2, ref string rowTimeInterval3)
        {
            int p;
            int posBy, i;
            string[] TestParams = Array.Empty<string>();
            rowText1 = String.Empty;
            rowText2 = String.Empty;
            rowText3 = String.Empty;
            columnText = String.Empty;
            //first we determine the desired rows -- could be up to three dimensions
            if (Strings.InStr(parameterParenth, "Rows", CompareMethod.Text) != 0)
            {
                // Mid is 1-based, so the keyword position plus its length is the first character
                // after "ROWS", and the extra + 1 skips one more character. The same applies after
                // "=", so the value is expected to follow one separating character.
                string stringPiece = Strings.Mid(parameterParenth, Strings.InStr(parameterParenth, "ROWS", CompareMethod.Text) + Strings.Len("ROWS") + 1).Trim();
                stringPiece = Strings.Mid(stringPiece, Strings.InStr(stringPiece, "=", CompareMethod.Binary) + Strings.Len("=") + 1).Trim();
                if (Strings.InStr(stringPiece, ",", CompareMethod.Binary) > 0)
                {
                    // Row text ends at the first comma, so the rows part must come before any
                    // later setting.
                    stringPiece = Strings.Trim(Strings.Left(stringPiece, Strings.InStr(stringPiece, ",", CompareMethod.Binary) - 1));
                }

                p = 0;
                // Splits the rows on "+", filling the array from index 1 in order: row 1, row 2,
                // row 3.
                Misc.ParseDelimitedLine(stringPiece, "+", false, ref p, ref TestParams);
                for (i = 1; i <= Information.UBound(TestParams, 1); i++)
                {
                    string rowTimeInterval = string.Empty;
                    // " BY " is found in an upper-cased copy, so it matches in any case. posBy + 4
                    // is the first character after it, and Left(posBy - 1) keeps the text before
                    // it. For "WARD BY MONTH" this gives row "WARD" and interval "MONTH".
                    posBy = Strings.InStr(TestParams[i].NullSafeUpperInvariant(), " BY ", CompareMethod.Binary);
                    if (posBy > 0)
                    {
                        rowTimeInterval = Strings.Mid(TestParams[i], posBy + 4).Trim();
                        TestParams[i] = Strings.Left(TestParams[i], posBy - 1).Trim();
                    }
                    // Only the first three rows are stored; a fourth or later "+" part is ignored.
                    switch (i)
                    {
                        case 1:
                            {
                                rowText1 = TestParams[i];
                                rowTimeInterval1 = rowTimeInterval;
                                break;
                            }

                        case 2:
                            {
                                rowText2 = TestParams[i];
                                rowTimeInterval2 = rowTimeInterval;
                                break;
                            }

                        case 3:
                            {
                                rowText3 = TestParams[i];
                                rowTimeInterval3 = rowTimeInterval;
                                break;
                            }
                    }
                }
            }

            //then any specified columns
            if (Strings.InStr(parameterParenth, "Columns", CompareMethod.Text) != 0)
            {
                // The column text runs to the end of the string with no cut at a comma, so
                // anything after COLUMNS becomes part of the column.
                columnText = Strings.Mid(parameterParenth, Strings.InStr(parameterParenth, "COLUMNS", CompareMethod.Text) + Strings.Len("COLUMNS") + 1).Trim();
                columnText = Strings.Mid(columnText, Strings.InStr(columnText, "=", CompareMethod.Binary) + Strings.Len("=") + 1).Trim();

                //now for the time log at the end - if any
                columnTimeInterval = string.Empty;
                posBy = Strings.InStr(columnText.NullSafeUpperInvariant(), " BY ", CompareMethod.Binary);
                // Splits the column's " BY " suffix the same way as the rows. Without a suffix the
                // column interval is set to empty.
                if (posBy > 0) { columnTimeInterval = Strings.Mid(columnText, posBy + 4).Trim(); columnText = Strings.Left(columnText, posBy - 1).Trim(); }
            }
        }
    }

    public partial class QuickAnalysis
    {
        public static void AddTextToQuickAnalysisOutput(ref OutputModes TheReportOutputChoice, ref string TheOutputFileFormat,
                                        ref ListBox TheListBox, ref ExcelWorksheet TheExcelWorksheet, ref string TheText,
                                        ref int TheRowIndex, bool IfIncrementRowIndex, ref int TheColumnIndex,
                                        WordprocessingDocument wordDoc = null, StreamWriter outputWriter = null)
        {
            try
            {
                // The row is advanced before writing. Callers that pass the increment flag
                // write to the next row, not the current one.
                if (IfIncrementRowIndex)
                {
                    TheRowIndex++;
                }

                switch (TheReportOutputChoice)
                {
                    case OutputModes.File:
                        switch (TheOutputFileFormat ?? "")
                        {
                            // The Excel and text targets are optional. When the worksheet or
                            // writer is null, the line is dropped without an error.
                            case var case1 when case1 == DataFileFormats.Excel:
                                // Only write to Excel if the worksheet exists
                                if (TheExcelWorksheet != null)
                                {
                                    TheExcelWorksheet.Cells[TheRowIndex, TheColumnIndex].Value = TheText;
                                }

                                break;
                            case var case2 when case2 == DataFileFormats.Text:
                                // Only write to text if the StreamWriter exists
                                if (outputWriter != null)
                                {
                                    outputWriter.WriteLine(TheText);
                                }

                                break;
                            case var case3 when case3 == DataFileFormats.Word:
                                // With no Word document the method returns at once, and no
                                // later output mode is tried.
                                if (wordDoc == null)
                                    return;
                                // Append the text to the last paragraph of the Body element
                                var body = wordDoc.MainDocumentPart.Document.Body;
                                var element = body.Elements<Paragraph>().LastOrDefault();
                                if (element == null)
                                {
                                    element = new Paragraph();
                                    body.Append(element);
                                }

                                // An empty last paragraph is reused for the first text. Later
                                // text goes into the same paragraph after a line break, not
                                // into a new paragraph.
                                if (string.IsNullOrEmpty(element.InnerText) || element.InnerText == "\r")
                                {
                                    element.RemoveAllChildren<Run>();
                                    element.Append(new Run(new Text(TheText)));
                                }
                                else
                                {
                                    var run = new Run();
                                    run.Append(new DocumentFormat.OpenXml.Wordprocessing.Break());
                                    run.Append(new Text(TheText));
                                    element.Append(run);
                                }

                                break;
                        }

                        break;
                    case OutputModes.Screen:
                        // Screen output ignores the row and column indexes and just appends to
                        // the list.
                        TheListBox.Items.Add(TheText);
                        break;
                }
            }
            catch (Exception ex)
            {
                bool resetUserRequestedCancellation = false;
                // Errors are handled here and not rethrown, so one failed write does not stop
                // the rest of the quick-analysis output.
                modMiscellaneous.SystemErrorHandler(ex, "AddTextToQuickAnalysisOutput", "QuickAnalysis", false, ref resetUserRequestedCancellation);
            }
        }
    }
}
