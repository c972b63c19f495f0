/*
 * Writes one analysis result table from the temporary SQLite file to the export format the user
 * picked. SaveRecordsetToFile first sets a read query on a single SQLiteCommand according to the
 * format. A second switch on the same format then hands the writer for that format one of three
 * inputs: that command's reader, the open connection itself, or the reader the caller passed in.
 * Most text and submission formats read the table in its stored row order, and the space-time
 * format reads grouped isolate counts per location and time. The SQLite formats skip the query and
 * work through the connection. The PDF route writes a spreadsheet to the temporary folder, stages
 * it in the report tool's folder, runs that tool's batch file and moves the produced report to the
 * requested path, while any exception is handed to the shared error handler and turned into a
 * false return.
 */
using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec.DataManipulation;
using static TorroTec.dBASE_Library;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modDatabaseTools
    {
        /// <summary>
        /// Returns true when the writer for DatabaseFormat finished without throwing, and false
        /// when an exception was caught or the report tool's batch file exited with a non-zero
        /// code. Each optional parameter is read only by the writer of one format or study type;
        /// for example, EnforceCodeLists reaches the text writer only through the first text group,
        /// and the submission branch passes false instead. Because TheAnalysisPart and the Access
        /// writer's arguments are passed on by reference, those writers can change the caller's
        /// variables.
        /// </summary>
        public static bool SaveRecordsetToFile(SQLiteConnection tempFileConnection, SQLiteDataReader outputReader, ref string InputRecordsetName, ref string TheOutputFilePath, ref string TheOutputFileName, ref string DatabaseFormat, bool outputToCALNEVIOStructure, ref DataField[] TheDatabaseFields, ref DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo, ref bool[] TheColumnHasData, ref int TheAnalysisPart, ref string TheOrganism, ref float ThePerctR, ref float ThePerctI, ref float ThePerctSDD, ref float ThePerctS, ref float ThePerctUnk, ref float ThePerctNonSusc, ref string[] TheProfileAbxHeadings, ref int TheNumIsolates, ref int TheGraphtTot, ref int TheRegressTot, ref float TheBETA0, ref float TheBETA1, ref float TheRegressionR, ref string TheSaTScanLocationVariable1, ref string TheSaTScanLocationVariable2, ref string TheSaTScanLocationVariable3, ref string TheSaTScanTimeVariable, ref bool IfAskExcelOpen, DateTime DalmeRix_Month = default, string earsNetCAESARDataSource = "", bool earsNetCAESAR_HashSpecimenNumber = false, DateTime whoCandidaReportingPeriodStartDate = default, DateTime whoCandidaReportingPeriodEndDate = default, int dhis2NumberOfSummaryColumns = 0, DateTime dhis2LowestDate = default, bool EnforceCodeLists = false)
        {
            try
            {
                // Filled only in the DalmeRix query branch, where it locates the standard fields
                // in TheDatabaseFields; it is later passed to the DalmeRix writer, so for other
                // formats that writer would receive it unfilled.
                CoreFieldPositions CoreFieldPositions = new CoreFieldPositions();

                // One command is shared by both switches: the first sets its CommandText and the
                // second executes it, so the query must be set before any branch calls
                // ExecuteReader.
                using (SQLiteCommand _tempFileCommand = new SQLiteCommand() { Connection = tempFileConnection })
                {
                    /* Set query based on study type.*/
                    if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                    {
                        // Scatterplot studies skip this switch entirely and leave CommandText
                        // unset; their output comes from the caller's outputReader in the
                        // spreadsheet/PDF branch.
                        switch (DatabaseFormat ?? "")
                        {
                            case var @case when @case == (DataFileFormats.DalmeRix ?? ""):
                                {
                                    // Reads the whole table with no ORDER BY, unlike the default
                                    // branch.
                                    _tempFileCommand.CommandText = string.Format("SELECT * FROM [{0}]", InputRecordsetName);
                                    // The second argument of FindStandardFields is passed as 1
                                    // here.
                                    CoreFieldPositions.FindStandardFields(TheDatabaseFields, 1);
                                    break;
                                }

                            case var case1 when case1 == (DataFileFormats.SaTScan ?? ""):
                                {
                                    // Builds a grouped query with one output row per distinct
                                    // combination of organism (profile studies only), up to three
                                    // location columns and the time column, carrying the isolate
                                    // count for that combination.
                                    string strCommand;

                                    strCommand = "SELECT ";
                                    // Profile studies add the organism as a leading column so
                                    // counts stay separate per organism; the GROUP BY list below
                                    // adds the same column, which keeps the selected columns and
                                    // the grouping in step.
                                    if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles)
                                    {
                                        strCommand += "[ORGANISM], ";
                                    }

                                    // Location columns are nested: the second is read only when
                                    // the first is set, and the third only when the second is set,
                                    // so a blank first variable drops all three.
                                    if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable1))
                                    {
                                        if (TheSaTScanLocationVariable1 == "PROFILE")
                                        {
                                            // For the PROFILE column, a value that trims to empty
                                            // is replaced by an empty string and any other value
                                            // is kept untrimmed, so blank and whitespace-only
                                            // profiles fall into one group. For example, "" and "
                                            // " both become '', while " AMP" stays " AMP".
                                            strCommand += string.Format("CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END AS [{0}]", TheSaTScanLocationVariable1);
                                        }
                                        else
                                        {
                                            // Other location columns are selected as they stand,
                                            // with no trimming.
                                            strCommand += string.Format("[{0}]", TheSaTScanLocationVariable1);
                                        }

                                        if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable2))
                                        {
                                            if (TheSaTScanLocationVariable2 == "PROFILE")
                                            {
                                                strCommand += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END AS [{0}]", TheSaTScanLocationVariable2);
                                            }
                                            else
                                            {
                                                strCommand += string.Format(", [{0}]", TheSaTScanLocationVariable2);
                                            }

                                            if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable3))
                                            {
                                                if (TheSaTScanLocationVariable3 == "PROFILE")
                                                {
                                                    strCommand += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END AS [{0}]", TheSaTScanLocationVariable3);
                                                }
                                                else
                                                {
                                                    strCommand += string.Format(", [{0}]", TheSaTScanLocationVariable3);
                                                }
                                            }
                                        }
                                    }

                                    // Appends the per-group count under the column name held in
                                    // IsoCountField, then the time column. Each location piece
                                    // above starts its own column list without a trailing comma,
                                    // so this text supplies the comma that follows the last
                                    // location column.
                                    strCommand += string.Format(", COUNT(1) AS [{0}], [{1}]", IsoCountField, TheSaTScanTimeVariable);
                                    strCommand += string.Format(" FROM [{0}]", InputRecordsetName);
                                    // The GROUP BY pieces below repeat the selected expressions in
                                    // the same order, each ending with a comma, so the time column
                                    // written last closes the list without a dangling comma.
                                    strCommand += " GROUP BY ";

                                    if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles)
                                    {
                                        strCommand += "[ORGANISM],";
                                    }

                                    if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable1))
                                    {
                                        if (TheSaTScanLocationVariable1 == "PROFILE")
                                        {
                                            // The same CASE expression as in the SELECT list must
                                            // be repeated here. Grouping on the raw column instead
                                            // would keep blank and whitespace-only profiles apart
                                            // while the SELECT shows them both as ''.
                                            strCommand += string.Format("CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END,", TheSaTScanLocationVariable1);
                                        }
                                        else
                                        {
                                            strCommand += string.Format("[{0}],", TheSaTScanLocationVariable1);
                                        }

                                        if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable2))
                                        {
                                            if (TheSaTScanLocationVariable2 == "PROFILE")
                                            {
                                                strCommand += string.Format("CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END,", TheSaTScanLocationVariable2);
                                            }
                                            else
                                            {
                                                strCommand += string.Format("[{0}],", TheSaTScanLocationVariable2);
                                            }

                                            if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable3))
                                            {
                                                if (TheSaTScanLocationVariable3 == "PROFILE")
                                                {
                                                    strCommand += string.Format("CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END,", TheSaTScanLocationVariable3);
                                                }
                                                else
                                                {
                                                    strCommand += string.Format("[{0}],", TheSaTScanLocationVariable3);
                                                }
                                            }
                                        }
                                    }

                                    // Example with location variables COUNTRY and PROFILE and time
                                    // variable SPEC_DATE: the text becomes SELECT [COUNTRY],
                                    // CASE…[PROFILE]…AS [PROFILE], COUNT(1) AS [count column],
                                    // [SPEC_DATE] FROM [table] GROUP BY
                                    // [COUNTRY],CASE…[PROFILE]…END,[SPEC_DATE].
                                    strCommand += string.Format("[{0}]", TheSaTScanTimeVariable);
                                    // Rows come out sorted by time first and then by each location
                                    // column in turn, so the text writer receives them in time
                                    // order.
                                    strCommand += string.Format(" ORDER BY [{0}] ASC", TheSaTScanTimeVariable);

                                    if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable1))
                                    {
                                        if (TheSaTScanLocationVariable1 == "PROFILE")
                                        {
                                            // Sorting uses the same CASE expression as the
                                            // grouping, so the merged blank profile sorts as one
                                            // value.
                                            strCommand += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END ASC", TheSaTScanLocationVariable1);
                                        }
                                        else
                                        {
                                            strCommand += string.Format(", [{0}] ASC", TheSaTScanLocationVariable1);
                                        }

                                        if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable2))
                                        {
                                            if (TheSaTScanLocationVariable2 == "PROFILE")
                                            {
                                                strCommand += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END ASC", TheSaTScanLocationVariable2);
                                            }
                                            else
                                            {
                                                strCommand += string.Format(", [{0}] ASC", TheSaTScanLocationVariable2);
                                            }

                                            if (!string.IsNullOrWhiteSpace(TheSaTScanLocationVariable3))
                                            {
                                                if (TheSaTScanLocationVariable3 == "PROFILE")
                                                {
                                                    strCommand += string.Format(", CASE TRIM([{0}]) WHEN '' THEN '' ELSE [{0}] END ASC", TheSaTScanLocationVariable3);
                                                }
                                                else
                                                {
                                                    strCommand += string.Format(", [{0}] ASC", TheSaTScanLocationVariable3);
                                                }
                                            }
                                        }
                                    }

                                    // Only this branch assigns the built text to the shared
                                    // command; the local string is not used again.
                                    _tempFileCommand.CommandText = strCommand;
                                    break;
                                }

                            // No query is needed for the SQLite formats, because their writer
                            // below takes the connection and the table name directly.
                            case var case2 when case2 == (DataFileFormats.SQLite ?? ""):

                            case var case3 when case3 == (DataFileFormats.CALNEVIO_SQLite ?? ""):
                                {
                                    break;
                                }

                            default:
                                {
                                    // Ordering by the row index column returns rows in the order
                                    // they were stored in the temporary table, so the export keeps
                                    // the analysis order.
                                    _tempFileCommand.CommandText = string.Format("SELECT * FROM [{0}] ORDER BY [{1}]", InputRecordsetName, DatabaseHelper.RowIndexColumnName);
                                    break;
                                }
                        }
                    }

                    /* Export data according to format.*/
                    switch (DatabaseFormat ?? "")
                    {
                        // Plain text, pipe-delimited, VECNA and space-time output all use the same
                        // text writer, which receives the format name and decides the layout.
                        case var @case when @case == (DataFileFormats.Text ?? ""):

                        case var case4 when case4 == (DataFileFormats.VECNA ?? ""):

                        case var case5 when case5 == (DataFileFormats.SaTScan ?? ""):

                        case var case6 when case6 == (DataFileFormats.Text_CALNEVIO ?? ""):

                        case var case7 when case7 == (DataFileFormats.Text_Pipe ?? ""):
                            {
                                // Runs whichever query the first switch set. For the space-time
                                // format that is the grouped count query, and for the others it is
                                // the ordered full-table read.
                                using (SQLiteDataReader _outputReader = _tempFileCommand.ExecuteReader())
                                {
                                    // The three location variables and the time variable are
                                    // passed along with the format, so the writer can match
                                    // columns to the grouped query.
                                    SaveRecordsetToTextFile(TheOutputFilePath, TheOutputFileName, TheDatabaseFields, TheDatabaseFieldsOtherInfo, TheColumnHasData, TheSaTScanLocationVariable1, TheSaTScanLocationVariable2, TheSaTScanLocationVariable3, TheSaTScanTimeVariable, DatabaseFormat, _outputReader, EnforceCodeLists);
                                }

                                break;
                            }

                        case var case8 when case8 == (DataFileFormats.EARSNetCAESAR ?? ""):

                        case var case9 when case9 == (DataFileFormats.DalmeRix ?? ""):

                        case var case10 when case10 == (DataFileFormats.GLASS_Fungi ?? ""):

                        case var case11 when case11 == (DataFileFormats.WHO_IndividualStudy ?? ""):

                        case var case12 when case12 == (DataFileFormats.PAHO_ReLAVRA ?? ""):
                            {
                                // The special submission writers run only when the table name
                                // begins with "IsolateListing". Any other table in these formats
                                // goes to the generic text writer below.
                                if (InputRecordsetName.StartsWith("IsolateListing"))
                                {
                                    switch (DatabaseFormat ?? "")
                                    {
                                        case var case13 when case13 == (DataFileFormats.EARSNetCAESAR ?? ""):

                                        case var case14 when case14 == (DataFileFormats.GLASS_Fungi ?? ""):

                                        case var case15 when case15 == (DataFileFormats.WHO_IndividualStudy ?? ""):

                                        case var case16 when case16 == (DataFileFormats.PAHO_ReLAVRA ?? ""):
                                            {
                                                // These four formats share one writer that reads the
                                                // ordered full-table query. The data-source label,
                                                // the specimen-number hashing flag and the reporting
                                                // period come from the optional parameters.
                                                using (SQLiteDataReader _outputReader = _tempFileCommand.ExecuteReader())
                                                {
                                                    modAnalysisRoutines.EARSNetRoutines.SaveRecordset(_outputReader, TheOutputFilePath + TheOutputFileName, DatabaseFormat, earsNetCAESARDataSource, earsNetCAESAR_HashSpecimenNumber, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate);
                                                }

                                                break;
                                            }

                                        case var case17 when case17 == (DataFileFormats.DalmeRix ?? ""):
                                            {
                                                // The DalmeRix writer does not use the query built
                                                // above. It receives the open connection, the
                                                // standard field positions found earlier and the
                                                // reporting month, and reads what it needs itself.
                                                CALNEVIO.DalmeRix.Library.CommonRoutines.SaveRecordset(tempFileConnection, CoreFieldPositions, TheOutputFilePath, TheOutputFileName, DalmeRix_Month);
                                                break;
                                            }
                                    }
                                }

                                else
                                {
                                    /*Normal flat writing*/
                                    using (SQLiteDataReader _outputReader = _tempFileCommand.ExecuteReader())
                                    {
                                        // EnforceCodeLists is passed as false here, so tables in
                                        // submission formats that are not isolate listings are
                                        // written without code-list enforcement whatever the
                                        // caller asked.
                                        SaveRecordsetToTextFile(TheOutputFilePath, TheOutputFileName, TheDatabaseFields, TheDatabaseFieldsOtherInfo, TheColumnHasData, TheSaTScanLocationVariable1, TheSaTScanLocationVariable2, TheSaTScanLocationVariable3, TheSaTScanTimeVariable, DatabaseFormat, _outputReader, false);
                                    }
                                }

                                break;
                            }

                        // PDF output is built from a spreadsheet: both formats go through the same
                        // spreadsheet writer, and PDF then adds the report tool step.
                        case var case18 when case18 == (DataFileFormats.Excel ?? ""):

                        case var case19 when case19 == (DataFileFormats.PDF ?? ""):
                            {
                                // For scatterplot studies the count stays 0, because no count
                                // query is run for them.
                                long lngRecordCount = 0L;
                                if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                                {
                                    // The row count comes from a separate COUNT query on the same
                                    // table and is passed to the spreadsheet writer.
                                    using (SQLiteCommand _recordCountCommand = new SQLiteCommand(string.Format("SELECT COUNT(1) FROM [{0}]", InputRecordsetName), tempFileConnection))
                                    {
                                        lngRecordCount = DatabaseHelper.NullSafeLong(_recordCountCommand.ExecuteScalar(), 0L);
                                    }
                                }

                                var blnUsePDF = false;
                                // By default the spreadsheet goes straight to the requested path
                                // and file name.
                                var strOutputFilePath = TheOutputFilePath;
                                var strOutputFileName = TheOutputFileName;
                                if ((DatabaseFormat ?? "") == (DataFileFormats.PDF ?? ""))
                                {
                                    blnUsePDF = true;
                                    // For PDF the spreadsheet is written instead to a new file in
                                    // the temporary folder, named with a fresh GUID and the .xlsx
                                    // extension, so parallel or repeated runs cannot collide.
                                    strOutputFilePath = Globals.TemporaryFilesPath;
                                    strOutputFileName = string.Format("{0}.xlsx", Guid.NewGuid().ToString());
                                }

                                // The export format is always the spreadsheet format here, even
                                // when the user chose PDF; blnUsePDF carries that choice to the
                                // writer instead.
                                string exportFormat = DataFileFormats.Excel;
                                // This branch reads from the caller's outputReader parameter
                                // rather than from the command set above.
                                modExcelRoutines.ExcelSaveRecordsetToFile(exportFormat, strOutputFilePath, strOutputFileName, outputReader, lngRecordCount, TheDatabaseFields, TheDatabaseFieldsOtherInfo, TheColumnHasData, ref TheAnalysisPart, TheOrganism, ThePerctR, ThePerctI, ThePerctSDD, ThePerctS, ThePerctUnk, ThePerctNonSusc, TheProfileAbxHeadings, TheNumIsolates, TheGraphtTot, TheRegressTot, TheBETA0, TheBETA1, TheRegressionR, IfAskExcelOpen, blnUsePDF);
                                if (blnUsePDF)
                                {
                                    // Used as a DateTime format string, so existing files are
                                    // renamed with the current date and time plus a .bak ending
                                    // rather than overwritten.
                                    string ptextDatetimeFileSuffix = "_yyyyMMdd_HHmmss.bak";
                                    // The report tool expects its input under this fixed file name
                                    // in its configured folder, so any earlier file with that name
                                    // is renamed first, because File.Move fails when the target
                                    // exists.
                                    string fileFullPath = $@"{CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path}microbiology_data.xlsx";
                                    if (File.Exists(fileFullPath))
                                    {
                                        File.Move(fileFullPath, fileFullPath + DateTime.Now.ToString(ptextDatetimeFileSuffix));
                                    }

                                    // Moves the spreadsheet just written in the temporary folder
                                    // into the report tool's folder.
                                    File.Move(strOutputFilePath + strOutputFileName, fileFullPath);
                                    string fileFullPath2 = $@"{CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path}dictionary_for_microbiology_data.xlsx";
                                    // The data dictionary spreadsheet is copied from the
                                    // application folder each time, so the tool always reads the
                                    // copy shipped with the application.
                                    string sourceFile = $@"{Globals.s_applicationCodePath}dictionary_for_microbiology_data.xlsx";
                                    if (File.Exists(fileFullPath2))
                                    {
                                        File.Move(fileFullPath2, fileFullPath2 + DateTime.Now.ToString(ptextDatetimeFileSuffix));
                                    }

                                    // The copy relies on the target being free, which the rename
                                    // just above ensures.
                                    File.Copy(sourceFile, fileFullPath2);
                                    // Any earlier report is renamed away before the tool runs.
                                    // That way, an existing report file afterwards can only be one
                                    // the tool has just produced.
                                    string fileFullPath3 = $@"{CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path}AMR_surveillance_report.pdf";
                                    if (File.Exists(fileFullPath3))
                                    {
                                        File.Move(fileFullPath3, fileFullPath3 + DateTime.Now.ToString(ptextDatetimeFileSuffix));
                                    }

                                    // The batch file name comes from AMASS.AMASS_BatchFileName and
                                    // is looked up in the same configured folder.
                                    string filename = $@"{CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path}{AMASS.AMASS_BatchFileName}";
                                    System.Diagnostics.Process process = new System.Diagnostics.Process();
                                    try
                                    {
                                        // The batch file runs with no window and no shell, with
                                        // the working directory set to the tool's folder, so it
                                        // finds the staged files through relative paths.
                                        process.StartInfo = new System.Diagnostics.ProcessStartInfo(filename)
                                        {
                                            UseShellExecute = false,
                                            CreateNoWindow = true,
                                            WorkingDirectory = CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path
                                        };
                                        process.Start();
                                        // Blocks until the batch file ends, with no time limit, so
                                        // the report is either complete or absent when checked
                                        // below.
                                        process.WaitForExit();
                                        if (process.ExitCode != 0)
                                        {
                                            // A non-zero exit code returns false through the
                                            // finally block, which disposes the process; the
                                            // staged input files stay in the tool's folder.
                                            return false;
                                        }

                                        // When the tool exits with 0 but produces no report,
                                        // nothing is moved and the method still returns true.
                                        if (File.Exists(fileFullPath3))
                                        {
                                            // Any file at the requested output path is deleted
                                            // first, because File.Move does not overwrite.
                                            if (File.Exists(TheOutputFilePath + TheOutputFileName))
                                            {
                                                File.Delete(TheOutputFilePath + TheOutputFileName);
                                            }

                                            File.Move(fileFullPath3, TheOutputFilePath + TheOutputFileName);
                                            // The staged spreadsheet and dictionary are deleted
                                            // only after a successful report move. Timestamped
                                            // backups of earlier runs are kept.
                                            File.Delete(fileFullPath);
                                            File.Delete(fileFullPath2);
                                        }
                                    }
                                    finally
                                    {
                                        if (process != null)
                                        {
                                            ((IDisposable)process).Dispose();
                                        }
                                    }
                                }

                                break;
                            }

                        case var case20 when case20 == (DataFileFormats.Access ?? ""):
                            {
                                using (SQLiteDataReader _outputReader = _tempFileCommand.ExecuteReader())
                                {
                                    // The Access writer reads the ordered full-table query and
                                    // receives the output path, the field arrays and the analysis
                                    // part by reference.
                                    AccessSaveRecordsetToFile(ref TheOutputFilePath, ref TheOutputFileName, _outputReader, ref TheDatabaseFields, ref TheDatabaseFieldsOtherInfo, ref TheColumnHasData, ref TheAnalysisPart);
                                }

                                break;
                            }

                        case var case21 when case21 == (DataFileFormats.SQLite ?? ""):

                        case var case22 when case22 == (DataFileFormats.CALNEVIO_SQLite ?? ""):
                            {
                                // Both SQLite formats copy the table through the connection by
                                // name; outputToCALNEVIOStructure tells the writer which structure
                                // the output should take.
                                SQLiteSaveRecordsetToFile(tempFileConnection, InputRecordsetName, TheOutputFilePath, TheOutputFileName, outputToCALNEVIOStructure, TheDatabaseFields, TheDatabaseFieldsOtherInfo, TheColumnHasData, TheAnalysisPart);
                                break;
                            }

                        case var case23 when case23 == (DataFileFormats.dBASE ?? ""):

                        case var case24 when case24 == (DataFileFormats.dBASEIII ?? ""):
                            {
                                // An empty result writes nothing, so no dBASE file is created for
                                // a table with no rows.
                                using (SQLiteDataReader _outputReader = _tempFileCommand.ExecuteReader())
                                {
                                    if (_outputReader.HasRows)
                                    {
                                        /* Choose which fields to export*/
                                        DataField[] arrfields = new DataField[System.Linq.Enumerable.Count(TheDatabaseFields) + 1];
                                        // n counts the fields chosen so far and doubles as the
                                        // next slot. The field arrays are used from index 1, so
                                        // slot 0 of arrfields is never filled.
                                        int n = 0;
                                        // Scans indices 1 to Count−1 of TheDatabaseFields, with
                                        // TheDatabaseFieldsOtherInfo and TheColumnHasData indexed
                                        // in parallel, so all three must be at least as long as
                                        // TheDatabaseFields.
                                        for (var i = 1; i <= TheDatabaseFields.Count() - 1; i += 1)
                                        {
                                            bool blnInclude = false;
                                            // Nosocomial listings export every field whatever its
                                            // export status.
                                            if (Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing) // For Nosocomial report all fields needed as includes various options
                                            {
                                                blnInclude = true;
                                            }
                                            else
                                            {
                                                switch ((TheDatabaseFieldsOtherInfo[i].ColumnExportStatus ?? ""))
                                                {
                                                    // Fields marked NO_EXPORT are left out, those marked
                                                    // EXPORT are always kept, and unknown or null
                                                    // statuses are kept by the default case.
                                                    case "NO_EXPORT":
                                                        {
                                                            blnInclude = false;
                                                            break;
                                                        }

                                                    case "EXPORT":
                                                        {
                                                            blnInclude = true;
                                                            break;
                                                        }

                                                    case "EXPORTABLE":
                                                        {
                                                            // An EXPORTABLE field is kept only when its column
                                                            // holds data in this result.
                                                            blnInclude = TheColumnHasData[i];
                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            blnInclude = true;
                                                            break;
                                                        }
                                                }
                                            }

                                            if (blnInclude)
                                            {
                                                n += 1;
                                                arrfields[n] = TheDatabaseFields[i];
                                            }
                                        }

                                        // Trims the array to the chosen fields. For example, if
                                        // TheDatabaseFields has 5 entries and 3 of indices 1 to 4
                                        // are chosen, n is 3 and arrfields ends with length 4,
                                        // with slot 0 still empty.
                                        Array.Resize(ref arrfields, n + 1);
                                        var fields = ManipulationLibrary.ConvertDataFieldRepresentation(arrfields);
                                        // The dBASE file is written in the default OEM code page
                                        // for the laboratory's country code, and the using block
                                        // ensures the writer is disposed after the rows are
                                        // appended.
                                        using (Writer dbfWriter = new Writer(TheOutputFilePath + TheOutputFileName, fields, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                        {
                                            // Rows are appended straight from the reader, so the
                                            // reader's columns are expected to line up with the
                                            // chosen fields.
                                            dbfWriter.AppendRecordsFromReader(_outputReader);
                                        }
                                    }
                                }

                                break;
                            }

                        case var case25 when case25 == (DataFileFormats.DHIS2 ?? ""):
                            {
                                // The DHIS2 exports read the temporary table through the
                                // connection and do not use the query built above. Study types not
                                // listed here write nothing, and the method still returns true.
                                switch (Globals.Analysis.Study)
                                {
                                    case AnalysisStudyTypes.IsolateListing:
                                    case AnalysisStudyTypes.IsolateListingSummary:
                                        {
                                            // The summary export runs for a listing summary study
                                            // or for part 2 of an isolate listing; part 1 of an
                                            // isolate listing takes the row-level export in the
                                            // else branch.
                                            if ((Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary || TheAnalysisPart == 2))
                                            {
                                                string outputFileName;
                                                if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary)
                                                {
                                                    // Each of the two cases writes to its own output
                                                    // file name taken from the DHIS2 options.
                                                    outputFileName = Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName1;
                                                }
                                                else
                                                {
                                                    outputFileName = Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName2;
                                                }

                                                // The three row variable indexes are turned into
                                                // field names through the lab data fields. The last
                                                // argument is true when the summary is not counted
                                                // by isolate.
                                                TorroTec.DHIS2.Library.IsolateSummaryExport(tempFileConnection, InputRecordsetName, Globals.s_analysisExportFiles.DHIS2_Options, Globals.s_allOrganismsTable, Globals.s_specimens, outputFileName, Globals.Laboratory.CountryCode, Globals.Laboratory.LaboratoryCode, Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable1].dbName, Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable2].dbName, Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable3].dbName, Globals.Analysis.ListingSummaryColumnTimeInterval, dhis2NumberOfSummaryColumns, dhis2LowestDate, !Globals.s_analysisOptions.LineListSummaryByIsolate);
                                            }
                                            else
                                            {
                                                TorroTec.DHIS2.Library.IsolateListingExport(tempFileConnection, InputRecordsetName, Globals.s_analysisExportFiles.DHIS2_Options, Globals.s_labDataFields);
                                            }

                                            break;
                                        }

                                    case AnalysisStudyTypes.SusceptibilitySummary:
                                        {
                                            // This export needs both the second and third row
                                            // variables set, one of them being the specimen date
                                            // field, and RIS counts turned on. Any other setup
                                            // throws, which the catch below reports before
                                            // returning false.
                                            if (Globals.Analysis.RisSummaryRowVariable2 != 0 && Globals.Analysis.RisSummaryRowVariable3 != 0 && ((Globals.s_labDataFields[Globals.Analysis.RisSummaryRowVariable2].dbName ?? "") == (CommonFields.Specimen.SpecimenDate ?? "") || (Globals.s_labDataFields[Globals.Analysis.RisSummaryRowVariable3].dbName ?? "") == (CommonFields.Specimen.SpecimenDate ?? "")) && Globals.s_analysisOptions.RISCounts)
                                            {
                                                // Only the first column variable of the summary is
                                                // passed, together with each row field and its time
                                                // interval.
                                                TorroTec.DHIS2.Library.PercentSusceptibilitySummaryExport(tempFileConnection, InputRecordsetName, Globals.s_analysisExportFiles.DHIS2_Options, Globals.s_allOrganismsTable, Globals.s_specimens, Globals.Laboratory.CountryCode, Globals.Laboratory.LaboratoryCode, Globals.Analysis.RisSummaryColumnVariables.First(), Globals.s_labDrugs, Globals.s_labDataFields[Globals.Analysis.RisSummaryRowVariable2].dbName, Globals.Analysis.RisSummaryRowTimeInterval2, Globals.s_labDataFields[Globals.Analysis.RisSummaryRowVariable3].dbName, Globals.Analysis.RisSummaryRowTimeInterval3);
                                            }
                                            else
                                            {
                                                throw new ArgumentException("Invalid arguments.");
                                            }

                                            break;
                                        }

                                    case AnalysisStudyTypes.IsolateAlerts:
                                        {
                                            // Only the first part of an alert analysis with the
                                            // alert listing option on can be exported this way;
                                            // other parts throw, and the catch turns that into a
                                            // false return.
                                            if (Globals.Analysis.IsolateAlertListing & TheAnalysisPart == 1)
                                            {
                                                TorroTec.DHIS2.Library.IsolateAlertListingExport(tempFileConnection, InputRecordsetName, Globals.s_analysisExportFiles.DHIS2_Options, TheDatabaseFields);
                                            }
                                            else
                                            {
                                                throw new ArgumentException("Invalid arguments.");
                                            }

                                            break;
                                        }
                                }

                                break;
                            }

                        default:
                            {
                                // Formats not handled above throw, with the message built from the
                                // unimplemented-format resource text and the format name, and the
                                // catch turns that into a false return.
                                throw new NotImplementedException(string.Format("{0} {1}", TorroTec.TorroTec_Resources.Resources.UnimplementedExportFormat, DatabaseFormat));
                            }
                    }

                    // Reached after every branch that finished, including those that wrote
                    // nothing, so true means no exception was raised, not that a file was
                    // produced.
                    return true;
                }
            }
            catch (Exception ex)
            {
                // The retry flag is passed by reference but its value is not read afterwards, so
                // the operation is never retried here.
                bool argblnRetry = false;
                // The error is reported under this method's name and ModuleName; execution then
                // falls through to the false return.
                modMiscellaneous.SystemErrorHandler(ex, "SaveRecordsetToFile", ModuleName, false, ref argblnRetry, false);
            }

            return false;
        }
    } // End of module
}
