/*
 * Exports surveillance records into an Excel template. ExportToEGASP first calls RunAnalysis,
 * which runs a fixed macro analysis into a temporary SQLite file. If that file exists, it reads
 * the isolate listing table. CreateDatabaseFromRecords then copies every row through Record into a
 * second temporary SQLite table that has a set column layout. ExportToEGASP reads that table back
 * and appends one sheet row per record, placing each value in the column given by
 * s_excelColumnMap. The code relies on shared Globals state, such as the cancel flag, the temp
 * file path and the analysis options, and the optional report reads the second temporary database.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO.CALTELIO
{
    /// <summary>
    /// Holds only static members, so the progress event and the column map are shared by every
    /// export in the process.
    /// </summary>
    class Export
    {
        #region Members
        /// <summary>
        /// Macro file name, loaded from Globals.ApplicationEGASP_MacroTemplatePath; RunAnalysis
        /// passes it both to a report component and to ReadRunMacro.
        /// </summary>
        private const String EgaspMacroName = "WHO-EGASP.mcr";

        public delegate void ReportSummaryProgressMessageEventHandler(String message);
        /// <summary>
        /// Raised just before report generation starts; the null-conditional call means an export
        /// with no subscribers still runs.
        /// </summary>
        public static event ReportSummaryProgressMessageEventHandler ReportSummaryProgressMessage;

        /// <summary>
        /// Maps each column of the temporary table (a Record property name) to a sheet column
        /// letter. List order does not matter, because the cells are sorted by column number before
        /// they are written. Letters not listed here, such as A, C to E, AO and CN onward, stay
        /// empty in each new row. Every Item1 must exist as a column in the temporary table, or
        /// reading the value by name fails.
        /// </summary>
        private static readonly List<Tuple<String, String>> s_excelColumnMap = new List<Tuple<String, String>>()
        {
            new Tuple<string, string>( "id_labo", "G" ),
            new Tuple<string, string>( "id_site", "B" ),
            new Tuple<string, string>( "pt_id", "H" ),
            new Tuple<string, string>( "egasp_id", "J" ),
            new Tuple<string, string>( "repeat", "I" ),
            new Tuple<string, string>( "date_c", "F" ),
            new Tuple<string, string>( "anat", "K" ),
            new Tuple<string, string>( "sex", "L" ),
            new Tuple<string, string>( "giden", "M" ),
            new Tuple<string, string>( "age", "N" ),
            new Tuple<string, string>( "ethnic", "O" ),
            new Tuple<string, string>( "disur", "P" ),
            new Tuple<string, string>( "disvg", "Q" ),
            new Tuple<string, string>( "disan", "R" ),
            new Tuple<string, string>( "disor", "T" ),
            new Tuple<string, string>( "disns", "S" ),
            new Tuple<string, string>( "painsex", "U" ),
            new Tuple<string, string>( "painabd", "V" ),
            new Tuple<string, string>( "paintest", "W" ),
            new Tuple<string, string>( "painur", "X" ),
            new Tuple<string, string>( "painrec", "Y" ),
            new Tuple<string, string>( "tenesmo", "Z" ),
            new Tuple<string, string>( "arbleed", "AA" ),
            new Tuple<string, string>( "soart", "AB" ),
            new Tuple<string, string>( "sympoth", "AC" ),
            new Tuple<string, string>( "symp_spc", "AD" ),
            new Tuple<string, string>( "diag", "AE" ),
            new Tuple<string, string>( "othdiag", "AF" ),
            new Tuple<string, string>( "trmt1", "AG" ),
            new Tuple<string, string>( "trmt1_oth", "AH" ),
            new Tuple<string, string>( "trmt2", "AI" ),
            new Tuple<string, string>( "trmt2_oth", "AJ" ),
            new Tuple<string, string>( "trmtout", "AK" ),
            new Tuple<string, string>( "fuvis", "AL" ),
            new Tuple<string, string>( "toc", "AM" ),
            new Tuple<string, string>( "toc2", "AN" ),
            new Tuple<string, string>( "antibiot", "AP" ),
            new Tuple<string, string>( "antibiot_spc", "AQ" ),
            new Tuple<string, string>( "travel", "AR" ),
            new Tuple<string, string>( "sexwith", "AS" ),
            new Tuple<string, string>( "part_n", "AT" ),
            new Tuple<string, string>( "ethnic2", "AU" ),
            new Tuple<string, string>( "eth2spc", "AV" ),
            new Tuple<string, string>( "vag", "AW" ),
            new Tuple<string, string>( "anal1", "AX" ),
            new Tuple<string, string>( "anal2", "AY" ),
            new Tuple<string, string>( "anal3", "AZ" ),
            new Tuple<string, string>( "oral1", "BA" ),
            new Tuple<string, string>( "oral2", "BB" ),
            new Tuple<string, string>( "oral3", "BC" ),
            new Tuple<string, string>( "sti", "BD" ),
            new Tuple<string, string>( "guld", "BE" ),
            new Tuple<string, string>( "gwar", "BF" ),
            new Tuple<string, string>( "chla", "BG" ),
            new Tuple<string, string>( "mgn", "BI" ),
            new Tuple<string, string>( "hsv", "BH" ),
            new Tuple<string, string>( "hiv", "BJ" ),
            new Tuple<string, string>( "lgv", "BK" ),
            new Tuple<string, string>( "syph", "BL" ),
            new Tuple<string, string>( "trich", "BM" ),
            new Tuple<string, string>( "stioth", "BN" ),
            new Tuple<string, string>( "stioth_spc", "BO" ),
            new Tuple<string, string>( "date_r", "BP" ),
            new Tuple<string, string>( "date_gram", "BQ" ),
            new Tuple<string, string>( "gram", "BR" ),
            new Tuple<string, string>( "specqual", "BS" ),
            new Tuple<string, string>( "date_cult", "BT" ),
            new Tuple<string, string>( "cult", "BU" ),
            new Tuple<string, string>( "specqual2", "BV" ),
            new Tuple<string, string>( "date_ast", "BW" ),
            new Tuple<string, string>( "retest", "BX" ),
            new Tuple<string, string>( "date_conf", "BY" ),
            new Tuple<string, string>( "naat_ng", "CM" ),
            new Tuple<string, string>( "cfm", "CB" ),
            new Tuple<string, string>( "cfm_1", "CC" ),
            new Tuple<string, string>( "cro", "CD" ),
            new Tuple<string, string>( "cro_1", "CE" ),
            new Tuple<string, string>( "azm", "BZ" ),
            new Tuple<string, string>( "azm_1", "CA" ),
            new Tuple<string, string>( "gen", "CF" ),
            new Tuple<string, string>( "gen_1", "CG" ),
            new Tuple<string, string>( "cip", "CH" ),
            new Tuple<string, string>( "atb_oth", "CI" ),
            new Tuple<string, string>( "atb_oth_mic", "CJ" ),
            new Tuple<string, string>( "atb_oth1", "CK" ),
            new Tuple<string, string>( "atb_oth1_mic", "CL" )
        };

        /// <summary>
        /// Sheet looked up by exact name. ExportToEGASP calls First() on it and throws if the sheet
        /// is absent, so callers can run CheckExcelInputTemplate beforehand.
        /// </summary>
        private const String OutputTemplateDataEntrySheetName = "Data Entry";
        #endregion

        #region Methods
        /// <summary>
        /// Returns true only when the file opens as an Excel document and one of its sheet names
        /// equals the data entry name exactly, since List.Contains compares case-sensitively; an
        /// invalid file returns false without reading sheets.
        /// </summary>
        public static bool CheckExcelInputTemplate(String excelInputFile)
        {
            if (NewExcelLibrary.IsValidExcelDocument(excelInputFile))
            {
                List<String> sheets = NewExcelLibrary.GetSheetNames(excelInputFile);
                return sheets.Contains(OutputTemplateDataEntrySheetName);
            }

            return false;
        }

        /// <summary>
        /// Every path is built by plain string concatenation, so each path argument must end with a
        /// directory separator. The template is opened for editing and saved in place, so it is the
        /// template file itself that receives the new rows. Nothing is written when RunAnalysis
        /// returns false.
        /// </summary>
        public static void ExportToEGASP(FileNameInfo[] inputFiles
            , DateTime startDate
            , DateTime endDate
            , String egaspExcelTemplatePath
            , String egaspExcelTemplateFileName
            , String reportFilePath
            , String reportFileName
            , bool generateReport = true)
        {
            // A fresh GUID name keeps runs from colliding in the shared temp folder; the name is
            // handed to FileHelper.AddTempFile together with Globals.s_tempFiles.
            String analysisOutputFileName = $"{Guid.NewGuid()}.sqlite";
            FileHelper.AddTempFile(analysisOutputFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);
            // The analysis is asked for a single SQLite output in the temp folder; the second
            // export slot is left empty.
            AnalysisExportFiles outputFileInfo = new AnalysisExportFiles
            {
                OutputFileFormat = DataFileFormats.SQLite,
                FirstExportFilePath = Globals.TemporaryFilesPath,
                FirstExportFileName = analysisOutputFileName,
                SecondExportFileName = String.Empty,
                SecondExportFilePath = String.Empty
            };

            // Second temporary database, which holds the typed copy of the listing; it is also the
            // input to the optional report.
            String egaspTempDatabaseFileName = $"{Guid.NewGuid()}.sqlite";
            FileHelper.AddTempFile(egaspTempDatabaseFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);

            if (RunAnalysis(inputFiles, startDate, endDate, outputFileInfo))
            {
                using (var analysisOutputConnection = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString($"{outputFileInfo.FirstExportFilePath}{outputFileInfo.FirstExportFileName}")))
                {
                    analysisOutputConnection.Open();

                    // The table name is "1 - " plus the IsolateListing resource string, so it
                    // follows whatever text that resource supplies.
                    using (var analysisOutputCommand = new System.Data.SQLite.SQLiteCommand($"SELECT * FROM [1 - {Resources.IsolateListing}]", analysisOutputConnection))
                    using (var analysisOutputReader = analysisOutputCommand.ExecuteReader())
                    {
                        // Column name to ordinal map passed to each Record; Add throws if the
                        // query returns two columns with the same name.
                        var analysisOutputDataFields = new Dictionary<String, int>();

                        for (int dataFieldIndex = 0; dataFieldIndex <= analysisOutputReader.FieldCount - 1; dataFieldIndex++)
                        {
                            String fieldName = analysisOutputReader.GetName(dataFieldIndex);
                            analysisOutputDataFields.Add(fieldName, dataFieldIndex);
                        }

                        // The database file is created before the connection that opens it.
                        SQLite_Database.CreateDatabase($"{Globals.TemporaryFilesPath}{egaspTempDatabaseFileName}");
                        using (var egaspTempConnection =
                            new System.Data.SQLite.SQLiteConnection(
                               SQLite_Database.GetSQLiteConnectionString($"{Globals.TemporaryFilesPath}{egaspTempDatabaseFileName}")))
                        {
                            egaspTempConnection.Open();

                            // This call consumes the whole analysis reader; the reader is not used
                            // again afterwards.
                            CreateDatabaseFromRecords(egaspTempConnection, analysisOutputReader, analysisOutputDataFields);

                            // Open the output template.
                            using (var egaspOutputDocument = SpreadsheetDocument.Open($"{egaspExcelTemplatePath}{egaspExcelTemplateFileName}", true))
                            {

                                // Find Data Entry sheet.
                                Sheet dataEntrySheet = egaspOutputDocument.WorkbookPart.Workbook.Sheets.Cast<Sheet>().First(s => s.Name == OutputTemplateDataEntrySheetName);

                                // Get the worksheet Part using the unique relationship ID of the sheet.
                                var worksheetPart = (WorksheetPart)egaspOutputDocument.WorkbookPart.GetPartById(dataEntrySheet.Id);

                                // Get the data sheet data.
                                SheetData sheetData = worksheetPart.Worksheet.Descendants<SheetData>().First();

                                // Get row index of last row in template.
                                uint currentRowIndex = ((Row)sheetData.Descendants<Row>().Last()).RowIndex.Value;

                                // Reads back the table just filled, so values come out in the
                                // types stored there: NULL, text, or dates written as DbType.Date.
                                using (var analysisDataCommand = new System.Data.SQLite.SQLiteCommand($"SELECT * FROM [{Constants.s_tableName}]", egaspTempConnection))
                                using (var egaspDataReader = analysisDataCommand.ExecuteReader())
                                {
                                    while (egaspDataReader.Read())
                                    {
                                        Row dataRow = new Row();
                                        {
                                            // New rows continue after the template's last row; for
                                            // example, if the template ends at row 3, the first
                                            // record goes to row 4 and the next to row 5. This
                                            // needs the sheet to contain at least one row with a
                                            // RowIndex.
                                            ++currentRowIndex;
                                            dataRow.RowIndex = currentRowIndex;

                                            // For easier dynamic written columns always use A1 notation for the cells
                                            foreach (Tuple<String, String> fieldExcelColumn in s_excelColumnMap.OrderBy(fv => ExcelLibrary.GetExcelColumnNumber(fv.Item2)))
                                            {
                                                // Conversion rule: NULL becomes empty text, a string
                                                // is kept as it is, and any other value is treated
                                                // as a date and formatted yyyy-MM-dd, which suits
                                                // the six date columns created in
                                                // CreateDatabaseFromRecords.
                                                String dataValue = String.Empty;

                                                if (egaspDataReader[fieldExcelColumn.Item1] is DBNull)
                                                {
                                                    dataValue = String.Empty;
                                                }
                                                else if (egaspDataReader[fieldExcelColumn.Item1].GetType() == typeof(String))
                                                {
                                                    dataValue = DatabaseHelper.NullSafeString(egaspDataReader[fieldExcelColumn.Item1]);
                                                }
                                                else
                                                {
                                                    DateTime valueDate = DatabaseHelper.NullSafeDate(egaspDataReader[fieldExcelColumn.Item1]);
                                                    dataValue = valueDate.ToInvarientString("yyyy-MM-dd");
                                                }

                                                // Numeric-looking text becomes a Number cell and
                                                // everything else, including dates and empty
                                                // strings, becomes a text cell. A value such as
                                                // "007" is therefore written as the number 7.
                                                Cell dataCell = Microsoft.VisualBasic.Information.IsNumeric(dataValue)
                                                    ? NewExcelLibrary.CreateCell(dataValue, CellValues.Number, false, false)
                                                    : NewExcelLibrary.CreateTextCell(dataValue, false, false);
                                                // A1 reference from the mapped letter and the
                                                // current row, e.g. "G4" for id_labo in row 4.
                                                dataCell.CellReference = new StringValue($"{fieldExcelColumn.Item2}{currentRowIndex}");
                                                dataRow.Append(dataCell);
                                            }

                                            // The row is appended after the template's existing
                                            // rows; the template's own rows are never modified.
                                            sheetData.Append(dataRow);
                                        }
                                    }
                                }

                                // Saves the workbook definition; the package is written when the
                                // using block disposes the document.
                                egaspOutputDocument.WorkbookPart.Workbook.Save();
                            }
                        }
                    }

                    // The report runs only when the export was not cancelled, a report was
                    // requested and the template file is still present.
                    if (!Globals.CancelAnalysis & generateReport && File.Exists($"{egaspExcelTemplatePath}{egaspExcelTemplateFileName}"))
                    {
                        ReportSummaryProgressMessage?.Invoke(
                            $"{Resources.AutomatedReportGeneration} - {Resources.PleaseWait}");

                        // Only the bare temp database file name is passed, not its folder. The
                        // analysis output connection is still open at this point.
                        DataCheckAndMonitoringReport.GenerateReport(egaspTempDatabaseFileName, reportFilePath, reportFileName);
                    }
                }
            }
        }

        /// <summary>
        /// Returns true only when the analysis is not cancelled and the expected output file exists
        /// afterwards; otherwise the export stops without touching the template.
        /// </summary>
        private static bool RunAnalysis(FileNameInfo[] inputFiles
                , DateTime startDate
                , DateTime endDate
                , AnalysisExportFiles outputFileInfo)
        {
            // Two-slot arrays whose slot 0 is left unset, matching the one-based layout also used
            // by criteria below.
            ReportComponent[] reportComponents = new ReportComponent[2];
            bool[] selectedReportComponents = new bool[2];
            reportComponents[1].ComponentFilePath = Globals.ApplicationEGASP_MacroTemplatePath;
            reportComponents[1].ComponentFileName = EgaspMacroName;
            selectedReportComponents[1] = true;
            String analysis = "QUICK_ANALYSIS";

            if (!Globals.CancelAnalysis)
            {
                // Resets the global analysis state and the cluster count before the macro runs, so
                // nothing from an earlier run carries over.
                CALNEVIO.modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                Globals.s_saTScanClusterCount = 0;

                // Slot 0 is null and slot 1 filters specimen date between startDate and endDate.
                // VariableFieldNumber comes from searching s_labDataFields without its first entry
                // and adding 1, which gives the field's index in the full array: a match at
                // s_labDataFields[5] is found at position 4 of the shortened array and becomes 5.
                // If no field matches, FindIndex returns -1 and the result is 0.
                TorroTec.Criteria[] criteria = new TorroTec.Criteria[]
                {
                    null,
                    new TorroTec.Criteria
                    {
                        StartDate = startDate,
                        EndDate = endDate,
                        FieldName = CommonFields.Specimen.SpecimenDate,
                        VariableFieldNumber =  Array.FindIndex(Globals.s_labDataFields.Skip(1).ToArray(), f => (f.dbName ?? "") == (CommonFields.Specimen.SpecimenDate ?? "")) + 1
                    }
                };

                // Copied into locals because ReadRunMacro takes every argument by ref and may
                // change them, including outputFileInfo.
                String macroTemplatePath = Globals.ApplicationEGASP_MacroTemplatePath;
                String macroName = EgaspMacroName;
                bool componentSelected = false;
                bool notByDefinedSiteParametersOnly = false;
                bool notCarbapenemGramWithKpc = true;
                OutputModes outputMode = OutputModes.File;
                String pdtName = String.Empty;

                modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref analysis
                    , ref macroTemplatePath
                    , ref macroName
                    , ref componentSelected
                    , ref pdtName
                    , ref notByDefinedSiteParametersOnly
                    , ref notCarbapenemGramWithKpc
                    , ref inputFiles
                    , ref criteria
                    , ref outputMode
                    , ref outputFileInfo);

                // Success is judged only by the output file existing, not by any result from the
                // macro call.
                return File.Exists($"{outputFileInfo.FirstExportFilePath}{outputFileInfo.FirstExportFileName}");
            }

            return false;
        }

        /// <summary>
        /// Builds the temporary table with one column per public property of Record, in reflection
        /// order. The six date names get the Date_ type and all other properties get Text. Then it
        /// inserts one row per analysis record. dataFields starts with a placeholder at index 0, so
        /// table columns and parameters are taken with Skip(1) or shifted down by one.
        /// </summary>
        private static void CreateDatabaseFromRecords(System.Data.SQLite.SQLiteConnection egaspTempConnection
            , System.Data.SQLite.SQLiteDataReader analysisOutputReader
            , Dictionary<String, int> analysisOutputDataFields)
        {
            Type recordType = typeof(Record);
            PropertyInfo[] recordFields = recordType.GetProperties();
            // Matched case-insensitively, so a property named Date_C would still count as a date.
            HashSet<String> dateFields = new HashSet<string>(new[]
            {
                "date_ast",
                "date_c",
                "date_conf",
                "date_cult",
                "date_gram",
                "date_r"
            }, StringComparer.InvariantCultureIgnoreCase);

            List<DataField> dataFields = new List<DataField>(1) { new DataField() };

            foreach (PropertyInfo field in recordFields)
            {
                String dbName = field.Name;

                String dbType;
                if (dateFields.Contains(dbName))
                {
                    dbType = FieldTypes.Date_;
                } else
                {
                    dbType = FieldTypes.Text;
                }

                dataFields.Add(new DataField
                {
                    dbName = dbName,
                    dbType = dbType
                });
            }

            // Positional ? parameters in the same order as dataFields without the placeholder, so
            // parameter i binds to column i.
            String insertStatementSQL = $"INSERT INTO [{Constants.s_tableName}] ({String.Join(", ", dataFields.Skip(1).Select(d => $"[{d.dbName}]"))}) VALUES ({String.Join(", ", dataFields.Skip(1).Select(d => "?"))})";

            // Rows are inserted only if the table definition is created; otherwise the reader is
            // left unread and the table stays empty.
            if (SQLite_Database.CreateSQLiteTableDef(egaspTempConnection
                    , Constants.s_tableName
                    , dataFields.ToArray()))
            {
                // Start a local transaction for better performance.
                var localTransaction = egaspTempConnection.BeginTransaction();


                using (var localCommand = new System.Data.SQLite.SQLiteCommand(insertStatementSQL, egaspTempConnection))
                {
                    // Add generic parameters.
                    for (int i = 1; i <= dataFields.Count - 1; i++)
                    {
                        if (dateFields.Contains(dataFields[i].dbName))
                        {
                            localCommand.Parameters.Add(new System.Data.SQLite.SQLiteParameter(System.Data.DbType.Date));
                        }
                        else
                        {
                            localCommand.Parameters.Add(new System.Data.SQLite.SQLiteParameter(System.Data.DbType.String));
                        }
                    }

                    long insertCount = 0;
                    while (analysisOutputReader.Read())
                    {
                        var record = new Record(analysisOutputReader, analysisOutputDataFields);

                        foreach (PropertyInfo field in recordFields)
                        {
                            // Finds the property in dataFields and subtracts 1 for the
                            // placeholder; for example, the first property sits at dataFields[1]
                            // and binds to parameter 0.
                            int index = dataFields.FindIndex(f => (f.dbName ?? "") == (field.Name ?? "")) - 1;
                            if (dateFields.Contains(field.Name))
                            {
                                DateTime value = DatabaseHelper.NullSafeDate(field.GetValue(record));
                                // DateTime.MinValue stands for a missing date and is stored as
                                // NULL, which the sheet writer later turns into an empty cell.
                                if (value != DateTime.MinValue)
                                {
                                    localCommand.Parameters[index].Value = value;
                                }
                                else
                                {
                                    localCommand.Parameters[index].Value = DBNull.Value;
                                }
                            }
                            else
                            {
                                String value = DatabaseHelper.NullSafeString(field.GetValue(record));
                                // Empty strings are stored as NULL too, so the sheet gets an empty
                                // cell whether the value was empty or absent.
                                if (String.IsNullOrEmpty(value))
                                {
                                    localCommand.Parameters[index].Value = DBNull.Value;
                                }
                                else
                                {
                                    localCommand.Parameters[index].Value = value;
                                }
                            }
                        }

                        // insertCount sums affected rows, one per insert. Whenever it reaches a
                        // multiple of MaximumInsertTransactionRows, the batch is committed and a
                        // new transaction started, which caps how many rows one transaction holds.
                        insertCount += localCommand.ExecuteNonQuery();
                        if (insertCount % SQLite_Database.MaximumInsertTransactionRows == 0)
                        {
                            localTransaction.Commit();
                            localTransaction.Dispose();

                            // in an attempt to reduce memory usage by the transaction; dispose and make another.
                            // inserting large number of records into a transaction causes the memory usage to go out of control.
                            localTransaction = egaspTempConnection.BeginTransaction();
                        }
                    }
                }

                // Commit insert transaction.
                localTransaction.Commit();
                // The final commit covers the rows after the last full batch; if the total is an
                // exact multiple of the batch size, it commits an empty transaction.
                localTransaction.Dispose();
            }
        }
        #endregion
    }
}
