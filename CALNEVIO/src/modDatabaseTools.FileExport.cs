/*
 * Writes an analysis result held in a SQLite temporary table to a file in one of many formats.
 * SaveRecordsetToFile first builds a SELECT on the temporary connection for the chosen format,
 * then hands the rows to a writer: a text writer, format-specific routines for the EARSNetCAESAR,
 * GLASS_Fungi, WHO_IndividualStudy, PAHO_ReLAVRA and DalmeRix formats, an Excel writer that a PDF
 * export follows with an external batch run, the Access, SQLite and dBASE writers, or the DHIS2
 * exporters. AccessSaveRecordsetToFile and SQLiteSaveRecordsetToFile share one set of
 * column-selection rules and one rule for reusing or numbering output tables. Study settings are
 * read from Globals rather than passed in. Exceptions inside SaveRecordsetToFile are routed to the
 * system error handler and reported as false.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using Microsoft.VisualBasic;
using TorroTec;
using static TorroTec.SQLite_Database;
using static TorroTec.LegacyDatabaseLibrary;

namespace CALNEVIO
{
    internal static partial class modDatabaseTools
    {
#region Export To File System

        /// <summary>
        /// Returns true when the chosen branch finishes without an exception, even when that branch
        /// writes nothing, as with a dBASE export that has no rows or a DHIS2 export for an
        /// unhandled study. Any exception, including the ArgumentException and
        /// NotImplementedException thrown below, goes to SystemErrorHandler and yields false. Most
        /// parameters are ref, but this method assigns none of them itself; only TheAnalysisPart
        /// and the Access arguments are passed on by ref. Paths are joined by plain concatenation,
        /// so TheOutputFilePath must end with a directory separator.
        /// </summary>
        public static bool SaveRecordsetToFile(
            SQLiteConnection tempFileConnection,
            SQLiteDataReader outputReader,
            ref string InputRecordsetName,
            ref string TheOutputFilePath,
            ref string TheOutputFileName,
            ref string DatabaseFormat,
            bool outputToCALNEVIOStructure,
            ref TorroTec.DataField[] TheDatabaseFields,
            ref DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo,
            ref bool[] TheColumnHasData,
            ref int TheAnalysisPart,
            ref string TheOrganism,
            ref float ThePerctR,
            ref float ThePerctI,
            ref float ThePerctSDD,
            ref float ThePerctS,
            ref float ThePerctUnk,
            ref float ThePerctNonSusc,
            ref string[] TheProfileAbxHeadings,
            ref int TheNumIsolates,
            ref int TheGraphtTot,
            ref int TheRegressTot,
            ref float TheBETA0,
            ref float TheBETA1,
            ref float TheRegressionR,
            ref string TheSaTScanLocationVariable1,
            ref string TheSaTScanLocationVariable2,
            ref string TheSaTScanLocationVariable3,
            ref string TheSaTScanTimeVariable,
            ref bool IfAskExcelOpen,
            DateTime DalmeRix_Month = default(DateTime),
            string earsNetCAESARDataSource = "",
            bool earsNetCAESAR_HashSpecimenNumber = false,
            DateTime whoCandidaReportingPeriodStartDate = default(DateTime),
            DateTime whoCandidaReportingPeriodEndDate = default(DateTime),
            int dhis2NumberOfSummaryColumns = 0,
            DateTime dhis2LowestDate = default(DateTime),
            bool EnforceCodeLists = false)
        {
            // The try spans the whole export, so a failure in any query, writer or file move
            // reaches the catch at the end.
            try
            {
                // Created before the query block because the DalmeRix writer in the later dispatch
                // block reads it after that block has ended.
                CoreFieldPositions DatabaseFieldsPositions;
                DatabaseFieldsPositions = new CoreFieldPositions();
                // The command is bound to the temporary connection. Its CommandText stays empty
                // for scatterplots and for the SQLite formats, and the text-format branch tests
                // that emptiness to choose its reader.
                using (var outputCommand = new SQLiteCommand { Connection = tempFileConnection })
                {
                    // Select all records into the table (all fields)
                    if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && 
                        Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                    {
                        // The SELECT depends on the format. Text-like, Access and dBASE exports
                        // run it later. DalmeRix and the SQLite formats do their own reading,
                        // and scatterplots build no query at all.
                        string selectFormat = DatabaseFormat ?? "";
                        // A null DatabaseFormat becomes "" here, matches no constant and falls to
                        // the final else, which builds the default ordered SELECT.
                        if (selectFormat == TorroTec.DataFileFormats.DalmeRix)
                        {
                            // Unlike the default query, this one has no ORDER BY. When a DalmeRix
                            // table not named IsolateListing is sent to the text writer, its rows
                            // arrive in whatever order SQLite returns them.
                            outputCommand.CommandText = string.Format("SELECT * FROM [{0}]", InputRecordsetName);
                            // Field positions are found only for DalmeRix. The DalmeRix writer
                            // below is given the connection and these positions, not a reader.
                            DatabaseFieldsPositions.FindStandardFields(TheDatabaseFields, 1);
                        }
                        else if (selectFormat == TorroTec.DataFileFormats.SaTScan)
                        {
                            // Builds a grouped count from these parts: the optional ORGANISM
                            // column, up to three location variables, the count under
                            // IsoCountField and the time variable. For example, location 1 REGION,
                            // time SPEC_DATE, table T and no profile study give: SELECT [REGION],
                            // COUNT(1) AS [IsoCountField], [SPEC_DATE] FROM [T] GROUP BY
                            // [REGION],[SPEC_DATE] ORDER BY [SPEC_DATE] ASC, [REGION] ASC.
                            string Sql = "SELECT ";
                            // For a resistance profile study, ORGANISM is both selected and
                            // grouped, so the counts are split per organism. It is not added to
                            // the ORDER BY.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles) Sql += "[ORGANISM], ";
                            if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable1))
                            {
                                // A PROFILE column is wrapped in CASE TRIM(x) WHEN '' THEN '' ELSE
                                // x END, which turns a value made only of spaces into '' and
                                // leaves every other value untouched. For example, '   ' becomes
                                // '' while ' R ' stays ' R '. The alias keeps the output column
                                // named after the variable.
                                if (TheSaTScanLocationVariable1 == "PROFILE")
                                {
                                    Sql += string.Format("CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END AS [{0}]", TheSaTScanLocationVariable1);
                                }
                                else
                                {
                                    // A plain location variable is pasted into the SQL text as a
                                    // bracketed name, so it must name a column of the input table.
                                    Sql += string.Format("[{0}]", TheSaTScanLocationVariable1);
                                }
                                // Variable 2 is examined only inside the variable 1 block, and
                                // variable 3 only inside the variable 2 block. Setting variable 3
                                // while variable 2 is empty therefore has no effect.
                                if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable2))
                                {
                                    if (TheSaTScanLocationVariable2 == "PROFILE")
                                    {
                                        Sql += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END AS [{0}]", TheSaTScanLocationVariable2);
                                    }
                                    else
                                    {
                                        Sql += string.Format(", [{0}]", TheSaTScanLocationVariable2);
                                    }
                                    if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable3))
                                    {
                                        if (TheSaTScanLocationVariable3 == "PROFILE")
                                        {
                                            Sql += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END AS [{0}]", TheSaTScanLocationVariable3);
                                        }
                                        else
                                        {
                                            Sql += string.Format(", [{0}]", TheSaTScanLocationVariable3);
                                        }
                                    }
                                }
                            }

                            // The count and the time variable are always appended. Their leading
                            // comma needs location variable 1 to have been written just before it.
                            Sql += string.Format(", COUNT(1) AS [{0}], [{1}]", IsoCountField, TheSaTScanTimeVariable);
                            Sql += string.Format(" FROM [{0}]", InputRecordsetName);

                            // The GROUP BY repeats each selected expression, each followed by a
                            // comma, so every non-aggregated column in the SELECT is also grouped.
                            Sql += " GROUP BY ";
                            if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles) Sql += "[ORGANISM],";
                            if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable1))
                            {
                                if (TheSaTScanLocationVariable1 == "PROFILE")
                                {
                                    Sql += string.Format("CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END,", TheSaTScanLocationVariable1);
                                }
                                else
                                {
                                    Sql += string.Format("[{0}],", TheSaTScanLocationVariable1);
                                }
                                if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable2))
                                {
                                    if (TheSaTScanLocationVariable2 == "PROFILE")
                                    {
                                        Sql += string.Format("CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END,", TheSaTScanLocationVariable2);
                                    }
                                    else
                                    {
                                        Sql += string.Format("[{0}],", TheSaTScanLocationVariable2);
                                    }
                                    if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable3))
                                    {
                                        if (TheSaTScanLocationVariable3 == "PROFILE")
                                        {
                                            Sql += string.Format("CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END,", TheSaTScanLocationVariable3);
                                        }
                                        else
                                        {
                                            Sql += string.Format("[{0}],", TheSaTScanLocationVariable3);
                                        }
                                    }
                                }
                            }
                            // The time variable closes the GROUP BY and so absorbs the trailing
                            // comma that each earlier expression left.
                            Sql += string.Format("[{0}]", TheSaTScanTimeVariable);
                            // Rows are sorted by time first and then by the location expressions
                            // in order, so the writer receives them sorted by time.
                            Sql += string.Format(" ORDER BY [{0}] ASC", TheSaTScanTimeVariable);

                            if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable1))
                            {
                                if (TheSaTScanLocationVariable1 == "PROFILE")
                                {
                                    Sql += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END ASC", TheSaTScanLocationVariable1);
                                }
                                else
                                {
                                    Sql += string.Format(", [{0}] ASC", TheSaTScanLocationVariable1);
                                }
                                if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable2))
                                {
                                    if (TheSaTScanLocationVariable2 == "PROFILE")
                                    {
                                        Sql += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END ASC", TheSaTScanLocationVariable2);
                                    }
                                    else
                                    {
                                        Sql += string.Format(", [{0}] ASC", TheSaTScanLocationVariable2);
                                    }
                                    if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable3))
                                    {
                                        if (TheSaTScanLocationVariable3 == "PROFILE")
                                        {
                                            Sql += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END ASC", TheSaTScanLocationVariable3);
                                        }
                                        else
                                        {
                                            Sql += string.Format(", [{0}] ASC", TheSaTScanLocationVariable3);
                                        }
                                    }
                                }
                            }
                            outputCommand.CommandText = Sql;
                        }
                        else if (selectFormat == TorroTec.DataFileFormats.SQLite ||
                                 selectFormat == TorroTec.DataFileFormats.CALNEVIO_SQLite)
                        {
                            // Handled in SQLiteSaveRecordsetToFile
                        }
                        else
                        {
                            // Every other format reads the whole table in ascending order of the
                            // row index column.
                            outputCommand.CommandText = string.Format("SELECT * FROM [{0}] ORDER BY [{1}]", InputRecordsetName, TorroTec.DatabaseHelper.RowIndexColumnName);
                        }
                    }

                    // Recomputed outside the scatterplot check because the dispatch below also
                    // runs for scatterplot studies.
                    string exportFormat = DatabaseFormat ?? "";
                    if (exportFormat == TorroTec.DataFileFormats.Text ||
                        exportFormat == TorroTec.DataFileFormats.VECNA ||
                        exportFormat == TorroTec.DataFileFormats.SaTScan ||
                        exportFormat == TorroTec.DataFileFormats.Text_CALNEVIO ||
                        exportFormat == TorroTec.DataFileFormats.Text_Pipe)
                    {
                        // (a scatterplot builds no query: its writer is given the caller's table, as Excel is)
                        using(var outputReader_2 = string.IsNullOrEmpty(outputCommand.CommandText) ? outputReader : outputCommand.ExecuteReader())
                        {
                            // The enclosing using disposes whichever reader it was given,
                            // including the caller's outputReader when no query was built. This
                            // call passes the caller's EnforceCodeLists flag, while the same
                            // writer called for non-listing tables further down gets false.
                            SaveRecordsetToTextFile(
                                TheOutputFilePath,
                                TheOutputFileName,
                                TheDatabaseFields,
                                TheDatabaseFieldsOtherInfo,
                                TheColumnHasData,
                                TheSaTScanLocationVariable1,
                                TheSaTScanLocationVariable2,
                                TheSaTScanLocationVariable3,
                                TheSaTScanTimeVariable,
                                DatabaseFormat,
                                outputReader_2,
                                EnforceCodeLists);
                        }
                    }
                    else if (exportFormat == TorroTec.DataFileFormats.EARSNetCAESAR ||
                             exportFormat == TorroTec.DataFileFormats.DalmeRix ||
                             exportFormat == TorroTec.DataFileFormats.GLASS_Fungi ||
                             exportFormat == TorroTec.DataFileFormats.WHO_IndividualStudy ||
                             exportFormat == TorroTec.DataFileFormats.PAHO_ReLAVRA)
                    {
                        // Only tables whose name begins with IsolateListing reach the
                        // format-specific writers. Any other analysis table in these formats is
                        // written by SaveRecordsetToTextFile with code lists not enforced.
                        if (InputRecordsetName.StartsWith("IsolateListing"))
                        {
                            if (exportFormat == TorroTec.DataFileFormats.EARSNetCAESAR ||
                                exportFormat == TorroTec.DataFileFormats.GLASS_Fungi ||
                                exportFormat == TorroTec.DataFileFormats.WHO_IndividualStudy ||
                                exportFormat == TorroTec.DataFileFormats.PAHO_ReLAVRA)
                            {
                                // These four formats read from the query built earlier, which for
                                // them is the default SELECT ordered by row index.
                                using (var noAdvancedFilteringReader = outputCommand.ExecuteReader())
                                {
                                    // The writer receives one combined path. The data source,
                                    // hashing flag and reporting period dates are the optional
                                    // parameters, passed through unchanged.
                                    modAnalysisRoutines.EARSNetRoutines.SaveRecordset(
                                        noAdvancedFilteringReader,
                                        TheOutputFilePath + TheOutputFileName,
                                        DatabaseFormat,
                                        earsNetCAESARDataSource,
                                        earsNetCAESAR_HashSpecimenNumber,
                                        whoCandidaReportingPeriodStartDate,
                                        whoCandidaReportingPeriodEndDate);
                                }
                            }
                            else if (exportFormat == TorroTec.DataFileFormats.DalmeRix)
                            {
                                // DalmeRix receives the connection itself and the positions filled
                                // earlier, not a reader, so no command runs on this path. An
                                // omitted DalmeRix_Month arrives as DateTime.MinValue.
                                CALNEVIO.DalmeRix.Library.CommonRoutines.SaveRecordset(
                                    tempFileConnection,
                                    DatabaseFieldsPositions,
                                    TheOutputFilePath,
                                    TheOutputFileName,
                                    DalmeRix_Month);
                            }
                        }
                        else
                        {
                            // The command is always executed here, so its text must be set. For
                            // DalmeRix that text is the unordered SELECT *.
                            using (var outputReader_2 = outputCommand.ExecuteReader())
                            {
                                SaveRecordsetToTextFile(
                                    TheOutputFilePath,
                                    TheOutputFileName,
                                    TheDatabaseFields,
                                    TheDatabaseFieldsOtherInfo,
                                    TheColumnHasData,
                                    TheSaTScanLocationVariable1,
                                    TheSaTScanLocationVariable2,
                                    TheSaTScanLocationVariable3,
                                    TheSaTScanTimeVariable,
                                    DatabaseFormat,
                                    outputReader_2,
                                    false);
                            }
                        }
                    }
                    else if (exportFormat == TorroTec.DataFileFormats.Excel ||
                             exportFormat == TorroTec.DataFileFormats.PDF)
                    {
                        // No count query runs for scatterplots, so the Excel writer receives 0 for
                        // them.
                        long NumRows = 0;
                        if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod &&
                            Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                        {
                            // The row count comes from the table named by InputRecordsetName,
                            // while the rows themselves come from the caller's outputReader, so
                            // both must describe the same data.
                            using (var cmd = new SQLiteCommand(string.Format("SELECT COUNT(1) FROM [{0}]", InputRecordsetName), tempFileConnection))
                            {
                                NumRows = TorroTec.DatabaseHelper.NullSafeLong(cmd.ExecuteScalar(), 0);
                            }
                        }

                        string OutputPath = TheOutputFilePath;
                        string OutputFilename = TheOutputFileName;
                        bool exportPdf = false;
                        // A PDF export first writes an ordinary workbook in
                        // Globals.TemporaryFilesPath under a new GUID followed by .xlsx. The batch
                        // run below then produces the report from it.
                        if ((DatabaseFormat ?? "") == (TorroTec.DataFileFormats.PDF ?? ""))
                        {
                            exportPdf = true;
                            OutputPath = Globals.TemporaryFilesPath;
                            OutputFilename = string.Format("{0}.xlsx", Guid.NewGuid().ToString());
                        }

                        // The first argument is always the Excel format, even for PDF; exportPdf
                        // travels as the last argument. The caller's outputReader is used
                        // directly, not outputCommand.
                        modExcelRoutines.ExcelSaveRecordsetToFile(
                            TorroTec.DataFileFormats.Excel,
                            OutputPath,
                            OutputFilename,
                            outputReader,
                            NumRows,
                            TheDatabaseFields,
                            TheDatabaseFieldsOtherInfo,
                            TheColumnHasData,
                            ref TheAnalysisPart,
                            TheOrganism,
                            ThePerctR,
                            ThePerctI,
                            ThePerctSDD,
                            ThePerctS,
                            ThePerctUnk,
                            ThePerctNonSusc,
                            TheProfileAbxHeadings,
                            TheNumIsolates,
                            TheGraphtTot,
                            TheRegressTot,
                            TheBETA0,
                            TheBETA1,
                            TheRegressionR,
                            IfAskExcelOpen,
                            exportPdf);

                        if (exportPdf)
                        {
                            // DateTime.Now.ToString applies this pattern to build the suffix for
                            // backups of files about to be replaced, so each earlier copy keeps a
                            // name that carries the time of the move.
                            string VersionString = "_yyyyMMdd_HHmmss.bak";

                            // Backup original files if they exists and updated versions
                            string MicrobiologyDataExcelFile = string.Format("{0}microbiology_data.xlsx", CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path);
                            // An existing workbook is renamed out of the way first, because
                            // File.Move throws when its destination already exists.
                            if (File.Exists(MicrobiologyDataExcelFile))
                            {
                                File.Move(MicrobiologyDataExcelFile, MicrobiologyDataExcelFile + DateTime.Now.ToString(VersionString));
                            }
                            // The new workbook is moved into the AMASS_3_1_Path folder under the
                            // fixed name. That setting is joined by concatenation, so it must end
                            // with a separator.
                            File.Move(OutputPath + OutputFilename, MicrobiologyDataExcelFile);

                            string DictionaryForMicrobiologyDataExcelFile = string.Format("{0}dictionary_for_microbiology_data.xlsx", CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path);
                            // Each run copies the dictionary workbook from the application code
                            // folder, after any earlier copy in the AMASS_3_1_Path folder has been
                            // backed up.
                            string DictionaryForMicrobiologyDataExcelFile_2 = string.Format("{0}dictionary_for_microbiology_data.xlsx", Globals.s_applicationCodePath);
                            if (File.Exists(DictionaryForMicrobiologyDataExcelFile))
                            {
                                File.Move(DictionaryForMicrobiologyDataExcelFile, DictionaryForMicrobiologyDataExcelFile + DateTime.Now.ToString(VersionString));
                            }
                            // File.Copy without overwrite fails if the target exists; the rename
                            // just above prevents that.
                            File.Copy(DictionaryForMicrobiologyDataExcelFile_2, DictionaryForMicrobiologyDataExcelFile);

                            string AMR_SurveillanceReportPdf = string.Format("{0}AMR_surveillance_report.pdf", CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path);
                            // Any older report is moved away before the run, so a report found
                            // afterwards was written after this point.
                            if (File.Exists(AMR_SurveillanceReportPdf))
                            {
                                File.Move(AMR_SurveillanceReportPdf, AMR_SurveillanceReportPdf + DateTime.Now.ToString(VersionString));
                            }

                            // Run AMASS
                            string AmassBatchFilePath = CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path + AMASS.AMASS_BatchFileName;
                            // UseShellExecute must be false for CreateNoWindow to take effect. The
                            // batch file runs in the AMASS_3_1_Path folder, and WaitForExit blocks
                            // this thread, with no timeout, until it ends.
                            using (var process = new Process())
                            {
                                process.StartInfo = new ProcessStartInfo(AmassBatchFilePath)
                                {
                                    UseShellExecute = false,
                                    CreateNoWindow = true,
                                    WorkingDirectory = CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path
                                };
                                process.Start();
                                process.WaitForExit();
                                // A nonzero exit code returns false at once without passing
                                // through the error handler. The staged workbook, the dictionary
                                // and the backups stay where they are.
                                if (process.ExitCode != 0)
                                {
                                    return false;
                                }

                                // Move the final AMR report to the target directory and clean up
                                if (File.Exists(AMR_SurveillanceReportPdf))
                                {
                                    // File.Move does not overwrite, so an existing file at the
                                    // requested output path is deleted first.
                                    if (File.Exists(TheOutputFilePath + TheOutputFileName))
                                    {
                                        File.Delete(TheOutputFilePath + TheOutputFileName);
                                    }
                                    File.Move(AMR_SurveillanceReportPdf, TheOutputFilePath + TheOutputFileName);
                                    // Only the staged input copies are removed; the timestamped
                                    // backups are kept.
                                    File.Delete(MicrobiologyDataExcelFile);
                                    File.Delete(DictionaryForMicrobiologyDataExcelFile);
                                }
                            }
                        }
                    }
                    else if (exportFormat == TorroTec.DataFileFormats.Access)
                    {
                        // The Access writer receives a reader over the default query, ordered by
                        // row index.
                        using(var outputReader_2 = outputCommand.ExecuteReader())
                        {
                            AccessSaveRecordsetToFile(
                                ref TheOutputFilePath,
                                ref TheOutputFileName,
                                outputReader_2,
                                ref TheDatabaseFields,
                                ref TheDatabaseFieldsOtherInfo,
                                ref TheColumnHasData,
                                ref TheAnalysisPart);
                        }
                    }
                    else if (exportFormat == TorroTec.DataFileFormats.SQLite ||
                             exportFormat == TorroTec.DataFileFormats.CALNEVIO_SQLite)
                    {
                        // No reader is created here. The SQLite writer copies straight from the
                        // table named InputRecordsetName on tempFileConnection.
                        SQLiteSaveRecordsetToFile(
                            tempFileConnection,
                            InputRecordsetName,
                            TheOutputFilePath,
                            TheOutputFileName,
                            outputToCALNEVIOStructure,
                            TheDatabaseFields,
                            TheDatabaseFieldsOtherInfo,
                            TheColumnHasData,
                            TheAnalysisPart);
                    }
                    else if (exportFormat == TorroTec.DataFileFormats.dBASE ||
                             exportFormat == TorroTec.DataFileFormats.dBASEIII)
                    {
                        using(var outputReader_2 = outputCommand.ExecuteReader())
                        {
                            // With no rows, nothing is written and no dBASE file is created, yet
                            // the method still returns true.
                            if (outputReader_2.HasRows)
                            {
                                // The copy is 1-based like TheDatabaseFields: slot 0 stays empty
                                // and kept fields fill slots from 1 upward, so Count()+1 slots
                                // hold every field.
                                var TheDatabaseFields_2 = new TorroTec.DataField[(TheDatabaseFields.Count() + 1)];
                                int i_RecordsCount = 0;
                                for (int i_IndexDb2 = 1, loopTo = TheDatabaseFields.Count() - 1; i_IndexDb2 <= loopTo; i_IndexDb2++)
                                {
                                    bool IfAddColumn = false;
                                    // A nosocomial listing keeps every field, and other studies
                                    // decide by ColumnExportStatus. Unlike in the Access and
                                    // SQLite writers, no s_columnFieldsRegex match forces a column
                                    // in here.
                                    if (Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing)
                                    {
                                        IfAddColumn = true;
                                    }
                                    else
                                    {
                                        // The status is matched exactly and case-sensitively. A
                                        // null status becomes "" and, like any unknown value,
                                        // falls to default and keeps the column.
                                        switch (TheDatabaseFieldsOtherInfo[i_IndexDb2].ColumnExportStatus ?? "")
                                        {
                                            // Check to see if we want <include> the column in the output
                                            case "NO_EXPORT":
                                                {
                                                    IfAddColumn = false;
                                                    break;
                                                }

                                            case "EXPORT":
                                                {
                                                    IfAddColumn = true;
                                                    break;
                                                }

                                            // EXPORTABLE defers to TheColumnHasData at the same
                                            // index, so that array must run parallel to
                                            // TheDatabaseFields.
                                            case "EXPORTABLE":
                                                {
                                                    // Need to check if variables has data, if so, include, else not.
                                                    IfAddColumn = TheColumnHasData[i_IndexDb2];
                                                    break;
                                                }

                                            default:
                                                {
                                                    // Default to column must be exported, maybe if it's a control field in which the format should have a lookup,
                                                    // not use the lookup on export
                                                    IfAddColumn = true;
                                                    break;
                                                }
                                        }
                                    }

                                    if (IfAddColumn)
                                    {
                                        // The counter is incremented before the store, so the
                                        // first kept field lands in slot 1 and the final count
                                        // equals the last filled slot.
                                        i_RecordsCount++;
                                        TheDatabaseFields_2[i_RecordsCount] = TheDatabaseFields[i_IndexDb2];
                                    }
                                }

                                // Trims the array to the kept fields plus slot 0. With 10 fields
                                // of which 4 are kept, it ends with length 5.
                                Array.Resize(ref TheDatabaseFields_2, i_RecordsCount + 1);
                                var headers = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(TheDatabaseFields_2);
                                // The file uses the Windows OEM encoding chosen for the
                                // laboratory's country code. The writer is disposed when the using
                                // block ends.
                                using (var dBASEFile = new TorroTec.dBASE_Library.Writer(TheOutputFilePath + TheOutputFileName, headers, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                {
                                    // Appends every row of the reader. Checking HasRows above did
                                    // not advance it, so no row is skipped.
                                    dBASEFile.AppendRecordsFromReader(outputReader_2);
                                }
                            }
                        }
                    }
                    else if (exportFormat == TorroTec.DataFileFormats.DHIS2)
                    {
                        // Only three study types produce a DHIS2 file. Any other study leaves
                        // through default without writing, and the method returns true.
                        switch (Globals.Analysis.Study)
                        {
                            case AnalysisStudyTypes.IsolateListing:
                            case AnalysisStudyTypes.IsolateListingSummary:
                                // A listing-summary study, or part 2 of an isolate listing, takes
                                // the summary export. Any other part of an isolate listing takes
                                // the line-listing export.
                                if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary || TheAnalysisPart == 2)
                                {
                                    string exportFileName;
                                    // The summary study takes OutputFileName1 from the DHIS2
                                    // options and part 2 of the listing takes OutputFileName2.
                                    if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary)
                                    {
                                        exportFileName = Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName1;
                                    }
                                    else
                                    {
                                        exportFileName = Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName2;
                                    }

                                    // The three row variables are indices into s_labDataFields,
                                    // and their dbName values are passed on. The last argument is
                                    // the negation of LineListSummaryByIsolate.
                                    TorroTec.DHIS2.Library.IsolateSummaryExport(
                                        tempFileConnection,
                                        InputRecordsetName,
                                        Globals.s_analysisExportFiles.DHIS2_Options,
                                        Globals.s_allOrganismsTable,
                                        Globals.s_specimens,
                                        exportFileName,
                                        Globals.Laboratory.CountryCode,
                                        Globals.Laboratory.LaboratoryCode,
                                        Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable1].dbName,
                                        Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable2].dbName,
                                        Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable3].dbName,
                                        Globals.Analysis.ListingSummaryColumnTimeInterval,
                                        dhis2NumberOfSummaryColumns,
                                        dhis2LowestDate,
                                        !Globals.s_analysisOptions.LineListSummaryByIsolate);
                                }
                                else
                                {
                                    TorroTec.DHIS2.Library.IsolateListingExport(
                                        tempFileConnection,
                                        InputRecordsetName,
                                        Globals.s_analysisExportFiles.DHIS2_Options,
                                        Globals.s_labDataFields);
                                }
                                break;

                            case AnalysisStudyTypes.SusceptibilitySummary:
                                // Accepted only when row variables 2 and 3 are both nonzero and at
                                // least one of their fields is the specimen date field. For
                                // example, variable 2 on the specimen date and variable 3 on any
                                // other field passes, while two non-date fields throw.
                                if (Globals.Analysis.RisSummaryRowVariable2 != 0 &&
                                    Globals.Analysis.RisSummaryRowVariable3 != 0 &&
                                    ((Globals.s_labDataFields[Globals.Analysis.RisSummaryRowVariable2].dbName ?? "") == (TorroTec.CommonFields.Specimen.SpecimenDate ?? "") || (Globals.s_labDataFields[Globals.Analysis.RisSummaryRowVariable3].dbName ?? "") == (TorroTec.CommonFields.Specimen.SpecimenDate ?? "")))
                                {
                                    // RISCounts must also be on. Otherwise an ArgumentException is
                                    // thrown, as when the check above fails, and the outer catch
                                    // turns it into a false return.
                                    if (Globals.s_analysisOptions.RISCounts)
                                    {
                                        // Only the first of the RIS summary column variables is
                                        // passed to the export.
                                        TorroTec.DHIS2.Library.PercentSusceptibilitySummaryExport(
                                            tempFileConnection,
                                            InputRecordsetName,
                                            Globals.s_analysisExportFiles.DHIS2_Options,
                                            Globals.s_allOrganismsTable,
                                            Globals.s_specimens,
                                            Globals.Laboratory.CountryCode,
                                            Globals.Laboratory.LaboratoryCode,
                                            Globals.Analysis.RisSummaryColumnVariables.First(),
                                            Globals.s_labDrugs,
                                            Globals.s_labDataFields[Globals.Analysis.RisSummaryRowVariable2].dbName,
                                            Globals.Analysis.RisSummaryRowTimeInterval2,
                                            Globals.s_labDataFields[Globals.Analysis.RisSummaryRowVariable3].dbName,
                                            Globals.Analysis.RisSummaryRowTimeInterval3);
                                    }
                                    else
                                    {
                                        throw new ArgumentException("Invalid arguments.");
                                    }
                                }
                                else
                                {
                                    throw new ArgumentException("Invalid arguments.");
                                }
                                break;

                            case AnalysisStudyTypes.IsolateAlerts:
                                // Only part 1 of an isolate alert listing exports. An alert run
                                // that is not a listing, or any other part, throws and so returns
                                // false.
                                if (Globals.Analysis.IsolateAlertListing && TheAnalysisPart == 1)
                                {
                                    TorroTec.DHIS2.Library.IsolateAlertListingExport(
                                        tempFileConnection,
                                        InputRecordsetName,
                                        Globals.s_analysisExportFiles.DHIS2_Options,
                                        TheDatabaseFields);
                                }
                                else
                                {
                                    throw new ArgumentException("Invalid arguments.");
                                }
                                break;
                            default:
                                // Not export
                                break;
                        }
                    }
                    else
                    {
                        // Any format not matched above throws here, and the catch turns that into
                        // a false return.
                        throw new NotImplementedException(string.Format("{0} {1}", TorroTec.TorroTec_Resources.Resources.UnimplementedExportFormat, DatabaseFormat));
                    }

                    // Reached after any branch that finished without an exception or an early
                    // return.
                    return true;
                }
            }
            catch (Exception exception)
            {
                bool errorHandled = false;
                // The exception is reported through SystemErrorHandler under the name
                // SaveRecordsetToFile. The method returns false whatever the handler sets in
                // errorHandled.
                modMiscellaneous.SystemErrorHandler(exception, "SaveRecordsetToFile", ModuleName, false, ref errorHandled, false);
            }
            return false;
        }

        /// <summary>
        /// Appends the reader's rows to a table in an Access file, creating the file if it is
        /// missing and either reusing a matching table or creating a new numbered one. The reader
        /// must be positioned before its first row and expose a column for every kept field name.
        /// With no catch here, OleDb and file failures propagate to the caller; otherwise it
        /// returns true.
        /// </summary>
        public static bool AccessSaveRecordsetToFile(
            ref string TheOutputFilePath,
            ref string TheOutputFileName,
            SQLiteDataReader inputReader,
            ref TorroTec.DataField[] TheDatabaseFields,
            ref DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo,
            ref bool[] TheColumnHasData,
            ref int TheAnalysisPart)
        {
            bool Ifglass = false;
            bool IftestPipe = false;
            bool IfCALNEVIOIndiv = false;
            bool IfCAESAR = false;
            // GetAnalysisInfo returns the base name for the output table. The fields and has-data
            // arrays go in by ref, so the filtering below uses whatever the call leaves in them.
            string TempRecordsetName = modAnalysisRoutines.GetAnalysisInfo(
                ref TheAnalysisPart,
                ref TheDatabaseFields,
                ref TheColumnHasData,
                ref Ifglass,
                ref IftestPipe,
                ref IfCALNEVIOIndiv,
                ref IfCAESAR);
            
            bool IfThisIsA_ClusterReport_MonthIsoTable = false;
            string ThisIsA_ClusterReport_MonthIsoTable_TableName = string.Empty;
            int i_NonSystemTables;
            bool Exists = false;

            // FileExists reports through its return value; the ref flag is a separate output. A
            // missing file is created empty before any connection opens it.
            if (!FileExists(TheOutputFilePath, TheOutputFileName, false, ref Exists))
            {
                TorroTec.LegacyDatabaseLibrary.CreateAccessFile(TheOutputFilePath, TheOutputFileName);
            }

            // 1-based copy of the kept fields: slot 0 stays empty and the loop reads
            // TheDatabaseFields from slot 1.
            var TheDatabaseFields_2 = new TorroTec.DataField[TheDatabaseFields.Count() + 1];
            int i_RecordsCount = 0;
            for (int i_IndexDb2 = 1, loopTo = TheDatabaseFields.Length-1; i_IndexDb2 <= loopTo; i_IndexDb2++)
            {
                bool IfAddColumn = false;
                if (Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing)
                {
                    IfAddColumn = true;
                }
                else
                {
                    // The status is compared exactly and case-sensitively. A null or unknown
                    // status falls to default and keeps the column.
                    switch (TheDatabaseFieldsOtherInfo[i_IndexDb2].ColumnExportStatus ?? "")
                    {
                        // Check to see if we want <include> the column in the output
                        case "NO_EXPORT":
                            {
                                IfAddColumn = false;
                                break;
                            }

                        case "EXPORT":
                            {
                                IfAddColumn = true;
                                break;
                            }

                        case "EXPORTABLE":
                            {
                                // Need to check if variables has data, if so, include, else not.
                                IfAddColumn = TheColumnHasData[i_IndexDb2];
                                break;
                            }

                        default:
                            {
                                // Default to column must be exported, maybe if it's a control field in which the format should have a lookup,
                                // not use the lookup on export
                                IfAddColumn = true;
                                break;
                            }
                    }

                    // A dbName matching s_columnFieldsRegex is kept whatever its export status,
                    // even NO_EXPORT.
                    if(s_columnFieldsRegex.IsMatch(TheDatabaseFields[i_IndexDb2].dbName))
                    {
                        IfAddColumn = true;
                    }
                }

                if (IfAddColumn)
                {
                    i_RecordsCount++;
                    TheDatabaseFields_2[i_RecordsCount] = TheDatabaseFields[i_IndexDb2];
                }
            }

            // Trims the array to slot 0 plus the kept fields, e.g. length 4 when three fields
            // survive.
            Array.Resize(ref TheDatabaseFields_2, i_RecordsCount + 1);

            using (var NewAccessDB_Connection = new OleDbConnection(TorroTec.DatabaseHelper.GetConnectionString(TheOutputFilePath + TheOutputFileName, false)))
            {
                NewAccessDB_Connection.Open();

                // Reset recordset used (table names)
                using(var tablesDataTable = NewAccessDB_Connection.GetSchema(OleDbMetaDataCollectionNames.Tables))
                {
                    // Only rows whose TABLE_TYPE is TABLE are counted, so system tables and views
                    // do not shift the numbering of new tables.
                    using(var view = new DataView(tablesDataTable) { RowFilter = "[TABLE_TYPE] = 'TABLE'" })
                    {
                        i_NonSystemTables = view.Count;

                        // An existing table is looked for only in cluster alert studies or while a
                        // GLASS export runs. Every other call creates a new numbered table.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts || Globals.s_glassExportRunning)
                        {
                            // Query table names
                            for (int i = 0, loopTo1 = view.Count - 1; i <= loopTo1; i++)
                            {
                                string TableName = TorroTec.DatabaseHelper.NullSafeString(view[i]["TABLE_NAME"]);
                                // If this is a GLASS special file, then check if it has same field names, if so, then it's a month table
                                if (TableName.Contains(TempRecordsetName))
                                {
                                    using (var columnDataTable = TorroTec.DataManipulation.AccessManipulationLibrary.Get_AccessSchemaDataTable(NewAccessDB_Connection, TableName))
                                    {
                                        // A candidate must have exactly as many columns as there
                                        // are kept fields, slot 0 excluded.
                                        if (TheDatabaseFields_2.Skip(1).Count() != columnDataTable.Rows.Count)
                                        {
                                            continue;
                                        }
                                        bool isClusterMonthIsoTable = true;
                                        for (int j = 1, loopTo2 = Information.UBound(TheDatabaseFields_2, 1); j <= loopTo2; j++)
                                        {
                                            // Schema rows are compared by position, so a table
                                            // with the same names in a different order does not
                                            // match.
                                            string fieldDbName = TorroTec.DatabaseHelper.NullSafeString(columnDataTable.Rows[j - 1]["COLUMN_NAME"]);
                                            if ((TheDatabaseFields_2[j].dbName ?? "") != (fieldDbName ?? ""))
                                            {
                                                isClusterMonthIsoTable = false;
                                                break;
                                            }
                                        }
                                        if (isClusterMonthIsoTable == true)
                                        {
                                            IfThisIsA_ClusterReport_MonthIsoTable = true;
                                            ThisIsA_ClusterReport_MonthIsoTable_TableName = TableName;
                                            // The first matching table wins, and the rows are
                                            // appended to it.
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                var databaseLegacyFields = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(TheDatabaseFields_2);
                string currentRecordsetName;
                if (IfThisIsA_ClusterReport_MonthIsoTable == true)
                {
                    currentRecordsetName = ThisIsA_ClusterReport_MonthIsoTable_TableName;
                }
                else
                {
                    // New tables are numbered one past the count of user tables. With 2 existing
                    // tables, the new one is named 3 - followed by the base name.
                    i_NonSystemTables += 1;
                    currentRecordsetName = string.Format("{0} - {1}", i_NonSystemTables, TempRecordsetName);

                    // The table is created from the file path through CreateAccessTable, not
                    // through NewAccessDB_Connection. The thread then waits 5000 ms before the
                    // insert statement is built against the table.
                    TorroTec.DataManipulation.AccessManipulationLibrary.CreateAccessTable(
                        TheOutputFilePath + TheOutputFileName,
                        currentRecordsetName,
                        databaseLegacyFields);
                    Thread.Sleep(5000);
                }

                // Both lists follow kept-field order. For example, fields A and B give "[A], [B]"
                // and "?, ?".
                string strSQLFields = string.Join(", ", TheDatabaseFields_2.Skip(1).Select(f => $"[{f.dbName}]"));
                string strSQLValues = string.Join(", ", TheDatabaseFields_2.Skip(1).Select(f => "?"));

                // OleDb binds ? placeholders by position, so parameters must be added in the order
                // of strSQLFields, as the loop below does.
                using(var databaseInsertCommand = new OleDbCommand(string.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", currentRecordsetName, strSQLFields, strSQLValues), NewAccessDB_Connection))
                {
                    // Maps each kept field name to its parameter position. Dictionary.Add throws
                    // an ArgumentException if two kept fields share a dbName.
                    var columnIndex = new Dictionary<string, int>();
                    for (int index = 1, loopTo = TheDatabaseFields_2.Count() - 1; index <= loopTo; index++)
                    {
                        columnIndex.Add(TheDatabaseFields_2[index].dbName, index - 1);
                        // databaseLegacyFields is read at index - 1, so it is treated as
                        // zero-based with one entry per kept field. Text parameters receive the
                        // field's MaxStringLength as their size; other types receive only the
                        // mapped OleDb type.
                        if (databaseLegacyFields[index - 1].Value.FieldType == typeof(string))
                        {
                            databaseInsertCommand.Parameters.Add(new OleDbParameter("?", TorroTec.DataManipulation.ManipulationLibrary.MapDataTypeToOleDbDataType(databaseLegacyFields[index - 1].Value.FieldType), (int)databaseLegacyFields[index - 1].Value.MaxStringLength));
                        }
                        else
                        {
                            databaseInsertCommand.Parameters.Add(new OleDbParameter("?", TorroTec.DataManipulation.ManipulationLibrary.MapDataTypeToOleDbDataType(databaseLegacyFields[index-1].Value.FieldType)));
                        }
                    }
                    // Prepared once and reused for every row; only the parameter values change.
                    databaseInsertCommand.Prepare();

                    // Each row becomes its own INSERT with no enclosing transaction, so rows
                    // inserted before a failure stay in the file.
                    while (inputReader.Read())
                    {
                        for (int index = 1, loopTo = TheDatabaseFields_2.Count() - 1; index <= loopTo; index++)
                        {
                            string fieldDbName = TheDatabaseFields_2[index].dbName;
                            // Values are read from the reader by column name, so every kept field
                            // must be a column of the reader's result. A NULL arrives as
                            // DBNull.Value and is passed on as such.
                            databaseInsertCommand.Parameters[columnIndex[fieldDbName]].Value = inputReader[fieldDbName];
                        }
                        databaseInsertCommand.ExecuteNonQuery();
                    }
                }
            }

            return true;
        }

#endregion

        // SQLiteSaveRecordsetToFile is brought over from modDatabaseTools.FileExport.AccessAndSQLiteCopy.cs, the left-out copy of this file
        /// <summary>
        /// Here the input is a table on the caller's connection rather than a reader, and the
        /// output file is attached to that connection for a set-based copy.
        /// </summary>
        public static bool SQLiteSaveRecordsetToFile(SQLiteConnection connection, string inputTableName, string TheOutputFilePath, string TheOutputFileName, bool outputToCALNEVIOStructure, DataField[] TheDatabaseFields, DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo, bool[] TheColumnHasData, int TheAnalysisPart)
        {
            bool ColumnOnly_TheNosocomialRegimenColumn = false;
            bool ColumnOnly_TheNosocomialRegimenResultsColumn = false;
            bool ColumnOnly_TheAMEndColumn = false;
            bool ColumnOnly_TheMICEndColumn = false;
            // TheDatabaseFields and TheColumnHasData are by-value parameters passed on by ref, so
            // the call can change only this method's references, not the caller's.
            string TheAnalysisTableNameBase = modAnalysisRoutines.GetAnalysisInfo(ref TheAnalysisPart, ref TheDatabaseFields, ref TheColumnHasData, ref ColumnOnly_TheNosocomialRegimenColumn, ref ColumnOnly_TheNosocomialRegimenResultsColumn, ref ColumnOnly_TheAMEndColumn, ref ColumnOnly_TheMICEndColumn);

            // For CALNEVIO structure output the base becomes the isolates table name, so both
            // matching and creation target that table.
            if (outputToCALNEVIOStructure)
            {
                TheAnalysisTableNameBase = DatabaseHelper.IsolatesTableName;
            }

            // Record the first existing table that can receive the rows. They stay unset outside
            // cluster alert and GLASS runs, where a table is always created.
            bool foundMatch = false;
            string matchingTableName = string.Empty;

            int tableNameSuffix;

            bool CheckForCaseInsensitiveFileExists = false;
            // fileExists comes from the return value; CheckForCaseInsensitiveFileExists is a
            // separate ref output.
            bool fileExists = FileExists(TheOutputFilePath, TheOutputFileName, false, ref CheckForCaseInsensitiveFileExists);

            if (!fileExists)
            {
                // A missing output file is created as an empty SQLite database; an existing one is
                // reused with its tables.
                SQLite_Database.CreateDatabase(TheOutputFilePath + TheOutputFileName);
            }

            // This array has one more slot than the Access routine's. Slot 1 holds the row index
            // column, typed as integer, and kept fields start at slot 2.
            var sourceFields = new DataField[TheDatabaseFields.Count() + 1 + 1];
            sourceFields[1] = new DataField() { dbName = DatabaseHelper.RowIndexColumnName, dbType = FieldTypes.Integer_ };
            int totalFields = 1;

            // Reads TheDatabaseFields from slot 1; slot 0 is not a field.
            for (int fieldIndex = 1, loopTo = TheDatabaseFields.Count() - 1; fieldIndex <= loopTo; fieldIndex++)
            {
                bool includeColumn = false;

                // The selection rules match the Access routine: all fields for a nosocomial
                // listing, otherwise by export status, with s_columnFieldsRegex forcing inclusion.
                if (Globals.Analysis.Study is AnalysisStudyTypes.NosocomialListing)
                {
                    // All columns were selected
                    includeColumn = true;
                }
                else
                {
                    string ColumnExportStatus = TheDatabaseFieldsOtherInfo[fieldIndex].ColumnExportStatus ?? "";

                    // The status is already non-null, so the switch compares exact, case-sensitive
                    // strings, and any unknown status keeps the column.
                    switch (ColumnExportStatus ?? "")
                    {
                        case "NO_EXPORT":
                            {
                                includeColumn = false;
                                break;
                            }
                        case "EXPORT":
                            {
                                includeColumn = true;
                                break;
                            }
                        case "EXPORTABLE":
                            {
                                // EXPORTABLE keeps the column only where TheColumnHasData is true
                                // at the same index.
                                includeColumn = TheColumnHasData[fieldIndex];
                                break;
                            }

                        default:
                            {
                                includeColumn = true;
                                break;
                            }
                    }

                    // A name matching s_columnFieldsRegex is kept even when its status is
                    // NO_EXPORT.
                    if (s_columnFieldsRegex.IsMatch(TheDatabaseFields[fieldIndex].dbName))
                    {
                        includeColumn = true;
                    }
                }

                if (includeColumn)
                {
                    // totalFields starts at 1 for the row index slot, so the first kept field goes
                    // into slot 2.
                    totalFields += 1;
                    sourceFields[totalFields] = TheDatabaseFields[fieldIndex];
                }
            }

            // With 5 kept fields the length becomes 7: the empty slot 0, the row index column and
            // the five fields.
            System.Array.Resize(ref sourceFields, totalFields + 1);

            string tableDef;
            // A separate connection opens the output file for schema reads and table creation. It
            // is disposed before the copy, which goes through the attached database instead.
            using (var outputConnection = new SQLiteConnection(GetSQLiteConnectionString(TheOutputFilePath + TheOutputFileName, false)))
            {
                outputConnection.Open();
                using (var schemaTable = outputConnection.GetSchema(SQLiteMetaDataCollectionNames.Tables))
                {
                    var view = new DataView(schemaTable);
                    view.RowFilter = "[TABLE_TYPE] = 'TABLE'";
                    using (var dataView = view)
                    {
                        // Starts one below the user table count, so after the increment a new
                        // table takes the current count: with 2 existing tables it is named "2 - "
                        // followed by the base.
                        tableNameSuffix = dataView.Count - 1;

                        // An existing table is matched only in cluster alert studies or while a
                        // GLASS export runs.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts || Globals.s_glassExportRunning)
                        {
                            // Now cycle through the database checking if the table fields match.
                            for (int tableIndex = 0, loopTo1 = dataView.Count - 1; tableIndex <= loopTo1; tableIndex++)
                            {
                                string tableName = DatabaseHelper.NullSafeString(dataView[tableIndex]["TABLE_NAME"]);
                                // Contains is a substring test, so any table whose name includes
                                // the base is a candidate. The column check then decides.
                                if (tableName.Contains(TheAnalysisTableNameBase))
                                {
                                    using (var tableSchema = Get_SQLiteSchemaDataTable(outputConnection, tableName))
                                    {
                                        // The count and the names compared include the row index
                                        // column, so an existing table matches only if that column
                                        // comes first.
                                        if (sourceFields.Skip(1).Count() != tableSchema.Rows.Count)
                                        {
                                            // A column count that differs from the row index plus
                                            // kept fields rules the table out.
                                            continue;
                                        }

                                        bool allFieldsTheSame = true;
                                        for (int fieldIndex = 1, loopTo4 = Information.UBound(sourceFields, 1); fieldIndex <= loopTo4; fieldIndex++)
                                        {
                                            // Schema rows are compared by position, so column
                                            // order must match as well as the names.
                                            string name = DatabaseHelper.NullSafeString(tableSchema.Rows[fieldIndex - 1]["COLUMN_NAME"]);

                                            if ((sourceFields[fieldIndex].dbName ?? "") != (name ?? ""))
                                            {
                                                allFieldsTheSame = false;
                                                break;
                                            }
                                        }
                                        if (allFieldsTheSame)
                                        {
                                            foundMatch = true;
                                            matchingTableName = tableName;
                                            // The first match wins and is used as the copy target.
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                if (foundMatch)
                {
                    tableDef = matchingTableName;
                }
                else
                {
                    tableNameSuffix += 1;
                    if (outputToCALNEVIOStructure)
                    {
                        // CALNEVIO structure output uses the bare isolates table name with no
                        // number, so the suffix is not used for it.
                        tableDef = TheAnalysisTableNameBase;
                    }
                    else
                    {
                        // For example, suffix 2 and base X give 2 - X.
                        tableDef = string.Format("{0} - {1}", tableNameSuffix, TheAnalysisTableNameBase);
                    }

                    // The table is created through the output connection, with the row index
                    // column first.
                    CreateSQLiteTableDef(outputConnection, tableDef, sourceFields);
                }
            }

            // Skipping two slots drops slot 0 and the row index column, so the row index is not
            // copied and its values are left to the table definition.
            var sourceNoRowIndexFields = sourceFields.Skip(2).ToArray();
            string outputFields = string.Join(", ", sourceNoRowIndexFields.Select(f => string.Format("[{0}]", f.dbName)));

            // Attaches the output file to the caller's connection under the alias OutputDB; the
            // separate output connection has already been closed by the using block above.
            AttachDatabase(connection, TheOutputFilePath + TheOutputFileName, "OutputDB");
            // The same bracketed list serves as both the target columns and the SELECT list, so
            // each kept field must exist under the same name in the input table, e.g. INSERT INTO
            // [OutputDB].[2 - X] ([A], [B]) SELECT [A], [B] FROM [input].
            string command = string.Format("INSERT INTO [{0}].[{1}] ({2}) SELECT {2} FROM [{3}]", "OutputDB", tableDef, outputFields, inputTableName);
            // The copy runs as one statement in a transaction, so its rows are committed together;
            // an exception before Commit disposes the transaction uncommitted, which rolls it
            // back.
            using (var transaction = connection.BeginTransaction())
            {
                using (var cmd = new SQLiteCommand(command, connection))
                {
                    // The affected row count is not checked, so an empty input table still commits
                    // and returns true.
                    cmd.ExecuteNonQuery();
                }
                transaction.Commit();
                // Returns true after the commit; failures surface as exceptions rather than as
                // false.
                return true;
            }
        }
    }
}
