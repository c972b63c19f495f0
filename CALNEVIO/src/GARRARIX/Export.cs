/*
 * Produces a delivery export: two macros generated from templates are run over the input files
 * into one temporary SQLite database, whose measurement and interpretation tables are then read
 * side by side to write output files into an empty directory. GenerateExport drives the flow.
 * RunAnalysis overrides the laboratory's breakpoint settings for the two macro runs, and
 * MacroPreparation copies the templates with origin and date filter lines put in. ResetExport
 * clears static state held by the per-entity writer classes before and after the files are
 * written. Cancellation is polled through Globals.CancelAnalysis between steps, and progress goes
 * out through two static events.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.GARRARIX.PublicConstants;

namespace CALNEVIO.GARRARIX {
    public class Export {

        public delegate void ReportSummaryProgressMessageEventHandler(string summaryProgressMessage);
        /// <summary>
        /// Static, so handlers stay attached across exports. Each phase change sends one resource
        /// string to them.
        /// </summary>
        public static event ReportSummaryProgressMessageEventHandler ReportSummaryProgressMessage;

        /// <summary>
        /// In the shown calls analyzingData is always true, fileName is empty and progressCount is
        /// the running number of kept isolates.
        /// </summary>
        public delegate void ReportAnalysisProgressEventHandler(bool analyzingData, string fileName, long progressCount);
        public static event ReportAnalysisProgressEventHandler ReportAnalysisProgress;

        /// <summary>
        /// Returns NoIsolatesFound when the analysis yields no output database or is cancelled
        /// before the first check. The output directory must exist and be empty before any file is
        /// written.
        /// </summary>
        public static ReturnCodes GenerateExport(FileNameInfo[] inputFiles, string emptyExportFilePath, DateTime plannedDeliveryDate, string labID, string labName, bool humanExport, bool includeBacteremia, bool includeCDiff, int deliveryNumber, DateTime startDate, DateTime endDate) {
            // A GUID name keeps this export's database apart from other temporary files; it is
            // registered in Globals.s_tempFiles.
            string tempFileName = $"{Guid.NewGuid()}.sqlite";
            FileHelper.AddTempFile(tempFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath, null, false);

            // Only the first export file is used. Its path and name are later joined by plain
            // concatenation, so TemporaryFilesPath must end with a directory separator.
            var outputFileInfo =
                new AnalysisExportFiles() {
                    OutputFileFormat = DataFileFormats.SQLite,
                    FirstExportFilePath = Globals.TemporaryFilesPath,
                    FirstExportFileName = tempFileName,
                    SecondExportFileName = string.Empty,
                    SecondExportFilePath = string.Empty
                };

            ReportSummaryProgressMessage?.Invoke(Resources.AnalysisInProgress);

            // RunAnalysis runs both macros into one temporary SQLite database, which holds one
            // table each for measurements and interpretations.
            if (RunAnalysis(inputFiles, outputFileInfo, humanExport, startDate, endDate)) {
                // RunAnalysis already checks for cancellation after its last run, so this catches
                // a cancellation set after it returned.
                if (Globals.CancelAnalysis) {
                    return ReturnCodes.AnalysisCancelled;
                }

                ReportSummaryProgressMessage?.Invoke(Resources.CreatingOutputFile);

                // These starting bounds are passed by ref and may be replaced with the configured
                // acceptable MIC range.
                float micMin = 0.002f;
                float micMax = 2048f;
                modAnalysisRoutines.DefineAcceptableMicValues(ref micMin, ref micMax);

                // Static state from an earlier export is cleared before any writer is opened.
                ResetExport();

                // This check and the emptiness check both run before anything is written into the
                // directory, though only after the whole analysis has finished.
                if (!Directory.Exists(emptyExportFilePath)) {
                    return ReturnCodes.OutputDirectoryDoesNotExist;
                }

                // Files already in the directory would fool the file-count check below and could
                // mix two deliveries.
                if (Directory.EnumerateFiles(emptyExportFilePath).Any()) {
                    return ReturnCodes.OutputDirectoryIsNotEmpty;
                }

                // The management-data file is the first file written to the directory, and it
                // records today's date without the time next to the planned delivery date.
                new DeliveryManagementData(labID, labName, humanExport, includeBacteremia, deliveryNumber, DateTime.Now.Date, startDate, endDate).Save(emptyExportFilePath, plannedDeliveryDate);

                SQLiteConnection conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName, false));

                // Disposing the connection here comes after both readers and all writers nested
                // inside it are disposed.
                using (conn) {
                    conn.Open();

                    // Both tables are sorted by ROW_IDX so that row n of the measurements pairs
                    // with row n of the interpretations; a difference in order between the two
                    // tables would mix data of different isolates.
                    using (SQLiteCommand measurementsCmd =
                        new SQLiteCommand($"SELECT * FROM [1 - {Resources.IsolateListing}] ORDER BY [ROW_IDX]", conn))
                    using (SQLiteDataReader measurementReader = measurementsCmd.ExecuteReader()) {
                        Dictionary<string, int> measurementReaderDataFields = new Dictionary<string, int>();
                        // Maps each column name to its ordinal so optional columns can be checked
                        // for and read by name. A duplicate column name would throw.
                        for (int i = 0, loopTo = measurementReader.FieldCount - 1; i <= loopTo; i++) {
                            string currColumnName = measurementReader.GetName(i);
                            measurementReaderDataFields.Add(currColumnName, i);
                        }
                            
                        // A second reader is opened on the same connection while the first is
                        // still active.
                        using (SQLiteCommand interpretationsCmd =
                            new SQLiteCommand($"SELECT * FROM [2 - {Resources.IsolateListing}] ORDER BY [ROW_IDX]", conn))
                        using (SQLiteDataReader interpretationReader = interpretationsCmd.ExecuteReader()) {

                            // Counts only isolates that ProcessIsolate accepts, not every row
                            // read.
                            long processCount = 0L;

                            // The three writers are shared by all isolates and scoped to the loop
                            // alone, so they are closed before the lookup files below are written.
                            // The loop ends as soon as either reader runs out, and extra rows in
                            // the longer table are ignored. Because of short-circuiting, a failed
                            // measurement read leaves the interpretation reader unmoved.
                            using (StreamWriter sampleWriter = Sample.GetSharedWriter(emptyExportFilePath, plannedDeliveryDate))
                            using (StreamWriter sampleMicroorgWriter = SampleMicroorganism.GetSharedWriter(emptyExportFilePath, plannedDeliveryDate))
                            using (StreamWriter resistanceWriter = Resistance.GetSharedWriter(emptyExportFilePath, plannedDeliveryDate))
                                while (measurementReader.Read() && interpretationReader.Read())
                                    if (Sample.ProcessIsolate(measurementReader,
                                                              interpretationReader,
                                                              measurementReaderDataFields,
                                                              sampleWriter,
                                                              sampleMicroorgWriter,
                                                              resistanceWriter,
                                                              humanExport, 
                                                              includeBacteremia, 
                                                              includeCDiff)) {
                                        processCount++;

                                        // Progress is reported every 1000 kept isolates, and once
                                        // more after the loop with the final count.
                                        if (processCount % 1000 == 0) {
                                            ReportAnalysisProgress?.Invoke(analyzingData: true, String.Empty, processCount);
                                        }
                                    }
                            
                            // With 2500 kept isolates the handlers get 1000, 2000 and then 2500;
                            // with 3000, the value 3000 is sent twice.
                            ReportAnalysisProgress?.Invoke(true, string.Empty, processCount);

                            // An animal list is written only for animal-origin exports.
                            if (!humanExport) {
                                Animal.GenerateOutputFile(emptyExportFilePath, plannedDeliveryDate);
                            }

                            // These lookup files come from static state filled while isolates were
                            // processed, which is why they follow the loop and precede the second
                            // ResetExport.
                            Antibiotic.GenerateOutputFile(emptyExportFilePath, plannedDeliveryDate);
                            GenotypingMethod.GenerateOutputFile(emptyExportFilePath, plannedDeliveryDate);
                            IdentificationMethod.GenerateOutputFile(emptyExportFilePath, plannedDeliveryDate);
                            Microorganism.GenerateOutputFile(emptyExportFilePath, plannedDeliveryDate);
                            ResistanceMechanism.GenerateOutputFile(emptyExportFilePath, plannedDeliveryDate);
                            ResistanceTestMethod.GenerateOutputFile(emptyExportFilePath, plannedDeliveryDate);
                            SampleLocation.GenerateOutputFile(emptyExportFilePath, plannedDeliveryDate);
                            
                            // The completion message goes out before the result is decided, so it
                            // also appears when UnableToGenerateOutputFiles is returned.
                            ReportSummaryProgressMessage?.Invoke(Resources.TheConversionHasBeenCompleted);

                            // Static state is cleared again, so maps filled during this export do
                            // not leak into the next one.
                            ResetExport();

                            // Success needs at least one kept isolate and at least two files in
                            // the directory. The management-data file written earlier counts
                            // toward the two.
                            if (processCount > 0 && Directory.EnumerateFiles(emptyExportFilePath).Count() >= 2) {
                                // For example, zero kept isolates give UnableToGenerateOutputFiles
                                // even though the management-data and writer files exist.
                                return ReturnCodes.Success;
                            } else {
                                return ReturnCodes.UnableToGenerateOutputFiles;
                            }
                        }
                    }
                }
            }

            // Reached whenever RunAnalysis returns false, which includes a cancellation inside it.
            // In that case the caller sees NoIsolatesFound, not AnalysisCancelled.
            return ReturnCodes.NoIsolatesFound;
        }

        /// <summary>
        /// Builds the two per-export macro files from fixed templates, substituting the lines that
        /// filter by origin and by specimen date.
        /// </summary>
        internal class MacroPreparation {

            /// <summary>
            /// Template names are appended directly to
            /// Globals.Application_GARRARIX_MacroTemplatePath when the templates are opened.
            /// </summary>
            private static string GARRARIX_MacroName_Measurements { get; set; } = "GARRARIX-Measurements.mcr";
            private static string GARRARIX_MacroName_Interpretations { get; set; } = "GARRARIX-Interpretations.mcr";

            /// <summary>
            /// Markers are matched as line prefixes, so any text after the marker on a template
            /// line is dropped along with it.
            /// </summary>
            private static string GARRARIX_OriginFilterKey { get; set; } = "//GARRARIX origin filter";
            private static string GARRARIX_SpecimenDateFilterKey { get; set; } = "//GARRARIX specimen date filter";

            public static Tuple<string, string> GenerateGARRARIX_AMR_Macros(bool humanExport, DateTime startDate, DateTime endDate) {
                // Fresh GUID names per call keep one export's macros from overwriting another's.
                string macroMeasurementsTempFileName = $"{Guid.NewGuid()}.mcr";
                string macroIntepretationsTempFileName = $"{Guid.NewGuid()}.mcr";

                FileHelper.AddTempFile(macroMeasurementsTempFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath, null, false);
                FileHelper.AddTempFile(macroIntepretationsTempFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath, null, false);

                // Each pair joins a template name to its temporary output name, and both templates
                // receive the same filter lines.
                foreach (Tuple<string, string> currMacroInfo in new Tuple<string, string>[] {
                    new Tuple<string, string>(GARRARIX_MacroName_Measurements, macroMeasurementsTempFileName),
                    new Tuple<string, string>(GARRARIX_MacroName_Interpretations, macroIntepretationsTempFileName)
                }) {
                    using (StreamReader sr = new StreamReader(Globals.Application_GARRARIX_MacroTemplatePath + currMacroInfo.Item1)) {
                        using (StreamWriter sw = new StreamWriter(Globals.TemporaryFilesPath + currMacroInfo.Item2)) {
                            // A template without a marker gets no filter line, and a marker
                            // repeated on two lines produces the filter twice.
                            while (!sr.EndOfStream) {
                                string currLine = sr.ReadLine();

                                // Template lines starting with a marker are replaced whole by the
                                // generated filter. All other lines are copied unchanged.
                                if (currLine.StartsWith(GARRARIX_OriginFilterKey)) {
                                    sw.WriteLine(GenerateMacroLineForExportType(humanExport));
                                } else if (currLine.StartsWith(GARRARIX_SpecimenDateFilterKey)) {
                                    sw.WriteLine(GenerateMacroLineForSpecimenDates(startDate, endDate));
                                } else {
                                    sw.WriteLine(currLine);
                                }
                            }
                        }
                    }
                }

                // The order is measurements first, then interpretations, and RunAnalysis
                // deconstructs the tuple in that order.
                return new Tuple<string, string>(macroMeasurementsTempFileName, macroIntepretationsTempFileName);
            }

            /// <summary>
            /// For an animal export the same expression gives "ORIGIN = h, f, p, e  (Exclude)".
            /// </summary>
            private static string GenerateMacroLineForExportType(bool humanExport) {
                // Excludes every origin code except the one being exported. For a human export
                // this gives "ORIGIN = a, f, p, e  (Exclude)".
                return $"Isolates: ORIGIN = {String.Join(", ", new[] { "h", "a", "f", "p", "e" }.Except(new[] { (humanExport ? "h" : "a") }))}  (Exclude)";
            }

            private static string GenerateMacroLineForSpecimenDates(DateTime startDate, DateTime endDate) {
                // The date range is written with no zero padding, for example 2023/1/5-2023/12/31.
                return $"Isolates: SPEC_DATE = {startDate.ToInvarientString("yyyy/M/d")}-{endDate.ToInvarientString("yyyy/M/d")}";
            }
        }

        /// <summary>
        /// Forces dynamic breakpoints and a default engine config that prefers Human breakpoints.
        /// The lab's own settings are restored in finally, even after cancellation or an exception.
        /// </summary>
        private static bool RunAnalysis(FileNameInfo[] inputFiles, AnalysisExportFiles outputFileInfo, bool humanExport, DateTime startDate, DateTime endDate) {
            // Both laboratory settings are captured before anything changes, so the finally block
            // can put them back.
            bool pastUseDynamicBreakpointSetting = Globals.Laboratory.UseDynamicBreakpoints;
            AMR_Engine.InterpretationConfiguration pastInterpretationSetting = Globals.Laboratory.AMR_EngineConfig;

            try {
                Globals.Laboratory.UseDynamicBreakpoints = true;
                // A fresh default configuration replaces the lab's own, and its breakpoint
                // priority becomes "Human" alone, for animal exports as well, since humanExport is
                // not consulted here.
                Globals.Laboratory.AMR_EngineConfig = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();
                Globals.Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = new List<string>(1) { "Human" };

                // Checked before the macro files are created, so a cancelled export leaves no
                // temporary macros.
                if (Globals.CancelAnalysis) {
                    return false;
                }

                (string macroMeasurementsTempFileName, string macroIntepretationsTempFileName) = MacroPreparation.GenerateGARRARIX_AMR_Macros(humanExport, startDate, endDate);

                // Shared analysis state in Globals is reset by ref before either macro run.
                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

                Globals.s_saTScanClusterCount = 0;

                // A one-element array whose entry is left null is passed to both runs.
                Criteria[] epidemCriteria = new Criteria[1];

                // Separate locals exist because ReadRunMacro takes these by ref. The second run
                // gets its own set, and macroTitle is reset to empty so anything written back by
                // the first run does not carry over.
                string measurementsAnalysisName = "QUICK_ANALYSIS";
                string measurementsMacroPath = Globals.TemporaryFilesPath;
                string measurementsMacroFile = macroMeasurementsTempFileName;
                bool measurementsFirstOption = false;
                string macroTitle = string.Empty;
                bool measurementsSecondOption = false;
                bool measurementsThirdOption = true;
                OutputModes measurementsOutputMode = OutputModes.File;

                // Both runs get the same outputFileInfo, so they target the same temporary
                // database, whose tables GenerateExport later reads under the prefixes 1 and 2.
                modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref measurementsAnalysisName, ref measurementsMacroPath, ref measurementsMacroFile, ref measurementsFirstOption, ref macroTitle, ref measurementsSecondOption, ref measurementsThirdOption, ref inputFiles, ref epidemCriteria, ref measurementsOutputMode, ref outputFileInfo, -1, false);

                // A cancellation during the first run skips the second run entirely.
                if (Globals.CancelAnalysis) {
                    return false;
                }

                string interpretationsAnalysisName = "QUICK_ANALYSIS";
                string interpretationsMacroPath = Globals.TemporaryFilesPath;
                string interpretationsMacroFile = macroIntepretationsTempFileName;
                bool interpretationsFirstOption = false;
                macroTitle = string.Empty;
                bool interpretationsSecondOption = false;
                bool interpretationsThirdOption = true;
                OutputModes interpretationsOutputMode = OutputModes.File;

                modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref interpretationsAnalysisName, ref interpretationsMacroPath, ref interpretationsMacroFile, ref interpretationsFirstOption, ref macroTitle, ref interpretationsSecondOption, ref interpretationsThirdOption, ref inputFiles, ref epidemCriteria, ref interpretationsOutputMode, ref outputFileInfo, -1, false);

                if (Globals.CancelAnalysis) {
                    return false;
                }

                // The macro runs do not report success, so the existence of the output database is
                // taken as the result.
                return File.Exists(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName);
            } finally {
                // Restoring here also covers the early returns on cancellation and any exception
                // thrown by the macro runs.
                Globals.Laboratory.UseDynamicBreakpoints = pastUseDynamicBreakpointSetting;
                Globals.Laboratory.AMR_EngineConfig = pastInterpretationSetting;
            }
        }

        /// <summary>
        /// Clears the static state of all eleven writer classes, Animal included even for human
        /// exports. Any new output class that keeps static state needs its Reset call added here,
        /// or data from one export would leak into the next.
        /// </summary>
        private static void ResetExport() {
            Sample.Reset();
            SampleMicroorganism.Reset();
            Resistance.Reset();
            Animal.Reset();
            Antibiotic.Reset();
            GenotypingMethod.Reset();
            IdentificationMethod.Reset();
            Microorganism.Reset();
            ResistanceMechanism.Reset();
            ResistanceTestMethod.Reset();
            SampleLocation.Reset();
        }
    }
}
