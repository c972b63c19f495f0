#region

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using static Microsoft.VisualBasic.Strings;
using TorroTec;
using TorroTec.Localization;
using static TorroTec.DynamicTranslator;
using OfficeOpenXml;
using OfficeOpenXml.Style;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Paragraph = DocumentFormat.OpenXml.Wordprocessing.Paragraph;
using Text = DocumentFormat.OpenXml.Wordprocessing.Text;
using static TorroTec.CommonFiles;
using static TorroTec.CommonFields;
using static TorroTec.CommonList;
using static TorroTec.CommonLists;
using static TorroTec.CommonMethods;
using static TorroTec.CommonVariables;
using static TorroTec.CommonValues;
using static TorroTec.DataFileFormats;
using static TorroTec.FileExtensions;
using static TorroTec.FileHelper;
using static CALNEVIO.Globals;
using static TorroTec.InterpretClinicalBreakPoint;
using static TorroTec.LanguageSupport;
using static TorroTec.Misc;
using static TorroTec.OptionsDeterminationTables;
using static TorroTec.String_Ext;
using static TorroTec.Translator;
using TorroTec.TorroTec_Resources;

#endregion

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class MacroAnalyses
        {
            /// <summary>
            /// A run report line that begins with this text, with no leading spaces, is skipped;
            /// the check is a plain StartsWith on the untrimmed line.
            /// </summary>
            public static string MacroComment { get; private set; } = "//";

            public static string BlankValuePlaceholder { get; private set; } = "{Blank}";

            /// <summary>
            ///     Read the run report file - this is a list of parameters and output files that are part of the analysis
            /// </summary>
            /// <param name="TheCallingRoutine"></param>
            /// <param name="TheReportFilePath"></param>
            /// <param name="TheReportFileName"></param>
            /// <param name="TheSubReportComponentFiles"></param>
            /// <param name="TheSubReportComponentFilesFound"></param>
            /// <param name="TheQuickAnalysisFiles"></param>
            /// <param name="TheQuickAnalysisDateCriteria"></param>
            /// <param name="TheQuickAnalysisOutputChoice"></param>
            /// <param name="TheOutputFileInfo"></param>
            /// <param name="IfRunReport"></param>
            /// <param name="IfInitializeCheckSameDataset"></param>
            /// <param name="TheRowHeight"></param>
            /// <param name="GLASS_Year">Optional year override for GLASS reports</param>
            /// <param name="GLASS_UseDateFilter">Optional date filter flag for GLASS reports</param>
            /// <param name="GLASS_StartDateOverride">Optional start date override for GLASS reports</param>
            /// <param name="GLASS_EndDateOverride">Optional end date override for GLASS reports</param>
            /// <param name="GLASS_VariableOverride">Optional variable override for GLASS reports</param>
            /// <param name="continueReportOnMacroErrors">Whether to continue processing macros when errors occur (for sub-batch processing)</param>
            public static void ReadRunReport(ref string TheCallingRoutine, ref string TheReportFilePath,
                string TheReportFileName, ref ReportComponent[] TheSubReportComponentFiles,
                ref bool[] TheSubReportComponentFilesFound, ref FileNameInfo[] TheQuickAnalysisFiles,
                ref Criteria[] TheQuickAnalysisDateCriteria, ref OutputModes TheQuickAnalysisOutputChoice,
                ref AnalysisExportFiles TheOutputFileInfo, ref bool IfRunReport,
                ref bool IfInitializeCheckSameDataset, ref int TheRowHeight,
                int GLASS_Year = -1, bool GLASS_UseDateFilter = false,
                DateTime GLASS_StartDateOverride = default(DateTime),
                DateTime GLASS_EndDateOverride = default(DateTime),
                int GLASS_VariableOverride = -1, bool continueReportOnMacroErrors = false,
                int antibiogramMinimumNumberOfIsolates = 20,
                int antibiogramMinimumPercentageOfIsolates = 20,
                bool antibiogramUseNonResistantStatistics = false)
            {
                // ExtractFileNamePath fills TheMacroFilePath and TheMacroFileName for each file
                // line, and both are passed by reference into ReadRunMacro and the nested
                // ReadRunReport call before they are stored in the queue.
                string TheMacroFilePath = string.Empty, TheMacroFileName = string.Empty, TheLine, TheCurrentLine;
                string[] TheParameterValues = { };
                // TheParameterValue is not reset for each line and the macro branch does not
                // assign it, so a queued macro carries whatever name the last CALNEVIO or nested
                // report line left, or an empty string.
                string TheReportType = string.Empty;
                string TheParameterValue = string.Empty;
                bool IsAddFileToQueue = false;
                int ParameterIndex;
                try
                {
                    // Check if report input file exists
                    bool fileCheckFlag = false;
                    // If the existence check reports false, nothing is read and the method ends
                    // through the finally block.
                    if (modDatabaseTools.FileExists(TheReportFilePath, TheReportFileName, true, ref fileCheckFlag))
                    {
                        // Open and read report input file
                        using (var readRunReportFile = new StreamReader(TheReportFilePath + TheReportFileName))
                        {
                            // The first line is handled separately: it is parsed as a key = value
                            // pair and only its value becomes the report name; the key is not
                            // checked here.
                            var isReportStart = true;
                            while (!readRunReportFile.EndOfStream)
                            {
                                if (isReportStart)
                                {
                                    isReportStart = false;
                                    TheLine = readRunReportFile.ReadLine();
                                    ParameterIndex = 0;
                                    // The last argument limits the split to two values, which are
                                    // read from indexes 1 and 2; if the returned array has no
                                    // index 2, the lookup throws and the catch block logs the
                                    // error.
                                    ParseDelimitedLine(TheLine, "=", true, ref ParameterIndex, ref TheParameterValues, 2);
                                    // These are set before any later line is processed, and
                                    // Globals.Analysis.ReportName is passed by reference to
                                    // ReadRunMacro below.
                                    Globals.Analysis.ReportFileName = TheReportFileName;
                                    Globals.Analysis.ReportFilePath = TheReportFilePath;
                                    Globals.Analysis.ReportName = DynamicTranslator.Report(TheParameterValues[2]);
                                    continue;
                                }

                                // EndOfStream was checked just before, so ReadLine returns a line
                                // here rather than null.
                                TheCurrentLine = readRunReportFile.ReadLine();
                                if (TheCurrentLine.StartsWith(MacroComment))
                                {
                                    continue;
                                }

                                IsAddFileToQueue = false;
                                if (Left(TheCurrentLine.Trim(), 6).NullSafeUpperInvariant() == "CALNEVIO")
                                {
                                    // When this branch is taken, the queued entry is typed
                                    // "CALNEVIO" and named by the text after the first colon.
                                    TheReportType = "CALNEVIO";

                                    // Read the value that follows the colon
                                    var ThePosition = InStr(TheCurrentLine, ":", CompareMethod.Binary);
                                    // InStr is 1-based and returns 0 when there is no colon, so
                                    // Mid then starts at 1 and the whole line becomes the value;
                                    // for "x: name" the colon is at 2, the value is taken from
                                    // position 3 and Trim gives "name".
                                    TheParameterValue = Mid(TheCurrentLine, ThePosition + 1).Trim();

                                    // Analysis file must be a correctly named CALNEVIO file
                                    IsAddFileToQueue = IfCalnevioReportIdentified(TheParameterValue);

                                    // Run any special modules
                                    if (TheCallingRoutine == "QUICK_ANALYSIS" && !CancelAnalysis)
                                    {
                                        // The special module runs only in quick-analysis mode
                                        // while no cancellation is pending, and its read flag
                                        // starts true on each call.
                                        var TheReadNewRunParameters = true;
                                        // The quick-analysis files, output choice and export info
                                        // are passed by reference, so the special module can
                                        // replace what later macros in this report receive.
                                        ReadRunSpecialCalnevioModule(ref TheReadNewRunParameters,
                                                                   ref IfInitializeCheckSameDataset, ref TheQuickAnalysisFiles,
                                                                   ref TheQuickAnalysisOutputChoice, ref TheOutputFileInfo);
                                    }
                                }
                                else if (TheCurrentLine.NullSafeUpperInvariant().StartsWith("DELETE OUTPUT FILE"))
                                {
                                    // Parse the line to extract output filename
                                    string[] parts = TheCurrentLine.Split('=');
                                    // Exactly one '=' is required; a line without one, or whose
                                    // file name itself contains '=', splits into a different count
                                    // and is ignored with nothing deleted.
                                    if (parts.Count() == 2)
                                    {
                                        // Clean up filename (remove quotes, parentheses)
                                        string fileName = parts[1].Replace("\"", "").Replace("(", "").Replace(")", "").Trim();

                                        // If no path, assume it's in output directory
                                        if (!fileName.Contains(Path.DirectorySeparatorChar.ToString()))
                                        {
                                            // A bare name with no directory separator is joined
                                            // directly onto the current output folder string, so
                                            // the result is a proper path only if that string ends
                                            // with a separator.
                                            fileName = Globals.s_applicationOutputPathCurrent + fileName;
                                        }

                                        // Check if file exists and delete it
                                        if (File.Exists(fileName))
                                        {
                                            // Deletion lines never set IsAddFileToQueue, so they
                                            // leave no entry in the component arrays.
                                            File.Delete(fileName);
                                        }
                                    }
                                }
                                else if (TheCurrentLine.NullSafeUpperInvariant().StartsWith("WORD_REPORT"))
                                {
                                    var parameterList = new string[] { };
                                    int parameterIndex = 0;
                                    // Tokens are split on single spaces; as elsewhere in this
                                    // file, the parsed values are read from index 1.
                                    ParseDelimitedLine(TheCurrentLine, " ", true, ref parameterIndex, ref parameterList);
                                    // At least three slots are needed so that a token exists at
                                    // index 2, which becomes the report kind after the shift
                                    // below.
                                    if (parameterList.Length >= 3)
                                    {
                                        // The new array starts with one null slot at index 0,
                                        // followed by the tokens from index 2 onward, so the
                                        // report kind lands at index 1; for "WORD_REPORT EPI rest"
                                        // parsed as [_, WORD_REPORT, EPI, rest], the result is
                                        // [null, EPI, rest].
                                        string[] macroArgs = new string[1];
                                        // Leave an empty first argument, then add the rest of parameterList
                                        List<string> paramsList = new List<string>(macroArgs);
                                        paramsList.AddRange(parameterList.Skip(2));
                                        parameterList = paramsList.ToArray();

                                        // The kind is compared upper-cased, so "epi" also matches;
                                        // a null kind becomes an empty string and, like any kind
                                        // other than EPI, DQ or ANTIBIOGRAM, matches no case, so
                                        // the line is ignored.
                                        switch (parameterList[1].NullSafeUpperInvariant() ?? "")
                                        {
                                            // Each branch hands the whole shifted array to the
                                            // matching library's batch entry point with false as
                                            // the second argument; Word report lines are never
                                            // queued.
                                            case "EPI":
                                                EPI_DQ_ReportLibrary.EpidemiologyReport.GenerateReportBatchMode(parameterList, false);
                                                break;
                                            case "DQ":
                                                EPI_DQ_ReportLibrary.DataQualityReport.GenerateReportBatchMode(parameterList, false);
                                                break;
                                            case "ANTIBIOGRAM":
                                                EPI_DQ_ReportLibrary.AntibiogramWord.GenerateReportBatchMode(parameterList, false);
                                                break;
                                        }
                                    }
                                }
                                else
                                {
                                    // Any line not matched above is treated as a file reference;
                                    // ExtractFileNamePath splits it into a path and a name and is
                                    // given TheReportFilePath as its last argument.
                                    TheReportType = "FILE";
                                    modDatabaseTools.ExtractFileNamePath(TheCurrentLine, ref TheMacroFilePath, ref TheMacroFileName, TheReportFilePath);
                                    IsAddFileToQueue = false;
                                    // The kind is decided by the last four characters of the file
                                    // name, upper-cased and compared with the upper-cased macro
                                    // and report extension constants; a file with any other ending
                                    // is neither run nor queued.
                                    string theExtension = Right(TheMacroFileName, 4).NullSafeUpperInvariant() ?? "";
                                    if (theExtension == (FileExtensions.Macro.ToUpperInvariant() ?? ""))
                                    {
                                        // Run the macro file
                                        IsAddFileToQueue = true;
                                        // ReadRunMacro gets a local copy holding the opposite of
                                        // the run flag, so anything it writes back cannot change
                                        // IfRunReport for the rest of this report.
                                        bool ifNotRunReport = !IfRunReport;
                                        bool ifRunMacro = true;
                                        // The GLASS overrides and antibiogram settings given to
                                        // this call reach every macro listed directly in this
                                        // report.
                                        ReadRunMacro(ref TheCallingRoutine, ref TheMacroFilePath, ref TheMacroFileName,
                                                     ref ifNotRunReport, ref Globals.Analysis.ReportName, ref ifRunMacro,
                                                     ref IfInitializeCheckSameDataset, ref TheQuickAnalysisFiles,
                                                     ref TheQuickAnalysisDateCriteria, ref TheQuickAnalysisOutputChoice,
                                                     ref TheOutputFileInfo, GLASS_Year, GLASS_UseDateFilter,
                                                     GLASS_VariableOverride, antibiogramMinimumNumberOfIsolates,
                                                     antibiogramMinimumPercentageOfIsolates,
                                                     antibiogramUseNonResistantStatistics,
                                                     GLASS_StartDateOverride, GLASS_EndDateOverride);
                                        // After a macro has run, the flag is forced to false, so
                                        // macros and nested reports that follow in this file are
                                        // not asked to initialize the same-dataset check again.
                                        IfInitializeCheckSameDataset = false;
                                    }
                                    else if (theExtension == (FileExtensions.Report.ToUpperInvariant() ?? ""))
                                    {
                                        // Skip report files that are already in the queue
                                        bool isAlreadyListed = false;
                                        // The duplicate check only runs in run mode; when only
                                        // listing, a report named twice is queued twice.
                                        if (IfRunReport)
                                        {
                                            // Slot 0 is skipped, and a match needs both path and
                                            // file name to be equal under ordinal comparison, so
                                            // different spellings of one path count as different
                                            // files.
                                            for (int componentIndex = 1; componentIndex <= Information.UBound(TheSubReportComponentFiles, 1); componentIndex++)
                                            {
                                                if (TheMacroFilePath == TheSubReportComponentFiles[componentIndex].ComponentFilePath
                                                    && TheMacroFileName == TheSubReportComponentFiles[componentIndex].ComponentFileName)
                                                {
                                                    isAlreadyListed = true;
                                                    break;
                                                }
                                            }
                                        }

                                        // A report already in the queue is neither run again nor
                                        // added again.
                                        IsAddFileToQueue = !isAlreadyListed;
                                        if (IsAddFileToQueue)
                                        {
                                            // The component name comes from the nested file's
                                            // "report name" first line; an empty result makes this
                                            // entry's found flag false when it is queued below.
                                            TheParameterValue = GetTranslatedReportName(TheMacroFilePath, TheMacroFileName);
                                            // For the nested report the GLASS overrides are reset
                                            // to their defaults, while the error-continue and
                                            // antibiogram settings are passed on unchanged.
                                            if (IfRunReport)
                                            {
                                                // Run the nested report file
                                                ReadRunReport(ref TheCallingRoutine, ref TheMacroFilePath, TheMacroFileName,
                                                              ref TheSubReportComponentFiles, ref TheSubReportComponentFilesFound,
                                                              ref TheQuickAnalysisFiles, ref TheQuickAnalysisDateCriteria,
                                                              ref TheQuickAnalysisOutputChoice, ref TheOutputFileInfo,
                                                              ref IfRunReport, ref IfInitializeCheckSameDataset, ref TheRowHeight,
                                                              -1, false, default(DateTime), default(DateTime), -1,
                                                              continueReportOnMacroErrors, antibiogramMinimumNumberOfIsolates,
                                                              antibiogramMinimumPercentageOfIsolates,
                                                              antibiogramUseNonResistantStatistics);
                                                // Cleanup happens once per nested report run, after
                                                // the recursive call has returned, and not after
                                                // macros run directly from this file.
                                                CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath, false, "");
                                            }
                                        }
                                    }
                                }

                                // Each resize grows both arrays by one, because UBound + 2 is the
                                // old length + 1, and the new last slot is filled; with only slot
                                // 0 present, UBound is 0, the length becomes 2 and the entry goes
                                // to index 1. A nested report's components are appended during the
                                // recursive call, so A.mcr followed by B.rpt containing C.mcr
                                // yields A, C, B after slot 0.
                                if (IsAddFileToQueue)
                                {
                                    // Add file to the queue
                                    Array.Resize(ref TheSubReportComponentFiles,
                                                 Information.UBound(TheSubReportComponentFiles, 1) + 1 + 1);
                                    Array.Resize(ref TheSubReportComponentFilesFound,
                                                 Information.UBound(TheSubReportComponentFilesFound, 1) + 1 + 1);
                                    TheSubReportComponentFiles[Information.UBound(TheSubReportComponentFiles, 1)]
                                        .ComponentType = TheReportType;
                                    TheSubReportComponentFiles[Information.UBound(TheSubReportComponentFiles, 1)]
                                        .ComponentName = TheParameterValue;
                                    TheSubReportComponentFiles[Information.UBound(TheSubReportComponentFiles, 1)]
                                        .ComponentFilePath = TheMacroFilePath;
                                    TheSubReportComponentFiles[Information.UBound(TheSubReportComponentFiles, 1)]
                                        .ComponentFileName = TheMacroFileName;
                                    // The found flag is indexed by the component array's upper
                                    // bound, which matches the found array only while both are
                                    // grown together; it is true when the stored name is
                                    // non-empty.
                                    TheSubReportComponentFilesFound[Information.UBound(TheSubReportComponentFiles, 1)] =
                                        string.IsNullOrEmpty(TheParameterValue) == false;
                                }

                                // Cancellation is checked after every non-comment line, even one
                                // that queued nothing.
                                if (Globals.CancelAnalysis)
                                {
                                    // Check if we should continue processing on macro errors (for sub-batch processing)
                                    if (Globals.s_errorEncounteredDuringAnalysis && continueReportOnMacroErrors)
                                    {
                                        // Continue processing the next macro instead of canceling everything
                                        Globals.CancelAnalysis = false;
                                        // Clearing both flags lets the next line run as if no
                                        // error occurred; nested calls receive the same continue
                                        // setting, so this applies at every depth.
                                        Globals.s_errorEncounteredDuringAnalysis = false;
                                    }
                                    else
                                    {
                                        // Breaking stops reading this file only; a parent report's
                                        // loop checks the same global flags after its nested call
                                        // returns.
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    // Reached whether or not the file existed; a missing file leaves every ref
                    // argument unchanged.
                    return;
                }
                catch (Exception ex)
                {
                    // The handler is given the batch-mode flag and reports back whether user
                    // cancellation should be set, which replaces
                    // Globals.s_userRequestedCancellation; the exception is not rethrown.
                    bool resetUserRequestedCancellation = false;
                    modMiscellaneous.SystemErrorHandler(ex, "ReadRunReport", ModuleName, Globals.s_batchMode, ref resetUserRequestedCancellation);
                    Globals.s_userRequestedCancellation = resetUserRequestedCancellation;
                    return;
                }
                finally
                {
                    // Clear the report name and macro name at the end of an analysis run.
                    Globals.Analysis.ReportName = string.Empty;
                    // The finally block runs on every exit, including the end of a nested call, so
                    // once a nested report returns, the parent's report name is already empty for
                    // any macros that follow it.
                    Globals.Analysis.MacroName = string.Empty;
                }
            }

            /// <summary>
            /// Returns the translated report name if the first line of the file
            /// contains "report name" followed by a non-empty name.
            /// </summary>
            /// <param name="fileFullName">The report file to read</param>
            /// <returns></returns>
            public static string GetTranslatedReportName(string fileFullName)
            {
                // A missing file yields an empty name instead of an exception, and only the first
                // line is ever read.
                if (!File.Exists(fileFullName))
                    return string.Empty;

                // Read the first line of the file
                string line = string.Empty;

                using (StreamReader reader = new StreamReader(fileFullName))
                {
                    if (!reader.EndOfStream)
                        line = reader.ReadLine();
                }

                if (!string.IsNullOrEmpty(line))
                {
                    string[] parameters = new string[] { };
                    int parameterIndex = 0;
                    ParseDelimitedLine(line, "=", true, ref parameterIndex, ref parameters, 2);

                    // The line must split into exactly two values whose key is "report name" in
                    // any case and whose value is non-empty; for example, "REPORT NAME=Weekly"
                    // gives the key in slot 1 and "Weekly" in slot 2, and "Weekly" is passed to
                    // the report translator.
                    if (Information.UBound(parameters, 1) == 2
                        && parameters[1].NullSafeUpperInvariant() == "REPORT NAME"
                        && !string.IsNullOrEmpty(parameters[2]))
                    {
                        return DynamicTranslator.Report(parameters[2]);
                    }
                }

                // An empty file, an empty first line, another key or a blank value all give an
                // empty string, which ReadRunReport stores as a not-found entry.
                return string.Empty;
            }

            /// <summary>
            /// Returns the translated report name if the first line of the file
            /// contains "report name" followed by a non-empty name.
            /// </summary>
            /// <param name="TheReportFilePath"></param>
            /// <param name="TheReportFileName"></param>
            /// <returns></returns>
            public static string GetTranslatedReportName(string TheReportFilePath, string TheReportFileName)
            {
                // Path and name are joined with no separator added, so the path is expected to end
                // with one.
                return GetTranslatedReportName(TheReportFilePath + TheReportFileName);
            }

            /// <summary>
            /// Looks up the organism field with no fallback name, so a data set without it throws
            /// the missing-field ArgumentException.
            /// </summary>
            public static int GetOrganismFieldNumber(DataField[] TheDataFields)
            {
                return GetDataFieldNumber(Microbiology.Organism, "", TheDataFields);
            }

            /// <summary>
            /// Special names are checked before any lookup: empty gives 0, the resistance profile
            /// name gives -1 and "[NONE]" gives NoneOptionValue; otherwise the result is the first
            /// matching index from 1 upward.
            /// </summary>
            private static int GetDataFieldNumber(string theFieldName, string theDefaultFieldName,
                DataField[] theDataFields)
            {
                // IDENTIFY AND RETURN THE CORRECT FIELD REFERENCE NUMBER. FIELD NUMBER IS THE INDEX
                // OF THE FIELD IN THE DATAFIELDS COLLECTION.
                // RESULT IS -1 FOR THE RESISTANCE PROFILE FIELD.
                if (string.IsNullOrEmpty(theFieldName))
                    return 0;

                // The upper-cased name is compared with the profile constant as stored.
                if (theFieldName.NullSafeUpperInvariant() == ResistanceProfiles.Profile)
                    return -1;

                if (theFieldName.NullSafeUpperInvariant() == "[NONE]")
                    return NoneOptionValue;
                // Slot 0 of the field array is never searched, so a name matching only there is
                // reported as missing.
                int fieldIndex;
                // Check if this is a valid field name in the field definition structure
                for (int theIndex = 1; theIndex < theDataFields.Count(); theIndex++)
                {
                    // Both sides are upper-cased, so the comparison ignores case, and with
                    // duplicate dbName values the lowest index wins.
                    if (theDataFields[theIndex].dbName.NullSafeUpperInvariant() ==
                        theFieldName.NullSafeUpperInvariant())
                    {
                        fieldIndex = theIndex;
                        return fieldIndex;
                    }
                }

                // If not valid, see if the field can be identified by the default field name
                if (!string.IsNullOrEmpty(theDefaultFieldName))
                {
                    // The fallback name is tried only after the main name has failed against every
                    // field.
                    for (int theIndex = 1; theIndex < theDataFields.Count(); theIndex++)
                    {
                        if (theDataFields[theIndex].dbName.NullSafeUpperInvariant() ==
                            theDefaultFieldName.NullSafeUpperInvariant())
                        {
                            fieldIndex = theIndex;
                            return fieldIndex;
                        }
                    }
                }

                // The Field name was not assigned.
                var parameters = string.Join(", ", new[] { theFieldName, theDefaultFieldName }.Where(f => !string.IsNullOrEmpty(f)));
                // The message lists only the names that were non-empty; a missing "X" with no
                // default gives "(X)", and "X" with default "Y" gives "(X, Y)".
                throw new ArgumentException($"{Resources.ARequiredFieldIsMissing} ({parameters})");
            }

            /// <summary>
            /// Runs one macro analysis against the shared analysis state. It checks that a study,
            /// organisms and files are present. It then merges the extra criteria and, when an
            /// output choice is given, swaps in the quick-analysis files and output settings. After
            /// calling BeginAnalysis, it restores the swapped settings and the criteria and sets
            /// every reinitialize flag. When the checks fail, nothing runs and the ref flags keep
            /// their values.
            /// </summary>
            private static void RunMacro(string TheCallingRoutine, ref bool IfInitializeCheckSameDataset,
                                ref bool IfKeepAnalysisTempFile, string TheMacroFileName,
                                string TheMacroFilePath, AnalysisExportFiles TheOutputFileInfo,
                                Criteria[] quickAnalysisAdditionalCriteria,
                                FileNameInfo[] TheQuickAnalysisFiles, OutputModes TheQuickAnalysisOutputChoice,
                                ref bool ifAnalysisHasAlreadyRun, string theParametervalue,
                                ref bool ifReinitializeCriteria, ref bool ifReinitializeDrugCriteria,
                                ref bool ifReinitializeFiles, ref bool ifReinitializeHistogramAntibiotics,
                                ref bool ifReinitializeOrganisms, ref bool ifReinitializePhenotypeAntibiotics)
            {
                // Copy criteria to a temp structure to restore after macro execution.
                var tempCriteria = s_criteria.ToArray();
                // The criteria snapshot above is a separate array, so merging into s_criteria
                // below does not touch it; the other saved values start empty and are filled only
                // when an output choice is set.
                var tempAnalysisFiles = new FileNameInfo[] { };
                var tempOutputMode = OutputModes.NotSet;
                var tempOutputFiles = new AnalysisExportFiles();
                // Set before the checks, so the analysis name changes even when the macro does not
                // run.
                s_analysisName = theParametervalue;

                // Check for the presence of a dataset and at least one organism if not batch mode
                var ifOkToRun = true;
                // Each check only clears ifOkToRun, so all of them are evaluated; slot 0 is
                // unused, so an upper bound of 0 means an empty list.
                if (Globals.Analysis.Study == Laboratory.AnalysisStudy.None)
                    ifOkToRun = false;
                if (Information.UBound(s_analysisOrganisms, 1) == 0)
                    ifOkToRun = false;
                // Outside quick-analysis mode the shared file list must be non-empty; in
                // quick-analysis mode the passed file list is checked instead.
                if (TheCallingRoutine != "QUICK_ANALYSIS")
                {
                    if (Information.UBound(s_analysisFiles, 1) == 0)
                        ifOkToRun = false;
                }
                else if (Information.UBound(TheQuickAnalysisFiles, 1) == 0)
                    ifOkToRun = false;

                // Check if dataset is initialized
                if (ifOkToRun)
                {
                    // Analysis MacroFilePath and MacroFileName are the currently selected
                    // macro file characteristics. By setting them here, all subprocessing
                    // will know what .mcr is being run.
                    Globals.Analysis.MacroFilePath = TheMacroFilePath;
                    // Set only when the run will go ahead, so the previous macro's path and name
                    // remain when the checks fail.
                    Globals.Analysis.MacroFileName = TheMacroFileName;
                    // In quick-analysis mode the shared file list is overwritten here with a copy
                    // of the quick-analysis files.
                    if (TheCallingRoutine == "QUICK_ANALYSIS")
                        s_analysisFiles = TheQuickAnalysisFiles.ToArray();

                    // Possible drug criteria will need parsing
                    ParseDrugCriteriaAbridged(ref s_drugCriteria, ref s_drugCriteriaAbridged);
                }
                // Check if QUICK ANALYSIS mode needs to change files and output information
                if (ifOkToRun)
                {
                    // NotSet means no override: the shared files, output mode and export settings
                    // are used as they are.
                    if (TheQuickAnalysisOutputChoice != OutputModes.NotSet)
                    {
                        tempAnalysisFiles = s_analysisFiles.ToArray();
                        s_analysisFiles = TheQuickAnalysisFiles.ToArray();
                        tempOutputMode = Globals.Analysis.OutputMode;
                        Globals.Analysis.OutputMode = TheQuickAnalysisOutputChoice;
                        tempOutputFiles = s_analysisExportFiles;
                        s_analysisExportFiles = TheOutputFileInfo;
                        // An export count of 0 is raised to 1 before the run.
                        if (s_analysisExportFiles.NumExportFiles == 0)
                            s_analysisExportFiles.NumExportFiles = 1;
                    }

                    // Add settings from the additional quick analysis criteria
                    foreach (var quickAnalysisCriteria in quickAnalysisAdditionalCriteria.Skip(1))
                    {
                        // Find existing entry in the criteria
                        int index = 0;
                        // Slot 0 of both arrays is skipped; the first criterion with the same
                        // variable field number is replaced, otherwise the new one is appended;
                        // with existing field numbers [_, 5, 9], a quick criterion for 9 replaces
                        // slot 2, while one for 7 grows the array to [_, 5, 9, 7].
                        for (int i = 1; i < s_criteria.Length; i++)
                        {
                            if(s_criteria[i].VariableFieldNumber == quickAnalysisCriteria.VariableFieldNumber)
                            {
                                index = i;
                                break;
                            }
                        }

                        if (index > 0)
                            s_criteria[index] = quickAnalysisCriteria;
                        else
                        {
                            // Growing to UBound + 2 adds exactly one slot at the end.
                            Array.Resize(ref s_criteria, Information.UBound(s_criteria, 1) + 1 + 1);
                            s_criteria[Information.UBound(s_criteria, 1)] = quickAnalysisCriteria;
                        }
                    }

                    int ProcFileIndex = 0;
                    // The completion flag starts true only outside batch mode; these locals are
                    // not read back after BeginAnalysis.
                    bool AsDone = !s_batchMode;
                    bool IfClearOutputs = false;
                    bool IfFileHasOpen = true;
                    bool IfBatchRun = false;
                    BeginAnalysis(ref ProcFileIndex, ref AsDone, ref IfClearOutputs,
                                  ref IfKeepAnalysisTempFile, ref IfFileHasOpen, ref IfInitializeCheckSameDataset,
                                  ref IfBatchRun);
                    // Restore the files and output choice.
                    if (TheQuickAnalysisOutputChoice != OutputModes.NotSet)
                    {
                        // Puts back the values saved above, and only when they were swapped in.
                        s_analysisFiles = tempAnalysisFiles.ToArray();
                        Globals.Analysis.OutputMode = tempOutputMode;
                        s_analysisExportFiles = tempOutputFiles;
                    }

                    // Restore the criteria to the previous analysis state
                    s_criteria = tempCriteria.ToArray();

                    // Flag for AnalyzeDataSet completion and set flag for settings reinit
                    ifAnalysisHasAlreadyRun = true;
                    // The criteria merged from the quick analysis have already been replaced by
                    // the snapshot; every reinitialize flag is set true, and
                    // ifAnalysisHasAlreadyRun marks that BeginAnalysis was reached.
                    ifReinitializeOrganisms = true;
                    ifReinitializeFiles = true;
                    ifReinitializeCriteria = true;
                    ifReinitializeDrugCriteria = true;
                    ifReinitializePhenotypeAntibiotics = true;
                    ifReinitializeHistogramAntibiotics = true;
                }
            }

            /// <summary>
            /// Maps a time-interval word, in any case, to a one- or four-letter code; anything
            /// unrecognized, including an empty string, falls back to the month code "m", and the
            /// ref parameter is never changed.
            /// </summary>
            private static string GetTimeIntervalTextShort(ref string theTimeInterval)
            {
                switch (theTimeInterval.NullSafeUpperInvariant())
                {
                    case "DAY":
                        return "d";

                    case "WEEK":
                        return "w";

                    case "MONTH":
                        return "m";

                    case "QUARTER":
                        return "q";

                    case "YEAR":
                        return "yyyy";

                    default:
                        return "m";
                }
            }

            /// <summary>
            /// Only the first three "+" parts of the Rows value are used, and further parts are
            /// ignored. All row and column texts are reset to empty first, but each time interval
            /// is written only when its part or the Columns keyword is present, so otherwise the
            /// caller's earlier values remain.
            /// </summary>
            private static void ParseRowsColumns(ref string columnText, ref string columnTimeInterval, string parameterParenth,
                                     ref string rowText1, ref string rowText2, ref string rowText3,
                                     ref string rowTimeInterval1, ref string rowTimeInterval2, ref string rowTimeInterval3)
            {
                int ThePosition;
                string[] TheSubParameters = { };

                // Initialize default values
                rowText1 = string.Empty;
                rowText2 = string.Empty;
                rowText3 = string.Empty;
                columnText = string.Empty;

                #region " --> GET THE DATA VALUE FOR 'ROWS' "

                // Get the data value for 'Rows'
                if (InStr(parameterParenth, "Rows", CompareMethod.Text) != 0)
                {
                    // The search ignores case, and the Mid offsets skip the keyword plus one
                    // character, then the "=" plus one character, so the value is expected as
                    // "Rows = A + B"; in "Rows = A + B, Columns = C" the first Mid starts at "=
                    // A…" and the second at "A + B, Columns = C".
                    string thePart = Mid(parameterParenth, InStr(parameterParenth, "ROWS", CompareMethod.Text) + Len("ROWS") + 1).Trim();
                    thePart = Mid(thePart, InStr(thePart, "=", CompareMethod.Binary) + Len("=") + 1).Trim();
                    // The Rows value ends at the first comma, so "A + B, Columns = C" becomes "A +
                    // B".
                    if (InStr(thePart, ",", CompareMethod.Binary) > 0)
                    {
                        thePart = Trim(Left(thePart, InStr(thePart, ",", CompareMethod.Binary) - 1));
                    }

                    int parameterIndex = 0;
                    // The parts are split on "+" and read from index 1, which maps them onto rows
                    // 1 to 3.
                    ParseDelimitedLine(thePart, "+", false, ref parameterIndex, ref TheSubParameters);
                    for (int subParamIndex = 1; subParamIndex <= Information.UBound(TheSubParameters, 1); subParamIndex++)
                    {
                        string TheDataValueTimeInterval = string.Empty;
                        // " BY " is searched in an upper-cased copy, so it matches in any case,
                        // while texts are cut from the original; for "Organism by Month" the
                        // position is 9, the interval is taken from position 13 as "Month", and
                        // the text is the first 8 characters, "Organism".
                        ThePosition = InStr(TheSubParameters[subParamIndex].NullSafeUpperInvariant(), " BY ",
                                           CompareMethod.Binary);
                        if (ThePosition > 0)
                        {
                            // Extract this specific +BY portion of the string
                            TheDataValueTimeInterval = Mid(TheSubParameters[subParamIndex], ThePosition + 4).Trim();
                            // A part with no " BY " is kept as the parser returned it, and its
                            // interval is empty.
                            TheSubParameters[subParamIndex] = Left(TheSubParameters[subParamIndex], ThePosition - 1).Trim();
                        }

                        switch (subParamIndex)
                        {
                            case 1:
                                rowText1 = TheSubParameters[subParamIndex];
                                rowTimeInterval1 = TheDataValueTimeInterval;
                                break;
                            case 2:
                                rowText2 = TheSubParameters[subParamIndex];
                                rowTimeInterval2 = TheDataValueTimeInterval;
                                break;
                            case 3:
                                rowText3 = TheSubParameters[subParamIndex];
                                rowTimeInterval3 = TheDataValueTimeInterval;
                                break;
                        }
                    }
                }

                #endregion

                #region " --> GET THE DATA VALUE FOR 'COLUMNS' "

                // Get the data value for 'Columns'
                if (InStr(parameterParenth, "Columns", CompareMethod.Text) != 0)
                {
                    // Columns takes everything after "Columns =" to the end of the text with no
                    // comma cut, so it isolates the column value only when Columns comes after
                    // Rows; "Rows = A, Columns = C by Month" gives "C" with interval "Month".
                    columnText = Mid(parameterParenth, InStr(parameterParenth, "COLUMNS", CompareMethod.Text) + Len("COLUMNS") + 1).Trim();
                    columnText = Mid(columnText, InStr(columnText, "=", CompareMethod.Binary) + Len("=") + 1).Trim();
                    // The column interval is cleared only here, so without a Columns keyword the
                    // caller's value stays as passed in.
                    columnTimeInterval = string.Empty;
                    ThePosition = InStr(columnText.NullSafeUpperInvariant(), " BY ", CompareMethod.Binary);
                    if (ThePosition > 0)
                    {
                        // Extract this specific +BY portion of the string
                        columnTimeInterval = Mid(columnText, ThePosition + 4).Trim();
                        columnText = Left(columnText, ThePosition - 1).Trim();
                    }
                }
                #endregion
            }
        }

        public partial class QuickAnalysis
        {
            /// <summary>
            /// Increments the row first when asked, then writes one line of text to the target
            /// chosen by output mode and file format; modes and formats not handled below write
            /// nothing, though the row index has still moved. Errors go to the system error handler
            /// and are not rethrown, and the cancellation result it returns is discarded.
            /// </summary>
            public static void AddTextToQuickAnalysisOutput(ref OutputModes TheReportOutputChoice, ref string TheOutputFileFormat,
                                            ref ListBox TheListBox, ref ExcelWorksheet TheExcelWorksheet, ref string TheText,
                                            ref int TheRowIndex, bool IfIncrementRowIndex, ref int TheColumnIndex,
                                            WordprocessingDocument wordDoc = null, StreamWriter outputWriter = null)
            {
                try
                {
                    if (IfIncrementRowIndex)
                    {
                        TheRowIndex++;
                    }

                    switch (TheReportOutputChoice)
                    {
                        case OutputModes.File:
                            switch (TheOutputFileFormat ?? "")
                            {
                                // Excel output writes one cell at the current row and column;
                                // EPPlus cell addresses start at 1, so both indexes must be at
                                // least 1.
                                case var case1 when case1 == Excel:
                                    // Only write to Excel if the worksheet exists
                                    if (TheExcelWorksheet != null)
                                    {
                                        TheExcelWorksheet.Cells[TheRowIndex, TheColumnIndex].Value = TheText;
                                    }

                                    break;
                                // Text output ignores the row and column and writes one line per
                                // call.
                                case var case2 when case2 == DataFileFormats.Text:
                                    // Only write to text if the StreamWriter exists
                                    if (outputWriter != null)
                                    {
                                        outputWriter.WriteLine(TheText);
                                    }

                                    break;
                                // Word output needs an open document; without one the method
                                // returns after the row index has already been incremented.
                                case var case3 when case3 == Word:
                                    if (wordDoc == null)
                                        return;
                                    // Append the text to the last paragraph of the Body element
                                    var body = wordDoc.MainDocumentPart.Document.Body;
                                    // Text goes into the last paragraph of the body, and one is
                                    // created if the body has none, so successive calls build a
                                    // single paragraph.
                                    var element = body.Elements<Paragraph>().LastOrDefault();
                                    if (element == null)
                                    {
                                        element = new Paragraph();
                                        body.Append(element);
                                    }

                                    // An empty last paragraph, or one holding only a carriage
                                    // return, has its runs replaced by the text; otherwise a new
                                    // run with a line break before the text is appended, so "a"
                                    // then "b" gives "a", break, "b" in one paragraph.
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
                        // Screen output appends to the list box and ignores the row and column.
                        case OutputModes.Screen:
                            TheListBox.Items.Add(TheText);
                            break;
                    }
                }
                catch (Exception ex)
                {
                    bool resetUserRequestedCancellation = false;
                    // Logged under the name QuickAnalysis with batch mode false.
                    modMiscellaneous.SystemErrorHandler(ex, "AddTextToQuickAnalysisOutput", "QuickAnalysis", false, ref resetUserRequestedCancellation);
                }
            }
        }
    }
}
