using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using TorroTec;
using CALNEVIO.WelveTecExports;

/*
 * The WHO GLASS export: runs the report and macros that GLASS.Library.MacroPreparation made (their
 * tables go to the SQLite file of the AnalysisFiles), turns those tables into the GLASS RIS and
 * sample tables of the same file, then writes the RIS and the sample statistics files from them. Written from its callers: CALNEVIO_Main (GLASS mode), the export form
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

        // The GLASS tables that WriteGlassTables adds to the analysis database.
        private const string GlassRisTable = "GLASS RIS";
        private const string GlassSamplesTable = "GLASS Samples";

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

                WriteGlassTables(analysisFiles.SQLiteDatabase);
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
            List<DataTable> tables = Validation.CommonRoutines.ReadAllTables(sqliteDatabase);
            List<DataTable> risTables = Validation.CommonRoutines.SelectTables(tables, true);
            List<DataTable> samplesTables = Validation.CommonRoutines.SelectTables(tables, false);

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
                            table.Columns.Contains(f) ? Quote(Convert.ToString(row[f], CultureInfo.InvariantCulture)) :
                            f == CountryColumn ? Quote(countryCode) :
                            f == YearColumn ? year.ToString() :
                            f == BatchColumn ? Quote(dataSet) : string.Empty)));
                    }
                }
            }
        }

        /// <summary>
        /// Turns the tables the GLASS macros wrote (a RIS and test measurements table of the RIS
        /// macros, an isolate listing summary table of the samples macros, each macro's rows named
        /// by its macro, "GLASS RIS - BLOOD") into the GLASS tables of the same database: the
        /// specimen is the GLASS code after the macro name's last " - ", the pathogen the
        /// organism's code of the WHO line listings (other organisms are left out), the sex row
        /// (row 1) the GLASS sex code, the age group row the analysis's age group, the origin row
        /// the origin where the analysis gave one (UNK where either is missing). The
        /// RIS counts come from the percentages of the number tested; the table holds no count of
        /// isolates without a test (UNKNOWN_NO_AST 0).
        /// </summary>
        internal static void WriteGlassTables(string sqliteDatabase)
        {
            var ris = new DataTable(GlassRisTable);
            foreach (string column in new[] { Validation.CommonRoutines.SpecimenColumn, Validation.CommonRoutines.PathogenColumn, Validation.CommonRoutines.GenderColumn, Validation.CommonRoutines.OriginColumn, Validation.CommonRoutines.AgeGroupColumn, Validation.CommonRoutines.AntibioticColumn })
                ris.Columns.Add(column);
            foreach (string column in Validation.RIS.CountColumns) ris.Columns.Add(column, typeof(int));
            var samples = new DataTable(GlassSamplesTable);
            foreach (string column in new[] { Validation.CommonRoutines.SpecimenColumn, Validation.CommonRoutines.GenderColumn, Validation.CommonRoutines.OriginColumn, Validation.CommonRoutines.AgeGroupColumn })
                samples.Columns.Add(column);
            samples.Columns.Add(Validation.Samples.PatientsColumn, typeof(int));

            // The rows are by SEX, then AGE and DATE_ADMIS where the laboratory has them (as
            // MacroPreparation made the macros), each in the next code: the age group is CODE2
            // behind AGE only, the origin CODE2 where DATE_ADMIS follows SEX directly, else CODE3
            // (without DATE_ADMIS the analysis puts the outpatients' community origin there).
            bool agePresent = Globals.s_labDataFields.Skip(1).Any(df => (df.dbName ?? "") == TorroTec.CommonFields.Origin.Age);
            bool admissionPresent = Globals.s_labDataFields.Skip(1).Any(df => (df.dbName ?? "") == TorroTec.CommonFields.Location.DateOfAdmission);
            string originCode = !agePresent && admissionPresent ? "CODE2" : "CODE3";
            foreach (DataTable table in Validation.CommonRoutines.ReadAllTables(sqliteDatabase))
            {
                if (!table.Columns.Contains(CommonFields.AnalysisOutput.MacroName)) continue;
                foreach (DataRow row in table.Rows)
                {
                    string macroName = Convert.ToString(row[CommonFields.AnalysisOutput.MacroName]);
                    string specimen = macroName.Substring(macroName.LastIndexOf(TextConstants.HyphenSpacer, StringComparison.Ordinal) + TextConstants.HyphenSpacer.Length).Trim();
                    string gender = LorneRia_DataFields.GENDER.MapToExportCode(Convert.ToString(row["CODE1"]));
                    string origin = Convert.ToString(row[originCode]);
                    if (string.IsNullOrWhiteSpace(origin)) origin = TorroTec.GLASS.Library.StratifierCodes.UNKNOWN;
                    string ageGroup = agePresent ? Convert.ToString(row["CODE2"]) : string.Empty;
                    if (AgeGroups.SortOrder(ageGroup) == 0) ageGroup = TorroTec.GLASS.Library.StratifierCodes.UNKNOWN;
                    if (table.Columns.Contains(CommonFields.RIS.NumberTested))
                    {
                        string pathogen = LorneRia_DataFields.PATHOGEN.MapToExportCode(Convert.ToString(row["ORGANISMS"]));
                        if (string.IsNullOrEmpty(pathogen)) continue;
                        int tested = Convert.ToInt32(row[CommonFields.RIS.NumberTested]);
                        int resistant = Count(row["PERC_RES"], tested), intermediate = Count(row["PERC_INT"], tested), susceptible = Count(row["PERC_SUSC"], tested), nonSusceptible = Count(row["PERC_NS"], tested);
                        AddCounts(ris, 6, specimen, pathogen, gender, origin, ageGroup, Convert.ToString(row["DRUG_CODE1"]),
                            resistant, intermediate, susceptible, nonSusceptible, tested - resistant - intermediate - susceptible - nonSusceptible, 0);
                    }
                    else if (table.Columns.Contains("NUMPATIENT"))
                    {
                        AddCounts(samples, 4, specimen, gender, origin, ageGroup, Convert.ToInt32(row["NUMPATIENT"]));
                    }
                }
            }

            using (var connection = new SQLiteConnection(string.Format(SQLite_Database.SQLiteConnectionStringTemplate_NonPooling, sqliteDatabase)))
            {
                connection.Open();
                foreach (DataTable glassTable in new[] { ris, samples })
                {
                    string[] columns = glassTable.Columns.Cast<DataColumn>().Select(c => $"[{c.ColumnName}]").ToArray();
                    new SQLiteCommand($"CREATE TABLE [{glassTable.TableName}] ({string.Join(", ", glassTable.Columns.Cast<DataColumn>().Select(c => $"[{c.ColumnName}] {(c.DataType == typeof(int) ? "INTEGER" : "TEXT")}"))})", connection).ExecuteNonQuery();
                    foreach (DataRow row in glassTable.Rows)
                    {
                        using (var insert = new SQLiteCommand($"INSERT INTO [{glassTable.TableName}] ({string.Join(", ", columns)}) VALUES ({string.Join(", ", columns.Select((c, i) => "@p" + i))})", connection))
                        {
                            for (int i = 0; i < columns.Length; i++) insert.Parameters.AddWithValue("@p" + i, row[i]);
                            insert.ExecuteNonQuery();
                        }
                    }
                }
            }
        }

        // Adds the counts to the table's row of the same key (its first keyColumns values), or adds
        // a row: the analysis may give one GLASS key in two rows (outpatients and inpatients both
        // of community origin).
        private static void AddCounts(DataTable table, int keyColumns, params object[] values)
        {
            DataRow same = table.Rows.Cast<DataRow>().FirstOrDefault(r => Enumerable.Range(0, keyColumns).All(i => Equals(r[i], values[i])));
            if (same == null) table.Rows.Add(values);
            else for (int i = keyColumns; i < values.Length; i++) same[i] = (int)same[i] + (int)values[i];
        }

        // The number of isolates a percentage of the tested ones stands for.
        private static int Count(object percentage, int tested)
        {
            return percentage == DBNull.Value ? 0 : (int)Math.Round(Convert.ToDouble(percentage) * tested / 100);
        }

        private static string Quote(string value)
        {
            return value.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0 ? value : "\"" + value.Replace("\"", "\"\"") + "\"";
        }
    }
}
