using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using TorroTec;

/*
 * The WHO GLASS export: runs the report and macros that GLASS.Library.MacroPreparation made (their
 * tables go to the SQLite file of the AnalysisFiles), then writes the RIS and the sample statistics
 * files from those tables. Written from its callers: CALNEVIO_Main (GLASS mode), the export form
 * (GLASS, and the sample statistics of the WHO individual and fungal studies), the epidemiology
 * report; and from GLASS/Validation, which reads the same tables and files.
 */
namespace CALNEVIO.GLASS
{
    internal static class Output
    {
        // The validation form shows the RIS tables by antibiotic; the sample tables have no antibiotic.

        // Columns that every GLASS file row carries (the validation form's "Country", "Year", "Batch ID").
        private const string CountryColumn = "COUNTRY";
        private const string YearColumn = "YEAR";
        private const string BatchColumn = "BATCH_ID";

        /// <summary>
        /// Runs the GLASS analyses on the data files and writes the RIS file and the samples file.
        /// An empty file name skips that file. The year, date filter, date overrides and variable
        /// override go to the analysis (ReadRunReport) as its GLASS arguments.
        /// </summary>
        public static void RunExport(FileNameInfo[] dataFiles, Library.MacroPreparation.AnalysisFiles analysisFiles, int year, string risOutputFile, string samplesOutputFile, string dataSet, bool useDateFilter = false, DateTime startDateOverride = default, DateTime endDateOverride = default, int variableOverride = -1, bool continueOnMacroErrors = false)
        {
            Globals.s_glassExportRunning = true;
            try
            {
                var reportComponents = new ReportComponent[2];
                var componentSelected = new bool[2];
                reportComponents[1].ComponentFilePath = Path.GetDirectoryName(analysisFiles.AnalysisReportFile) + Path.DirectorySeparatorChar;
                reportComponents[1].ComponentFileName = Path.GetFileName(analysisFiles.AnalysisReportFile);
                componentSelected[1] = true;

                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                Globals.s_saTScanClusterCount = 0;

                string analysisName = "QUICK_ANALYSIS";
                string reportPath = reportComponents[1].ComponentFilePath;
                var criteria = new Criteria[1];
                OutputModes outputMode = OutputModes.NotSet;
                var exportFiles = new AnalysisExportFiles();
                bool runReport = true;
                bool checkSameDataset = true;
                int rowHeight = 0;
                modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref analysisName, ref reportPath, reportComponents[1].ComponentFileName, ref reportComponents, ref componentSelected, ref dataFiles, ref criteria, ref outputMode, ref exportFiles, ref runReport, ref checkSameDataset, ref rowHeight, year, useDateFilter, startDateOverride, endDateOverride, variableOverride, continueOnMacroErrors);

                if (Globals.CancelAnalysis || !File.Exists(analysisFiles.SQLiteDatabase)) return;

                WriteGlassFiles(analysisFiles.SQLiteDatabase, Globals.Laboratory.CountryCode, year, dataSet, risOutputFile, samplesOutputFile);
            }
            finally
            {
                Globals.s_glassExportRunning = false;
            }
        }

        /// <summary>
        /// Writes the tables of the GLASS database into the two files, comma separated with a header
        /// line: tables with an antibiotic column into the RIS file, the others into the samples file.
        /// Country, year and batch (data set) are added in front where a table lacks them.
        /// </summary>
        internal static void WriteGlassFiles(string sqliteDatabase, string countryCode, int year, string dataSet, string risOutputFile, string samplesOutputFile)
        {
            List<DataTable> risTables = Validation.CommonRoutines.ReadTables(sqliteDatabase, true);
            List<DataTable> samplesTables = Validation.CommonRoutines.ReadTables(sqliteDatabase, false);

            if (!string.IsNullOrEmpty(risOutputFile)) WriteFile(risOutputFile, risTables, countryCode, year, dataSet);
            if (!string.IsNullOrEmpty(samplesOutputFile)) WriteFile(samplesOutputFile, samplesTables, countryCode, year, dataSet);
        }

        private static void WriteFile(string outputFile, List<DataTable> tables, string countryCode, int year, string dataSet)
        {
            using (var writer = new StreamWriter(outputFile, false))
            {
                List<string> header = null;
                foreach (DataTable table in tables)
                {
                    var fields = new List<string> { CountryColumn, YearColumn, BatchColumn };
                    fields.AddRange(table.Columns.Cast<DataColumn>().Select(c => c.ColumnName).Where(n => !fields.Contains(n, StringComparer.OrdinalIgnoreCase)));
                    if (header == null)
                    {
                        header = fields;
                        writer.WriteLine(string.Join(",", header.Select(Quote)));
                    }

                    foreach (DataRow row in table.Rows)
                    {
                        writer.WriteLine(string.Join(",", header.Select(f =>
                            table.Columns.Contains(f) ? Quote(DatabaseHelper.NullSafeString(row[f])) :
                            f == CountryColumn ? Quote(countryCode) :
                            f == YearColumn ? year.ToString() :
                            f == BatchColumn ? Quote(dataSet) : string.Empty)));
                    }
                }
            }
        }

        private static string Quote(string value)
        {
            return value.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0 ? value : "\"" + value.Replace("\"", "\"\"") + "\"";
        }
    }
}
