/*
 * Produces the INFECT-AMR CSV export. RunAnalysis copies two macro templates to temporary files
 * and runs them to fill a temporary SQLite database, while the laboratory breakpoint settings are
 * temporarily overridden. GenerateExport then reads two isolate listing tables from that database
 * in ROW_IDX order, pairing row n of the first with row n of the second, and turns each pair into
 * an INFECT_AMR_Record. Exportable records are written after a header line, one CSV row per drug
 * result. Progress goes out through two static events, which may have no subscribers.
 */
using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;

using TorroTec;

using AMR_Engine;

using static TorroTec.FileHelper;
using static TorroTec.Drug;
using static CALNEVIO.Globals;
using static CALNEVIO.modAnalysisRoutines;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO.INFECT_AMR
{
    public class Export
    {
        /// <summary>
        /// Makes per-run copies of the macro templates under GUID names, each recorded in
        /// s_tempFiles before it is written.
        /// </summary>
        internal class MacroPreparation
        {
            /// <summary>
            /// Returns the generated file names as (measurements, interpretations); both files live
            /// in TemporaryFilesPath.
            /// </summary>
            public static Tuple<string, string> GenerateINFECT_AMR_Macros()
            {
                string macroName_Measurements = $"{Guid.NewGuid()}.mcr";
                string macroName_Interpretations = $"{Guid.NewGuid()}.mcr";
                AddTempFile(macroName_Measurements, s_tempFiles, TemporaryFilesPath);
                AddTempFile(macroName_Interpretations, s_tempFiles, TemporaryFilesPath);
                // Each pair maps a template name under the application's macro template path to
                // its GUID-named copy.
                var outputFiles = new[] { new Tuple<string, string>(Constants.INFECT_AMR_MacroName_Measurements, macroName_Measurements), new Tuple<string, string>(Constants.INFECT_AMR_MacroName_Interpretations, macroName_Interpretations) };
                foreach (var file in outputFiles)
                {
                    using (var inputFile = new StreamReader(ApplicationINFECT_AMR_MacroTemplatePath + file.Item1))
                    {
                        using (var infectFile = new StreamWriter(TemporaryFilesPath + file.Item2))   // Don't write a UTF8 BOM at the start of the file
                        {
                            // Copies line by line, so the copy's line endings come from WriteLine
                            // rather than from the template.
                            while (!inputFile.EndOfStream)
                            {
                                var globalsLine = inputFile.ReadLine();
                                infectFile.WriteLine(globalsLine);
                            }
                        }
                    }
                }

                return new Tuple<string, string>(macroName_Measurements, macroName_Interpretations);
            }

        }

        public delegate void ReportSummaryProgressMessageEventHandler(string summaryProgressMessage);
        /// <summary>
        /// Raised with localized status text when output writing starts and when it completes; the
        /// null-conditional invoke means no subscriber is needed.
        /// </summary>
        public static event ReportSummaryProgressMessageEventHandler ReportSummaryProgressMessage;

        public delegate void ReportAnalysisProgressEventHandler(bool analyzingData, string fileName, long progressCount);
        /// <summary>
        /// Reports the running count of exported records every 1000 records and once more with the
        /// final total; this file passes an empty file name.
        /// </summary>
        public static event ReportAnalysisProgressEventHandler ReportAnalysisProgress;

        /// <summary>
        /// Returns NoIsolatesFound when the analysis was cancelled or produced no database,
        /// UnableToGenerateOutputFile when the CSV is missing afterwards, else Success.
        /// exportFilePath and exportFileName are concatenated directly, so the path needs its own
        /// trailing separator. regionDataFieldName names an alternative source column for the
        /// region.
        /// </summary>
        public static ReturnCodes GenerateExport(FileNameInfo[] inputFiles, string exportFilePath, string exportFileName, string regionDataFieldName)
        {
            // The analysis writes into this GUID-named SQLite file in the temporary folder.
            string sqliteConfigurationFile = $"{Guid.NewGuid()}.sqlite";

            AddTempFile(sqliteConfigurationFile, s_tempFiles, TemporaryFilesPath);

            var outputFileInfo = new AnalysisExportFiles
            {
                OutputFileFormat = DataFileFormats.SQLite,
                FirstExportFilePath = TemporaryFilesPath,
                FirstExportFileName = sqliteConfigurationFile,
                SecondExportFileName = string.Empty,
                SecondExportFilePath = string.Empty,
            };
            // False here means the analysis was cancelled or no database file appeared.
            var success = RunAnalysis(inputFiles, outputFileInfo);
            if (success)
            {
                ReportSummaryProgressMessage?.Invoke(Resources.CreatingOutputFile);

                // Find the drugs from which we are interested with the configuration, in particular we need to know the test methods
                float lowestAcceptableMIC = 0.002f;  // 2nd dilution
                float higestAcceptableMIC = 2048;    // 21st dilution
                DefineAcceptableMicValues(ref lowestAcceptableMIC, ref higestAcceptableMIC);
                using (var analysisOutputConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName)))
                {
                    analysisOutputConnection.Open();
                    // Table 1 is opened first because its column names define the ordinal map used
                    // for both tables.
                    using (var ldtReader = new SQLiteCommand($"SELECT * FROM [1 - {Resources.IsolateListing}] ORDER BY [ROW_IDX]", analysisOutputConnection))
                    using (var ldtResults = ldtReader.ExecuteReader())
                    {
                        var measurementFields = new System.Collections.Generic.Dictionary<string, int>();
                        // Maps each column name to its ordinal, e.g. a drug code in the fifth
                        // column maps to 4; Dictionary.Add throws if a column name repeats.
                        for (int field = 0; field <= (ldtResults.FieldCount - 1); field++)
                        {
                            string fieldName = ldtResults.GetName(field);
                            measurementFields.Add(fieldName, field);
                        }

                        var antibioticLookup = new System.Collections.Generic.Dictionary<TestCodes, System.Collections.Generic.Dictionary<string, string>>();
                        // Skips the first lab drug entry, then keeps only drugs that have a column
                        // in the listing, grouped by test method and keyed by English name.
                        foreach (var labDrug in s_labDrugs.Skip(1))
                        {
                            // Check the drug is for the lab
                            if (measurementFields.ContainsKey(labDrug.DrugCodeComplete))
                            {
                                // When two drugs share an English name under one test method, the
                                // first one's code is kept and later ones are ignored.
                                if (antibioticLookup.ContainsKey(labDrug.TestMethod))
                                {
                                    if (!antibioticLookup[labDrug.TestMethod].ContainsKey(labDrug.DrugNameEnglish))
                                    {
                                        antibioticLookup[labDrug.TestMethod].Add(labDrug.DrugNameEnglish, labDrug.DrugCodeComplete);
                                    }
                                }
                                else
                                {
                                    var drugInfo = new System.Collections.Generic.Dictionary<string, string>
                                    {
                                        { labDrug.DrugNameEnglish, labDrug.DrugCodeComplete }
                                    };
                                    antibioticLookup.Add(labDrug.TestMethod, drugInfo);
                                }

                            }
                        }

                        using (var outputFile = new StreamWriter(exportFilePath + exportFileName))   // Don't write a UTF8 BOM at the start of the file
                        {
                            // The header's column order comes from GetHeader and matches the field
                            // order of every data row.
                            outputFile.WriteLine(INFECT_AMR.INFECT_AMR_Record.GetHeader().ToLine(Constants.Delimiter.ToString(), false, "\"\""));

                            // Table 2 is read with table 1's ordinals, so both tables must share
                            // the same column layout and ROW_IDX order.
                            using (var ldtReaderMeasurements = new SQLiteCommand($"SELECT * FROM [2 - {Resources.IsolateListing}] ORDER BY [ROW_IDX]", analysisOutputConnection))
                            using (var ldtResultsMeasurements = ldtReaderMeasurements.ExecuteReader())
                            {
                                long recordCount = 0;
                                // Rows are paired by position, and reading stops as soon as either
                                // table runs out, so extra rows in the longer table are not
                                // exported.
                                while (ldtResults.Read() && ldtResultsMeasurements.Read())
                                {
                                    // The first reader supplies demographics and measurements, the
                                    // second the interpretations for the same isolate.
                                    var speciationRecord = new INFECT_AMR.INFECT_AMR_Record(ldtResults, ldtResultsMeasurements, measurementFields, antibioticLookup, regionDataFieldName);
                                    // Records without an organism code or any kept drug result are
                                    // skipped and not counted.
                                    if (speciationRecord.IsExportable)
                                    {
                                        string strDataLine = speciationRecord.ToString();
                                        outputFile.WriteLine(strDataLine);
                                        recordCount++;
                                        // Counts exported isolates, not CSV lines; one isolate can
                                        // emit several lines.
                                        if ((recordCount % 1000) == 0)
                                        {
                                            ReportAnalysisProgress?.Invoke(true, string.Empty, recordCount);
                                        }
                                    }
                                }
                                // The final report gives the exact total even when it isn't a
                                // multiple of 1000.
                                ReportAnalysisProgress?.Invoke(true, string.Empty, recordCount);
                            }
                        }
                    }
                }
                ReportSummaryProgressMessage?.Invoke(Resources.TheConversionHasBeenCompleted);
                // Checks for the file rather than the record count, so a run with zero exportable
                // records still writes the header and returns Success.
                if (File.Exists(exportFilePath + exportFileName))
                {
                    return ReturnCodes.Success;
                }
                return ReturnCodes.UnableToGenerateOutputFile;
            }
            return ReturnCodes.NoIsolatesFound;
        }

        /// <summary>
        /// Runs both macros into the SQLite file described by outputFileInfo and returns true only
        /// if that file exists afterwards. When CancelAnalysis is set it returns false without
        /// running anything.
        /// </summary>
        private static bool RunAnalysis(FileNameInfo[] inputFiles, AnalysisExportFiles outputFileInfo)
        {
            #region Revert Settings
            // The global laboratory settings are saved here and restored in the finally block, so
            // the override lasts only for this export even if a macro throws.
            bool oldUseDynamicBreakPoints = Laboratory.UseDynamicBreakpoints;
            var oldAMR_EngineConfig = Laboratory.AMR_EngineConfig;
            try
            {
                // Forces dynamic breakpoints and a default engine configuration that gives
                // priority only to Human breakpoints while the macros run.
                Laboratory.UseDynamicBreakpoints = true;
                Laboratory.AMR_EngineConfig = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();
                Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = new System.Collections.Generic.List<string>(1) { "Human" };
                #endregion Revert Settings

                if (!CancelAnalysis)
                {
                    // Macro copies are created only after the cancel check, so a cancelled run
                    // creates no macro files.
                    var macroNames = MacroPreparation.GenerateINFECT_AMR_Macros();

                    // Resets the shared analysis state and the cluster count before the macros
                    // run, so values from an earlier analysis don't carry over.
                    InitializeAnalysis(ref Globals.Analysis, ref s_analysisOptions, ref s_analysisAlerts, ref s_analysisExportFiles, ref s_analysisClusterDetectionOptions);
                    s_saTScanClusterCount = 0;

                    var macroCriteria = new Criteria[1];

                    // Run the measurements macro
                    string macroName = "QUICK_ANALYSIS";
                    string inputFilePath = TemporaryFilesPath;
                    string macroFileName = macroNames.Item1;
                    string mittBreadbasketPath = string.Empty;
                    bool createTestedMethodsFiles = false;
                    bool cUseStartDate = false;
                    bool cUseEndDate = true;
                    OutputModes outputMode = OutputModes.File;
                    // ReadRunMacro takes its arguments by reference, so each call gets its own
                    // local variables. Only inputFiles, macroCriteria and outputFileInfo are
                    // shared by both calls.
                    MacroAnalyses.ReadRunMacro(ref macroName, ref inputFilePath, ref macroFileName,
                        ref createTestedMethodsFiles, ref mittBreadbasketPath,
                        ref cUseStartDate, ref cUseEndDate, ref inputFiles, ref macroCriteria, ref outputMode,
                        ref outputFileInfo, -1, false, -1,
                        20, 20, false, DateTime.MinValue, DateTime.MinValue);

                    // Run the interpretations macro
                    string macroName2 = "QUICK_ANALYSIS";
                    string inputFilePath2 = TemporaryFilesPath;
                    string macroFileName2 = macroNames.Item2;
                    string mittBreadbasketPath2 = string.Empty;
                    bool createTestedMethodsFiles2 = false;
                    bool cUseStartDate2 = false;
                    bool cUseEndDate2 = true;
                    OutputModes outputMode2 = OutputModes.File;
                    // The interpretations macro runs second, against the same input files and the
                    // same output database.
                    MacroAnalyses.ReadRunMacro(ref macroName2, ref inputFilePath2, ref macroFileName2,
                        ref createTestedMethodsFiles2, ref mittBreadbasketPath2,
                        ref cUseStartDate2, ref cUseEndDate2, ref inputFiles, ref macroCriteria, ref outputMode2,
                        ref outputFileInfo, -1, false, -1,
                        20, 20, false, DateTime.MinValue, DateTime.MinValue);

                    return File.Exists(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName);
                }
                return false;
            }
            finally
            {
                #region Revert Settings
                Laboratory.UseDynamicBreakpoints = oldUseDynamicBreakPoints;
                Laboratory.AMR_EngineConfig = oldAMR_EngineConfig;
                #endregion Revert Settings
            }
        }
}
}
