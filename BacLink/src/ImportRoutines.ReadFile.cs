/*
 * Reads one import file in the configured format (fixed or delimited text, dBASE, an OLE DB
 * database or a spreadsheet) and passes each record to ProcessGeneric, which writes isolates into
 * the session's SQLite temporary database through one prepared insert. Setup sets a reader label
 * and grouping flags from the format, and may first convert the input, which changes the caller's
 * path or table name. Every reading branch shares one connection and one transaction. CommitBatch
 * commits and reopens that transaction at each batch boundary of the imported-isolate count. The
 * local Process function hands the isolate state through refs, and the isolate still open at the
 * end is flushed before the final commit.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ExcelDataReader;
using Microsoft.VisualBasic;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// ImportReadFile of the VB module modImportRoutines (modImportRoutines.ReadFile.Copy.vb), which only the
    /// VB twin held: reads the input file and hands every record to ProcessGeneric.
    /// </summary>
    static partial class ImportRoutines
    {
        /// <summary>
        /// Reads one input file in the configured format and inserts isolate records into the
        /// session's SQLite temporary database, committing in batches. For DalmeRix_CSV the
        /// caller's path and file name are changed to the converted temporary file, and for NARMS
        /// the table name is changed to the fixed export table. Excel sheets are read with
        /// ExcelDataReader (the VB read them through OLE DB or Excel automation, neither of which
        /// is available here).
        /// </summary>
        private static void ImportReadFile(ref string TheInputFilePath, ref string TheInputFileName, ref string TheInputTableName,
                                           ref DateTime TheInputStartDate, ref DateTime TheInputEndDate)
        {
            // Locals from here to importArray are the state that ProcessGeneric carries from row
            // to row through refs. An isolate that spans several rows builds up here until the
            // next isolate starts.
            bool cancelConversion = false;
            bool asb = false;
            bool checkQuotes = false;
            bool newPatient = false;
            bool newSpecimen = false;
            bool firstIsolate;
            // The test method and guideline taken from the current isolate. Both are handed by ref
            // to every ProcessGeneric and CheckProcessIsolate call.
            int recordTestMethod = 0;
            string recordTestGuideline = string.Empty;
            int previousLevelInHierarchy = 0;
            int localDrugCount = 0;
            // Column indexes found by the field scan in the database branch. They stay 0 when the
            // field is not mapped or the format does not use them.
            int narmsGenusField = 0;
            int narmsSpeciesField = 0;
            int narmsExcludeField = 0;
            bool testDelimited = false;
            string inputLine = string.Empty;
            string fileExtension = string.Empty;
            // The last whole percent sent to ConversionProgressUpdate. ReportProgress compares
            // against it, so an unchanged percent raises no event.
            int percentComplete = 0;
            // This one-slot placeholder is replaced once a header or a field list is known.
            // Without a header in the generic text branch it stays at one slot.
            var importNormalFields = new Type_ImportNormalFields[1];
            string[] importArray;
            string[] arImportArray = Array.Empty<string>();
            // The size of the original file is the denominator for byte-based progress. The
            // database and Excel readers replace it with a row count.
            long sourceFileSize = new FileInfo(TheInputFilePath + TheInputFileName).Length;
            long sourceFileRead = 0;
            string testFileOriginal = string.Empty;
            string queryString = null;
            string rowCountSql = null;
            // A null format becomes empty, so it matches none of the format constants and falls
            // through to the generic text reader.
            string format = Globals.BaclinkConfig.ImportFile.FileFormat ?? string.Empty;

            // Only this country and laboratory start a new isolate when an antibiotic repeats.
            Globals.BaclinkConfig.IfRepeatAntibioticThenNewIsolate = Globals.BaclinkConfig.CountryCode == "USA" && Globals.BaclinkConfig.LaboratoryCode == "PRIRARIA";

            // The reading loops below test this flag, and so does the branch that opens the
            // two-variant format. It is cleared here so that a cancellation left over from an
            // earlier run does not stop this one. UserCancelConversion is not reset here.
            Globals.SystemCancelConversion = false;

            // The reader of each format, and whether its isolates may span several rows
            if (format == BacLinkInputFileFormats.TextFixedColumns)
                fileExtension = "FIXED";
            else if (format == BacLinkInputFileFormats.dBASE)
                fileExtension = "DBASE";
            else if (format == BacLinkInputFileFormats.Access)
                fileExtension = string.Empty;
            else if (BacLinkInputFileFormats.ExcelFormats.Contains(format))
                fileExtension = "EXCEL";
            else if (format == BacLinkInputFileFormats.NARMS)
                fileExtension = "ACCESS2000";
            else if (format == BacLinkInputFileFormats.MIKRA_Croatia)
                fileExtension = "ACCESS97,TEXT";
            else if (format == BacLinkInputFileFormats.MicroscanInterface || format == BacLinkInputFileFormats.SensititreInterface || format == BacLinkInputFileFormats.Osiris)
            {
                // Setting testDelimited for these interface formats also forces row grouping
                // further down, whatever SingleRows says.
                testDelimited = true;
                fileExtension = "DELIMITED";
            }
            else if (format == BacLinkInputFileFormats.SensititreExport || format == BacLinkInputFileFormats.HISP_India_DHIS2
                || format == BacLinkInputFileFormats.LabBook || format == BacLinkInputFileFormats.BLIS)
                fileExtension = "DELIMITED";
            else if (format == BacLinkInputFileFormats.DalmeRix_CSV)
            {
                // checkQuotes is passed on to ProcessGeneric for each delimited line of this
                // format.
                checkQuotes = true;
                fileExtension = "DELIMITED";
                // The DalmeRix export is converted first; from here on the converted file is read
                // as generic text.
                string tempFile = Guid.NewGuid().ToString();
                // The temporary name is registered before the parser writes to it, so the
                // converted file is listed with the session's temporary files.
                FileHelper.AddTempFile(tempFile, Globals.TempFiles, Globals.TemporaryFilesPath, null, false);
                // An external parser writes the converted file into the temporary folder under the
                // Guid name.
                TorroTec.DalmeRix_To_CALNEVIO.DalmeRixToCALNEVIOParser.ParseFile($"{TheInputFilePath}{TheInputFileName}", $"{Globals.TemporaryFilesPath}{tempFile}");
                // Both ref parameters are changed, so the caller also sees the converted file. The
                // generic text branch below opens this path.
                TheInputFilePath = Globals.TemporaryFilesPath;
                TheInputFileName = tempFile;
            }
            else if (format == BacLinkInputFileFormats.TextDelimited || format == BacLinkInputFileFormats.MICLIS || format == BacLinkInputFileFormats.SIRscan
                || format == "MICROSCAN (KENTAI)" || format == "MICROSCAN (MAE)" || format == BacLinkInputFileFormats.MicroscanLabPro
                || format == BacLinkInputFileFormats.BD_Epicenter || format == "MIC 2000" || format == BacLinkInputFileFormats.Vitek_Compact_Vitek2
                || format == BacLinkInputFileFormats.Vitek_Observa || format == BacLinkInputFileFormats.Copernico || format == BacLinkInputFileFormats.MEDITECH
                || format == BacLinkInputFileFormats.Sunquest || format == BacLinkInputFileFormats.Cerner_Millennium || format == BacLinkInputFileFormats.SENAITE
                || format == BacLinkInputFileFormats.PrilaLia_Text)
            {
                checkQuotes = true;
                fileExtension = "DELIMITED";
            }

            // Isolates may span several rows unless single-row records are configured; the
            // delimited interface formats always group rows.
            if (!testDelimited && !Globals.BaclinkConfig.ImportFile.SingleRows)
            {
                // asb ends up true in every case except ungrouped rows without testDelimited. Only
                // when asb is true is the final open isolate flushed through CheckProcessIsolate.
                asb = true;
                // Both split buffers hold MaximumSplitFieldCount + 1 empty strings, so fields can
                // be addressed from 1. The header readers later resize importArray to
                // BacLinkFields.Length.
                arImportArray = Enumerable.Repeat(string.Empty, CommonFields.MaximumSplitFieldCount + 1).ToArray();
            }
            importArray = Enumerable.Repeat(string.Empty, CommonFields.MaximumSplitFieldCount + 1).ToArray();

            // Only one result slot: the antibiotic results go to the temporary output table.
            s_exportAntibioticResults = new Type_AntibioticResults[1];

            // firstIsolate starts true and is handed by ref to ProcessGeneric, which can change
            // it. Its final value reaches CheckProcessIsolate.
            firstIsolate = true;
            if (testDelimited)
                asb = true;

            if (format == BacLinkInputFileFormats.Vitek_Observa)
            {
                // A line-ending-normalised copy ("CR_" + name) in the program folder is read,
                // and deleted at the end.
                testFileOriginal = "CR_" + TheInputFileName;
                // The helper writes the copy into ApplicationPath, not the input folder. The Vitek
                // branch reads it from there, and it is deleted after the connection closes.
                modDatabaseRoutinesADO.ConvertFile_CarriageReturns(TheInputFilePath, TheInputFileName, Globals.ApplicationPath, testFileOriginal);
            }
            else if (format == BacLinkInputFileFormats.MIKRA_Croatia)
            {
                string subFormat = string.Empty;
                // Besides the sub-format, the helper fills the count and data queries and can
                // change the date range through the refs. If it returns false,
                // SystemCancelConversion is set and the database read is skipped.
                if (!OpenCroatiaMikraFile(TheInputFilePath, TheInputFileName, ref TheInputStartDate, ref TheInputEndDate, ref subFormat, ref rowCountSql, ref queryString))
                    Globals.SystemCancelConversion = true;

                // The database variant is read like an Access file, the text variant as text
                // delimited by a pipe.
                if (subFormat == "CROATIA-MIKRA-MDB")
                {
                    // The global FileFormat is overwritten, so later reads of the configuration
                    // see the sub-format and not the format that was chosen.
                    Globals.BaclinkConfig.ImportFile.FileFormat = "CROATIA-MIKRA-MDB";
                    fileExtension = "ACCESS97";
                }
                else if (subFormat == "CROATIA-MIKRA-TXT")
                {
                    Globals.BaclinkConfig.ImportFile.FileFormat = "CROATIA-MIKRA-TXT";
                    fileExtension = "DELIMITED";
                    // The global field delimiter is also overwritten with a pipe, and the generic
                    // text reader takes it from there.
                    Globals.BaclinkConfig.ImportFile.FieldDelimiter = "|";
                }
                // Reloading format routes the rest of the method. The database variant goes to the
                // OLE DB branch. The text variant matches no specific branch and falls through to
                // the generic text reader.
                format = Globals.BaclinkConfig.ImportFile.FileFormat;
            }

            // The in-progress message is raised before the temporary database is opened.
            ConversionMessage?.Invoke(TorroTec_Resources.Resources.ConversionInProgress);

            // Slot 0 of BacLinkFields is unused. The column list and the parameter list are built
            // from one list, so their positions pair up.
            List<string> bacLinkFieldNames = Globals.BacLinkFields.Skip(1).Where(f => f.ImportField.IncludeInExport).Select(f => f.ExportField.dbName).ToList();
            // After the mapped fields come 105 fixed result columns, ABX1 to ABX105. With 10
            // included fields the insert has 115 columns and 115 parameters.
            for (int i = 1; i <= 105; i++)
                bacLinkFieldNames.Add($"ABX{i}");
            // Each column and its parameter come from the same list entry, so they stay in the
            // same order. Every row is written with this single command text.
            string insertStatement = $"INSERT INTO [ExportFile] ({string.Join(", ", bacLinkFieldNames.Select(f => $"[{f}]"))}) VALUES ({string.Join(", ", bacLinkFieldNames.Select(f => f.ToParameterName()))})";

            // One connection and one prepared insert serve every row; the transaction is
            // committed and reopened every MaximumInsertTransactionRows isolates.
            using (var cn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.BacLinkSqlSessionTempFile, false)))
            {
                // The isolate count at the last commit. It stops the same count from committing
                // twice.
                long finalTransactionIsolate = 0;
                cn.Open();
                SQLiteTransaction sqlTrans = cn.BeginTransaction();

                // This is called after every row, but the isolate count only grows when an isolate
                // is finished. With a batch size of 500 the first commit comes when the count
                // reaches 500. Later rows that still see 500 are held back by
                // finalTransactionIsolate. At count 0 nothing is committed, because 0 is not below
                // 0.
                void CommitBatch()
                {
                    if (s_importedIsolateCount % SQLite_Database.MaximumInsertTransactionRows == 0 && finalTransactionIsolate < s_importedIsolateCount)
                    {
                        finalTransactionIsolate = s_importedIsolateCount;
                        // The insert command keeps the connection but not the transaction object.
                        // A new transaction is started at once, so later inserts still go into a
                        // batch.
                        sqlTrans.Commit();
                        sqlTrans.Dispose();
                        sqlTrans = cn.BeginTransaction();
                    }
                }

                // The percent passed in is worked out by each branch against sourceFileSize, whose
                // unit is bytes, records or rows depending on the reader.
                void ReportProgress(int percentSoFar)
                {
                    // Raised only when the whole percent changes.
                    if (percentSoFar != percentComplete)
                    {
                        percentComplete = percentSoFar;
                        ConversionProgressUpdate?.Invoke(percentComplete);
                    }
                }

                using (var cmd = new SQLiteCommand(insertStatement, cn))
                {
                    // This local function captures the shared locals and passes them to
                    // ProcessGeneric by ref, so every reader adds to the same isolate state. A
                    // database row comes in as the reader, a dBASE or spreadsheet row as values,
                    // and a text row as line. The row number is -1 for database rows.
                    void Process(string line, OleDbDataReader reader, List<object> values, long rowNumber)
                    {
                        ProcessGeneric(ref cancelConversion, line, checkQuotes, ref newPatient, ref newSpecimen, ref firstIsolate, ref previousLevelInHierarchy, ref localDrugCount,
                            ref importArray, ref arImportArray, ref recordTestMethod, ref recordTestGuideline, reader, values, testDelimited, narmsExcludeField, narmsGenusField,
                            narmsSpeciesField, fileExtension, cmd, rowNumber);
                    }

                    // Set as soon as one row is handed to Process. Without any row, the final
                    // isolate flush is skipped.
                    bool importAnyRecords = false;

                    if (format == BacLinkInputFileFormats.dBASE || format == BacLinkInputFileFormats.Access || format == BacLinkInputFileFormats.NARMS || format == "CROATIA-MIKRA-MDB")
                    {
                        // This stays empty for dBASE, which opens the file directly and not
                        // through OLE DB.
                        string inputConnString = string.Empty;
                        if (format != BacLinkInputFileFormats.dBASE)
                        {
                            inputConnString = DatabaseHelper.GetConnectionString(TheInputFilePath + TheInputFileName, false);
                            if (format == BacLinkInputFileFormats.NARMS)
                            {
                                // NARMS always reads its fixed export table, ordered by the
                                // record keys, so the rows of one isolate arrive together.
                                TheInputTableName = "_CalnevioExport";
                                // Ordering by these six keys keeps the rows of one isolate next to
                                // each other, which the grouping in ProcessGeneric needs.
                                queryString = $"SELECT * FROM [{TheInputTableName}] ORDER BY System, Study, Year, Lab_section, Sample_number, Isolate_number";
                                rowCountSql = $"SELECT COUNT(1) FROM [{TheInputTableName}]";
                                // Slot 0 of BacLinkFields is skipped. The match is on the
                                // upper-cased local field name, and the scan stops as soon as all
                                // three indexes are found.
                                for (int j = 1; j < Globals.BacLinkFields.Length; j++)
                                {
                                    switch (Strings.UCase(Globals.BacLinkFields[j].ImportField.LocalFieldName))
                                    {
                                        case "GENUS": narmsGenusField = j; break;
                                        case "SPECIES": narmsSpeciesField = j; break;
                                        case "EXCLUDE": narmsExcludeField = j; break;
                                    }
                                    if (narmsGenusField != 0 && narmsSpeciesField != 0 && narmsExcludeField != 0)
                                        break;
                                }
                            }
                        }

                        // NARMS and the database variant of MIKRA keep the queries they have.
                        if (format != BacLinkInputFileFormats.NARMS && format != "CROATIA-MIKRA-MDB")
                        {
                            // For other database formats the user's table name goes through
                            // EscapeSqlIdentifier before it is placed in brackets.
                            rowCountSql = $"SELECT COUNT(1) FROM [{EscapeSqlIdentifier(TheInputTableName)}]";
                            queryString = $"SELECT * FROM [{EscapeSqlIdentifier(TheInputTableName)}]";
                        }

                        // After a failed open of the two-variant format neither reader runs.
                        if (!Globals.SystemCancelConversion)
                        {
                            if (format == BacLinkInputFileFormats.dBASE)
                            {
                                // Text in the dBASE file is decoded with the country's OEM code page.
                                using (var dt = new dBASE_Library.Reader($"{TheInputFilePath}{TheInputFileName}", MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode), null, false, false, null))
                                {
                                    // Reader field 0 is not imported; slot i holds reader field i.
                                    importNormalFields = new Type_ImportNormalFields[dt.Fields.Length];
                                    // Slot 0 and reader field 0 are both left out. So a file with
                                    // fields 0 to 5 gives slots 1 to 5, the same as the values
                                    // added in the loop.
                                    for (int fieldIndex = 1; fieldIndex < dt.Fields.Length; fieldIndex++)
                                        importNormalFields[fieldIndex].LocalFieldName = dt.Fields[fieldIndex].dbName;
                                    MatchDataFieldNamesWithHeader(importNormalFields);
                                    bool initPatient = true, initSpecimen = true;
                                    // The isolate state is reset once, before the first record.
                                    ImportInitIsolate(ref initPatient, ref initSpecimen);

                                    // Progress counts records here.
                                    sourceFileSize = dt.GetRecordCount();
                                    var lineData = new List<object>();
                                    // Each pass fetches the next record until the reader returns
                                    // null. The record's values are copied in field order into
                                    // lineData, which is reused.
                                    var rec = dt.GetNextRecord(true, null, false);
                                    while (rec != null)
                                    {
                                        lineData.Clear();
                                        for (int fieldIndex = 1; fieldIndex < dt.Fields.Length; fieldIndex++)
                                            lineData.Add(rec[dt.Fields[fieldIndex].dbName]);
                                        importAnyRecords = true;
                                        // inputLine is still empty here, because dBASE values
                                        // arrive only through lineData.
                                        Process(inputLine, null, lineData, -1);
                                        sourceFileRead++;
                                        // Progress by record: 25 of 200 records read gives 12
                                        // percent.
                                        ReportProgress((int)(sourceFileRead * 100 / sourceFileSize));
                                        if (Globals.SystemCancelConversion || Globals.UserCancelConversion)
                                            break;
                                        // On cancellation the loop breaks before this commit. What
                                        // has been inserted is still committed by the final Commit
                                        // after the reading branches.
                                        CommitBatch();
                                        rec = dt.GetNextRecord(true, null, false);
                                    }
                                }
                            }
                            else
                            {
                                using (var db = new OleDbConnection(inputConnString))
                                {
                                    db.Open();
                                    using (var cmdCount = new OleDbCommand(rowCountSql, db))
                                        sourceFileSize = DatabaseHelper.NullSafeInt(cmdCount.ExecuteScalar(), -1);
                                    using (var cmdData = new OleDbCommand(queryString, db))
                                    using (OleDbDataReader dt = cmdData.ExecuteReader())
                                    {
                                        // One slot more than the column count, so that column j
                                        // sits at slot j + 1 and slot 0 stays unused.
                                        importNormalFields = new Type_ImportNormalFields[dt.FieldCount + 1];
                                        for (int j = 0; j < dt.FieldCount; j++)
                                            importNormalFields[j + 1].LocalFieldName = dt.GetName(j);
                                        MatchDataFieldNamesWithHeader(importNormalFields);
                                        bool initPatient = true, initSpecimen = true;
                                        ImportInitIsolate(ref initPatient, ref initSpecimen);
                                        while (dt.Read())
                                        {
                                            importAnyRecords = true;
                                            // The live OleDbDataReader is passed to Process, which
                                            // reads the current row's columns itself.
                                            Process(inputLine, dt, null, -1);
                                            sourceFileRead++;
                                            ReportProgress((int)(sourceFileRead * 100 / sourceFileSize));
                                            if (Globals.SystemCancelConversion || Globals.UserCancelConversion)
                                                break;
                                            CommitBatch();
                                        }
                                    }
                                }
                            }
                            // importArray is resized to one slot per BacLinkFields entry once the
                            // database read is over.
                            importArray = new string[Globals.BacLinkFields.Length];
                        }
                    }
                    else if (format == BacLinkInputFileFormats.Vitek_Observa || format == BacLinkInputFileFormats.Vitek_Compact_Vitek2)
                    {
                        // Vitek Observa reads the converted copy, Vitek Compact the original file.
                        string importFile = format == BacLinkInputFileFormats.Vitek_Observa ? $"{Globals.ApplicationPath}{testFileOriginal}" : $"{TheInputFilePath}{TheInputFileName}";
                        // The text is decoded with the configured code page. The copy in
                        // ApplicationPath is opened for the normalised format, and the input file
                        // itself otherwise.
                        using (var sr = new StreamReader(importFile, Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage)))
                        {
                            string testData = string.Empty;
                            // For the normalised format, leading blank lines are skipped and their
                            // bytes counted. For the other format the first line is taken as the
                            // heading, even if it is blank.
                            if (format == BacLinkInputFileFormats.Vitek_Observa)
                            {
                                // Past the heading, which is kept to skip its repeats.
                                while (!sr.EndOfStream)
                                {
                                    string line = sr.ReadLine();
                                    // The 2 added to each line stands for the two-byte line break
                                    // that ReadLine removes. A 48-byte line therefore counts as 50
                                    // bytes.
                                    sourceFileRead += sr.CurrentEncoding.GetByteCount(line) + 2;
                                    if (!string.IsNullOrWhiteSpace(line))
                                    {
                                        testData = line;
                                        break;
                                    }
                                }
                            }
                            else
                            {
                                testData = sr.ReadLine() ?? string.Empty;
                                sourceFileRead = sr.CurrentEncoding.GetByteCount(testData) + 2;
                            }
                            inputLine = testData;
                            // The heading line sets the field layout, and is then matched to the
                            // configured BacLink fields.
                            OpenDelimitedHeader(inputLine, ref importNormalFields, null);
                            importArray = new string[Globals.BacLinkFields.Length];
                            MatchDataFieldNamesWithHeader(importNormalFields);
                            bool initPatient = true, initSpecimen = true;
                            ImportInitIsolate(ref initPatient, ref initSpecimen);

                            // The line number counts only data lines after the heading, and blank
                            // lines are included in the count.
                            long lineNumber = 0;
                            while (!sr.EndOfStream)
                            {
                                inputLine = sr.ReadLine();
                                lineNumber++;
                                if (Globals.SystemCancelConversion)
                                    break;
                                // Progress is measured in bytes against the size of the input file
                                // measured at the start: 50,000 of 200,000 bytes gives 25 percent.
                                sourceFileRead += sr.CurrentEncoding.GetByteCount(inputLine) + 2;
                                ReportProgress((int)(sourceFileRead * 100 / sourceFileSize));
                                // Blank lines and the heading repeated on later pages give no record.
                                if (string.IsNullOrWhiteSpace(inputLine) || inputLine == testData)
                                    continue;
                                // This fixed phrase is removed from every data line before it is
                                // parsed.
                                inputLine = inputLine.Replace("DemoLess Mode Automatic Patient", string.Empty);
                                importAnyRecords = true;
                                Process(inputLine, null, null, lineNumber);
                                if (Globals.SystemCancelConversion || Globals.UserCancelConversion)
                                    break;
                                CommitBatch();
                            }
                        }
                    }
                    else if (BacLinkInputFileFormats.ExcelFormats.Contains(format))
                    {
                        // The sheet is checked only after the isolate state is reset, and a
                        // missing sheet ends the method at once.
                        bool initPatient = true, initSpecimen = true;
                        ImportInitIsolate(ref initPatient, ref initSpecimen);
                        var importData = new List<object>();
                        // Maps a column label to the expanded date formats of its date field. Only
                        // the last format is used when a cell is converted.
                        var excelColumnDateFormats = new Dictionary<string, string[]>();

                        // Sheet names must match exactly.
                        if (!ExcelLibrary.GetTableNames(TheInputFilePath, TheInputFileName).Contains(TheInputTableName))
                        {
                            if (!Globals.BatchMode)
                                MessageBox.Show(TorroTec_Resources.Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile);
                            Globals.SystemCancelConversion = true;
                            return;
                        }

                        // The whole sheet is loaded into memory. Row r of the sheet is sheetRows[r
                        // - 1], and cell c is element c - 1 of that row.
                        List<object[]> sheetRows = ReadExcelSheet(TheInputFilePath + TheInputFileName, TheInputTableName);
                        string startColumn = string.IsNullOrEmpty(Globals.BaclinkConfig.ImportFile.ExcelStartColumn) ? "A" : Globals.BaclinkConfig.ImportFile.ExcelStartColumn;
                        int firstColumn = ExcelLibrary.GetExcelColumnNumber(startColumn);
                        // A start row below 1 is raised to 1.
                        int startRow = Math.Max(1, Globals.BaclinkConfig.ImportFile.ExcelStartRow);
                        // Rows from the reader can differ in length. The longest row sets the used
                        // column count that the no-header labels are built from.
                        int usedColumns = sheetRows.Count == 0 ? 0 : sheetRows.Max(r => r.Length);
                        List<string> columnLabels;
                        int firstDataRow;

                        if (Globals.BaclinkConfig.ImportFile.Header)
                        {
                            // The row at ExcelStartRow gives the column names; data starts on the
                            // next row.
                            columnLabels = ExcelLibrary.GetFieldNames(TheInputFilePath, TheInputFileName, TheInputTableName, startColumn, startRow);
                            // The leading null fills slot 0, so that label k sits at index k in
                            // the same way as in a parsed text header.
                            var fieldsWithDelimiters = new List<string> { null };
                            fieldsWithDelimiters.AddRange(columnLabels);
                            OpenDelimitedHeader(string.Empty, ref importNormalFields, fieldsWithDelimiters.ToArray());
                            MatchDataFieldNamesWithHeader(importNormalFields);
                            // The first date field whose local name is the column header gives
                            // the column's date format.
                            foreach (string label in columnLabels)
                            {
                                for (int f = 1; f < Globals.BacLinkFields.Length; f++)
                                {
                                    if (Globals.BacLinkFields[f].ExportField.dbType == "DATE" && StringComparer.InvariantCultureIgnoreCase.Equals((Globals.BacLinkFields[f].ImportField.LocalFieldName ?? string.Empty).Trim(), label.Trim()))
                                    {
                                        // Column headers and local field names are compared after
                                        // trimming and without regard to case. The inner loop
                                        // stops at the first date field that matches.
                                        excelColumnDateFormats.Add(label, Globals.BacLinkFields[f].ImportField.DateField.DateFormat.ExpandDateFormat());
                                        break;
                                    }
                                }
                            }
                            // With ExcelStartRow 3 the names come from row 3 and the data starts
                            // on row 4.
                            firstDataRow = startRow + 1;
                        }
                        else
                        {
                            // Without a header the columns are "FIELD 1", "FIELD 2", ... and data
                            // starts at ExcelStartRow.
                            int totalColumns = usedColumns - firstColumn + 1;
                            // columnLabels is the list the data loop walks. fieldCount has a null
                            // in front for OpenDelimitedHeader.
                            columnLabels = new List<string>();
                            var fieldCount = new List<string> { null };
                            for (int colNum = 1; colNum <= totalColumns; colNum++)
                            {
                                // Example: with 8 used columns and a start column numbered 3, 6
                                // labels are made, FIELD 1 to FIELD 6.
                                string label = $"FIELD {colNum.ToInvariant()}";
                                columnLabels.Add(label);
                                fieldCount.Add(label);
                                for (int f = 1; f < Globals.BacLinkFields.Length; f++)
                                {
                                    if (Globals.BacLinkFields[f].ExportField.dbType == "DATE" && StringComparer.InvariantCultureIgnoreCase.Equals(Globals.BacLinkFields[f].ImportField.LocalFieldName, label))
                                        excelColumnDateFormats.Add(label, Globals.BacLinkFields[f].ImportField.DateField.DateFormat.ExpandDateFormat());
                                }
                            }
                            // The generated labels are given to OpenDelimitedHeader as if they
                            // were a header line, so the mapping by name still works.
                            OpenDelimitedHeader(string.Empty, ref importNormalFields, fieldCount.ToArray());
                            MatchDataFieldNamesWithHeader(importNormalFields);
                            firstDataRow = startRow;
                        }

                        // This is the number of data rows, with a floor of 1 so the progress
                        // division never has a zero divisor. With 120 sheet rows and data from row
                        // 2 it is 119.
                        sourceFileSize = Math.Max(1, sheetRows.Count - firstDataRow + 1);
                        int numberOfEmptyRows = 0;
                        for (int row = firstDataRow; row <= sheetRows.Count; row++)
                        {
                            // Rows are 1-based here, so the list is indexed with row - 1.
                            object[] cells = sheetRows[row - 1];
                            for (int c = 0; c < columnLabels.Count; c++)
                            {
                                // Label c reads from the start column onward. With start column
                                // number 3, label 0 reads cells[2]. A cell past the end of a short
                                // row is null.
                                int cellIndex = firstColumn - 1 + c;
                                object value = cellIndex < cells.Length ? cells[cellIndex] : null;
                                // Cells in a date column are turned into strings with the last
                                // expanded format of their date field.
                                if (excelColumnDateFormats.ContainsKey(columnLabels[c]))
                                    value = modDatabaseRoutines.ConvertDateToString(value, excelColumnDateFormats[columnLabels[c]].Last());
                                importData.Add(value);
                            }

                            // A row with at least one non-null cell is processed. A row of nulls
                            // only adds to the run of empty rows.
                            if (importData.Any(v => v != null))
                            {
                                importAnyRecords = true;
                                numberOfEmptyRows = 0;
                                Process(string.Empty, null, importData, row);
                            }
                            else
                            {
                                // Reading stops on the eleventh consecutive empty row.
                                numberOfEmptyRows++;
                                // The count is reset by each non-empty row, so ten blank rows in a
                                // row are passed over, and an eleventh ends the sheet.
                                if (numberOfEmptyRows > 10)
                                    break;
                            }

                            if (Globals.SystemCancelConversion || Globals.UserCancelConversion)
                                break;
                            // Progress counts rows from the first data row on: the 60th of 119
                            // data rows gives 60 * 100 / 119 = 50.
                            ReportProgress((int)((row - firstDataRow + 1) * 100L / sourceFileSize));
                            CommitBatch();
                            // The value list is reused for the next row, so it is cleared after
                            // every row, including empty ones.
                            importData.Clear();
                        }
                    }
                    else
                    {
                        // Generic text file
                        using (var sr = new StreamReader($"{TheInputFilePath}{TheInputFileName}", Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage)))
                        {
                            // testLine stays empty when there is no header. The repeated-header
                            // check is then skipped anyway, because it also tests Header.
                            string testLine = string.Empty;
                            if (Globals.BaclinkConfig.ImportFile.Header)
                            {
                                // Leading blank lines are skipped; the first non-blank line is
                                // the header and is kept to skip its repeats.
                                while (!sr.EndOfStream)
                                {
                                    // Leading blank lines count toward the bytes read. The loop
                                    // ends on the first non-blank line, which becomes both
                                    // testLine and the header.
                                    inputLine = sr.ReadLine();
                                    testLine = inputLine;
                                    sourceFileRead += sr.CurrentEncoding.GetByteCount(inputLine) + 2;
                                    if (!string.IsNullOrWhiteSpace(inputLine))
                                        break;
                                }

                                // For this format the header is changed only after testLine was
                                // taken. Repeats are therefore compared with the header as it
                                // stands in the file.
                                if (format == BacLinkInputFileFormats.MicroscanLabPro)
                                {
                                    // One leading tab is removed and the header repaired.
                                    if (Strings.Left(inputLine, 1) == "\t")
                                        inputLine = Strings.Mid(inputLine, 2);
                                    FixMicroscanLabProHeader(ref inputLine);
                                }
                                // Without a header none of this runs, so importArray keeps its
                                // first size and no field names are matched.
                                OpenDelimitedHeader(inputLine, ref importNormalFields, null);
                                importArray = new string[Globals.BacLinkFields.Length];
                                MatchDataFieldNamesWithHeader(importNormalFields);
                            }

                            // The isolate state is reset once, whether or not a header was read.
                            bool initPatient = true, initSpecimen = true;
                            ImportInitIsolate(ref initPatient, ref initSpecimen);

                            long lineNumber = 0;
                            while (!sr.EndOfStream)
                            {
                                // A system cancellation is checked before each read, and both
                                // kinds of cancellation again after each processed line.
                                if (Globals.SystemCancelConversion)
                                    break;
                                inputLine = sr.ReadLine();
                                // Bytes are counted before blank and header lines are skipped, so
                                // progress still moves across lines that give no record.
                                sourceFileRead += sr.CurrentEncoding.GetByteCount(inputLine) + 2;
                                lineNumber++;
                                // Here the percent is rounded to even and not truncated: 12.5
                                // gives 12 and 13.5 gives 14.
                                ReportProgress((int)Math.Round(sourceFileRead * 100.0 / sourceFileSize, MidpointRounding.ToEven));

                                if (string.IsNullOrWhiteSpace(inputLine))
                                    continue;
                                // Only a line equal to the original header text is skipped.
                                if (Globals.BaclinkConfig.ImportFile.Header && inputLine == testLine)
                                    continue;
                                importAnyRecords = true;

                                // For this interface format a line may hold two records, joined at
                                // a character 2 control byte.
                                if (format == BacLinkInputFileFormats.MicroscanInterface)
                                {
                                    // The text before the first character 2 (from the third
                                    // character on) is a record of its own; the rest follows,
                                    // prefixed with character 1.
                                    int breakLine = Strings.InStr(3, inputLine, "\u0002");
                                    if (breakLine > 0)
                                    {
                                        string holdInputLine = inputLine;
                                        Process(Strings.Left(holdInputLine, breakLine - 1), null, null, lineNumber);
                                        inputLine = "\u0001" + Strings.Mid(holdInputLine, breakLine);
                                    }
                                }

                                // The whole line, or its second part after a split, goes to
                                // Process.
                                Process(inputLine, null, null, lineNumber);
                                if (Globals.SystemCancelConversion || Globals.UserCancelConversion)
                                    break;
                                // The split case hands two records to Process but commits once,
                                // since CommitBatch depends on the isolate count and not on how
                                // many records were processed.
                                CommitBatch();
                            }
                        }
                    }

                    // The isolate still being gathered from the last rows is processed, unless
                    // the conversion was cancelled or nothing was read.
                    if (importAnyRecords && asb && !Globals.SystemCancelConversion && !Globals.UserCancelConversion)
                        CheckProcessIsolate(testDelimited, firstIsolate, ref newPatient, ref newSpecimen, ref localDrugCount, ref recordTestMethod, ref recordTestGuideline, ref cancelConversion, cmd);

                    // The final isolate count is reported before the last commit.
                    ConversionRowCountUpdate?.Invoke(s_importedIsolateCount);
                    // This final commit also keeps the rows inserted before a cancellation, since
                    // a cancelled loop only breaks.
                    sqlTrans.Commit();
                    sqlTrans.Dispose();
                }
            }

            // The converted Vitek Observa copy is deleted.
            if (format == BacLinkInputFileFormats.Vitek_Observa && File.Exists(Globals.ApplicationPath + testFileOriginal))
                File.Delete(Globals.ApplicationPath + testFileOriginal);
        }

        /// <summary>The rows of one sheet (cells from column A, row 1 first), read with ExcelDataReader.</summary>
        private static List<object[]> ReadExcelSheet(string fileName, string sheetName)
        {
            // Registering the code-page provider lets ExcelDataReader decode the legacy encodings
            // used by older workbook formats.
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            var rows = new List<object[]>();
            // FileShare.ReadWrite lets the file be read while another program has it open for
            // writing.
            using (var stream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (IExcelDataReader reader = ExcelReaderFactory.CreateReader(stream))
            {
                // Each pass looks at one sheet. NextResult moves to the next sheet, and a
                // non-matching name goes straight to that step through continue.
                do
                {
                    // The sheet name must match exactly, including case. If no sheet matches, the
                    // list comes back empty.
                    if (reader.Name != sheetName)
                        continue;
                    while (reader.Read())
                    {
                        // Each row array is as long as the reader's FieldCount for that sheet.
                        // Blank cells come back as null.
                        var row = new object[reader.FieldCount];
                        for (int i = 0; i < row.Length; i++)
                            row[i] = reader.GetValue(i);
                        rows.Add(row);
                    }
                    // Reading stops after the first sheet that matches, so later sheets are not
                    // touched.
                    break;
                } while (reader.NextResult());
            }
            // The rows are returned in sheet order, starting with row 1 and with no header row
            // taken out.
            return rows;
        }
    }
}
