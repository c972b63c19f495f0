using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.EARS_Vet.Configuration;

namespace CALNEVIO.EARS_Vet
{
    /// <summary>
    /// Exports one data year of isolate results through a generated Quick Analysis report, then
    /// copies the bacteria rows of its isolate-listing tables into a delimited export file.
    /// </summary>
    public class EARS_Vet_Export
    {
        #region PublicMethods
        /// <summary>
        /// Generate EARS-Vet export file based on current CALNEVIO analysis on isolates in specified CALNEVIO .sqlite data files
        /// </summary>
        /// <param name="inputFiles">Names and paths of .sqlite data files</param>
        /// <param name="exportFilePath">Path to generated export file directory</param>
        /// <param name="exportFileName">Name of generated export file</param>
        /// <param name="dataYear">Data year filter to apply</param>
        /// <param name="partner">Partner code</param>
        /// <returns>Success or error code</returns>
        public static Constants.ReturnCodes EarsVetExport(FileNameInfo[] inputFiles, string exportFilePath, string exportFileName, int dataYear, string partner)
        {
            try
            {
                // Generate temp file path and name for output
                string sqlTempFileName = $"{Guid.NewGuid()}.sqlite";
                // The temp SQLite file is registered before use so the shared temp list owns its
                // cleanup; the analysis writes here, never to the final export path.
                FileHelper.AddTempFile(sqlTempFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);


                // Instantiate the analysis report structures
                AnalysisExportFiles outputFileInfo = new AnalysisExportFiles()
                {
                    NumExportFiles = 1,
                    OutputFileFormat = DataFileFormats.SQLite,
                    FirstExportFilePath = Globals.TemporaryFilesPath,
                    FirstExportFileName = sqlTempFileName,
                    SecondExportFileName = string.Empty,
                    SecondExportFilePath = string.Empty
                };

                
                // Retrieve generated macro and report file name
                string reportFileName = MacroPreparation.GenerateEarsVetMacroAndReport(dataYear);


                // Produce SQLite output file
                if (RunReport(
                    reportFilePath: Globals.TemporaryFilesPath,
                    reportFileName: reportFileName,
                    inputFiles: inputFiles,
                    outputFileInfo: outputFileInfo
                ))
                {
                    // Set by the first written row; if it stays false, the header-only export file
                    // is deleted rather than returned as a result.
                    bool hasOutputRecords = false;

                    // Extract relevant data from generated SQLite data output
                    using (SQLiteConnection sqliteConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + sqlTempFileName)))
                    {
                        sqliteConnection.Open();

                        // The analysis can split isolates across several listing tables, so every
                        // table whose name matches the isolate-listing pattern is read in turn.
                        var isolateListingTables = DatabaseHelper.GetTablesMatchingPattern(SQLite_Database.GetTables(sqliteConnection), Resources.IsolateListing);

                        // Create export file and write column headers
                        using (StreamWriter exportFile = new StreamWriter(exportFilePath + exportFileName))
                        {
                            // The header row is written before any table is read, so an export
                            // with no matching rows still holds a header until the cleanup below
                            // deletes it.
                            exportFile.WriteLine(String_Ext.ToLine(DataFields.ColumnHeaderNames, Constants.Delimiter));

                            // ROW_IDX ordering keeps the rows of each table in the order the
                            // analysis wrote them.
                            foreach (string tableName in isolateListingTables)
                            {
                                // Query records in the table
                                using (SQLiteCommand tableCommand = new SQLiteCommand($"SELECT * FROM [{tableName}] ORDER BY [ROW_IDX]", sqliteConnection))
                                using (SQLiteDataReader tableReader = tableCommand.ExecuteReader())
                                {
                                    // Columns are mapped from name to ordinal once per table
                                    // because different listing tables may have different column
                                    // sets.
                                    Dictionary<string, int> tableFieldsOrdinals = new Dictionary<string, int>();

                                    // Record ordinal value of data fields in the table
                                    for (int fieldIndex = 0, loopTo = tableReader.FieldCount - 1; fieldIndex <= loopTo; fieldIndex++)
                                    {
                                        string fieldName = tableReader.GetName(fieldIndex);
                                        // Add throws if a table has two columns with the same
                                        // name, which sends the whole export to the error handler.
                                        tableFieldsOrdinals.Add(fieldName, fieldIndex);
                                    }


                                    // Read each record in query result set
                                    while (tableReader.Read())
                                    {
                                        // Extract information for .isolate class
                                        var exportRecord = new EarsVetRecord(tableReader, tableFieldsOrdinals);


                                        // Only process this record if it's bacteria record
                                        if (exportRecord.IsBacteria)
                                        {
                                            // Generate export record
                                            string recordString = exportRecord.GenerateExportRowsForIsolate(partner);

                                            // Write record if there is at least an antibiotic field
                                            if (!string.IsNullOrWhiteSpace(recordString))
                                            {
                                                // The record string is written with Write, not
                                                // WriteLine, so it must carry its own line endings
                                                // and may hold several rows for one isolate.
                                                exportFile.Write(recordString);
                                                if (!hasOutputRecords)
                                                    hasOutputRecords = true;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }


                    // If there are no bacteria rows, or no row with an antibiotic field, the run
                    // counts as no results even though the analysis succeeded.
                    if (hasOutputRecords)
                    {
                        return Constants.ReturnCodes.Success;
                    }
                    else
                    {
                        // Clean up empty export file
                        File.Delete($"{exportFilePath}{exportFileName}");

                        return Constants.ReturnCodes.AnalysisProducedNoResults;
                    }
                }
                else
                {
                    // Analysis was cancelled or produced no SQLite file.
                    return Constants.ReturnCodes.AnalysisProducedNoResults;
                }
            }
            catch (Exception ex)
            {
                bool errorHandled = false;
                // Errors are logged and handled here and become a return code; exceptions do not
                // reach the caller.
                modMiscellaneous.SystemErrorHandler(ex, nameof(EarsVetExport), nameof(EARS_Vet_Export), false, ref errorHandled, false);

                return Constants.ReturnCodes.OtherErrorDuringProcessing;
            }
        }

        /// <summary>
        /// Runs CALNEVIO analysis on provided set of input files
        /// </summary>
        /// <param name="reportFilePath">Path to report file to use for analysis</param>
        /// <param name="reportFileName">Report file name</param>
        /// <param name="inputFiles">Input files</param>
        /// <param name="outputFileInfo">Output file info used for analysis</param>
        /// <param name="startDate">Start date filter for analysis</param>
        /// <param name="endDate">End date filter for analysis</param>
        /// <returns>True if completed, False for unknown or cancelled</returns>
        private static bool RunReport(string reportFilePath, string reportFileName, FileNameInfo[] inputFiles, AnalysisExportFiles outputFileInfo, DateTime startDate = default, DateTime endDate = default)
        {
            // The lab's breakpoint settings are global, so they are saved here and restored in the
            // finally block, even if the analysis throws.
            bool cachedLaboratoryUseDynamicBreakpoints = Globals.Laboratory.UseDynamicBreakpoints;
            AMR_Engine.InterpretationConfiguration storedAmrEngineConfig = Globals.Laboratory.AMR_EngineConfig;

            try
            {
                // Override breakpoints setting
                Globals.Laboratory.UseDynamicBreakpoints = true;
                // A fresh default config is built and assigned instead of editing the lab's own
                // instance, which would change the saved configuration that the finally block
                // restores.
                Globals.Laboratory.AMR_EngineConfig = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();
                // Only epidemiological cut-offs are used for interpretation, whatever guideline
                // the lab normally follows.
                Globals.Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = new List<string>() { "ECOFF" };

                // Size-2 arrays are used with slot 0 left unused, matching the 1-based array
                // convention of the analysis routines.
                var outputComponents = new ReportComponent[2];
                var componentActiveStatus = new bool[2];
                outputComponents[1].ComponentFilePath = reportFilePath;
                outputComponents[1].ComponentFileName = reportFileName;
                componentActiveStatus[1] = true;


                // Perform analysis
                if (!Globals.CancelAnalysis)
                {
                    // Initialize analysis
                    modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions); Globals.s_saTScanClusterCount = 0;
                    // Index 0 is unused by convention, so a one-element array means no criteria.
                    Criteria[] criteria = new Criteria[1];


                    // Filtering by date range option
                    if (startDate != DateTime.MinValue && endDate != DateTime.MinValue && startDate <= endDate)
                    {
                        criteria = new Criteria[2];

                        // Instantiate criteria structure
                        criteria[1] = new Criteria()
                        {
                            StartDate = startDate,
                            EndDate = endDate,
                            FieldName = CommonFields.Specimen.SpecimenDate,
                            VariableFieldNumber = Array.FindIndex(Globals.s_labDataFields.Skip(1).ToArray(), f => (f.dbName ?? "") == (CommonFields.Specimen.SpecimenDate ?? "")) + 1
                        };
                    }

                    // Quick Analysis report
                    var analysisReportName = "QUICK_ANALYSIS";

                    // Output to file
                    var analysisOutputMode = OutputModes.File;
                    bool exportResultsByFile = true;
                    bool rewriteHeadersForNoResults = true;
                    int reduceAntibiogramCompleteness = 0;
                    int breaksToUse = -1;
                    bool organismToUse = false;
                    int maxInterpWarnings = -1;
                    bool addIdenticalCultures = true;
                    int idArrayRowIncrement = 20;
                    int isolateArrayRowIncrement = 20;
                    bool isSingleIsolateFormat = false;

                    // Generate report
                    modAnalysisRoutines.MacroAnalyses.ReadRunReport(
                        ref analysisReportName,
                        ref reportFilePath,
                        reportFileName,
                        ref outputComponents,
                        ref componentActiveStatus,
                        ref inputFiles,
                        ref criteria,
                        ref analysisOutputMode,
                        ref outputFileInfo,
                        ref exportResultsByFile,
                        ref rewriteHeadersForNoResults,
                        ref reduceAntibiogramCompleteness,
                        breaksToUse,
                        organismToUse,
                        default(DateTime),
                        default(DateTime),
                        maxInterpWarnings,
                        addIdenticalCultures,
                        idArrayRowIncrement,
                        isolateArrayRowIncrement,
                        isSingleIsolateFormat
                    );

                    // Success is judged only by whether the analysis created its output file,
                    // since the report call returns nothing.
                    return File.Exists($"{outputFileInfo.FirstExportFilePath}{outputFileInfo.FirstExportFileName}");
                }
                else
                {
                    // Cancelled before starting; the finally block still restores the breakpoint
                    // settings.
                    return false;
                }
            }
            finally
            {
                // Restore breakpoint settings
                Globals.Laboratory.UseDynamicBreakpoints = cachedLaboratoryUseDynamicBreakpoints;
                Globals.Laboratory.AMR_EngineConfig = storedAmrEngineConfig;
            }
        }

        #endregion
    }
}
