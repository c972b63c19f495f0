/*
 * Reads every row of the EGASP table in a temporary SQLite database, runs a fixed set of checks on
 * it and writes the results to an Excel workbook. GenerateReport first calls GenerateStatistics,
 * which loads the table into a DataTable and calls SelectIssues once per mandatory column and once
 * per MIC column to collect the failing rows, then drops checks that found nothing. If any checks
 * remain, AddSummarySheet writes one count row per check and AddDetailsSheet one row per failing
 * record, both in the same order; otherwise a single sheet says the data passed. The workbook is
 * saved and disposed in a finally block, and outside batch mode the user is offered to open it.
 */
using OfficeOpenXml;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using CALNEVIO.FeedbackReports;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO.CALTELIO
{
    /// <summary>
    /// Checks the temporary EGASP table written by Export and writes an Excel report of the
    /// records with a missing mandatory value or with a MIC outside the EGASP MIC list.
    /// </summary>
    internal class DataCheckAndMonitoringReport
    {
        /// <summary>
        /// Columns that every EGASP record must fill.
        /// </summary>
        private static readonly List<ExportDataFieldMap> s_mandatoryFields = new List<ExportDataFieldMap>
        {
            DataFields.SentinalClinicCode, DataFields.PatientID, DataFields.EGASP_ID, DataFields.SpecimenDate,
            DataFields.SpecimenType, DataFields.Sex, DataFields.Age
        };

        /// <summary>
        /// MIC columns; a value there must be one of Constants.s_micValues.
        /// </summary>
        private static readonly List<ExportDataFieldMap> s_micFields = new List<ExportDataFieldMap>
        {
            DataFields.Cefixime_MIC_CLSI, DataFields.Cefixime_Etest_CLSI, DataFields.Ceftriaxone_MIC_CLSI, DataFields.Ceftriaxone_Etest_CLSI,
            DataFields.Azithromycin_MIC_CLSI, DataFields.Azithromycin_Etest_CLSI, DataFields.Gentamicin_MIC_CLSI, DataFields.Gentamicin_Etest_CLSI,
            DataFields.Ciprofloxacin_MIC_CLSI
        };

        /// <summary>
        /// Generates the Excel data check report for the EGASP temporary database.
        /// </summary>
        /// <param name="tempDatabaseFileName">temporary database file (in the temporary folder) holding the EGASP table</param>
        /// <param name="reportFilePath">report folder for Excel report output</param>
        /// <param name="reportFileName">file name for Excel report output</param>
        public static void GenerateReport(string tempDatabaseFileName, string reportFilePath, string reportFileName)
        {
            // The checks run before any workbook exists, so if reading the database throws,
            // nothing is created or saved. The path is joined by plain string concatenation rather
            // than Path.Combine, so the separator between folder and file name must come from one
            // of the two values.
            List<MessageAndData> issues = GenerateStatistics(Globals.TemporaryFilesPath + tempDatabaseFileName);

            // Starts as null so the finally block can tell whether the workbook was ever opened
            // and skip saving when it was not.
            ExcelPackage xlWB = null;
            try
            {
                // Opens the workbook at this folder and file name, or creates it there; the rest
                // of the method adds sheets to it.
                xlWB = modExcelRoutines.ExcelCreateOrOpenWorkbook(reportFilePath, reportFileName, false, out bool newFile);
                // Any() is true only when at least one check found a record, because
                // GenerateStatistics has already removed the empty checks.
                if (issues.Any())
                {
                    // The numbers 1 and 2 become the "1 - " and "2 - " prefixes of the sheet
                    // names.
                    AddSummarySheet(xlWB, issues, 1);
                    AddDetailsSheet(xlWB, issues, 2);
                }
                else
                {
                    // Uses the same "number - name" sheet naming as the issue sheets, so the pass
                    // message appears on a sheet named with the prefix "1 - ".
                    ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(xlWB, string.Format("{0} - {1}", 1, TorroTec_Resources.Resources.AnalysisSummary), true);
                    int excelRowIndex = 1;
                    modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.TheDataFileHasPassedAllDataQualityChecks, isBold: true);
                }
            }
            finally
            {
                // This block runs even when adding a sheet throws after the workbook was opened,
                // so a partly written workbook is still saved before the exception goes on to the
                // caller.
                if (xlWB != null)
                {
                    modExcelRoutines.ExcelSaveFile(xlWB, reportFilePath, reportFileName);
                    // Disposal follows the save because the package must still be open to be
                    // written.
                    xlWB.Dispose();
                    // In batch mode the report is written but the user is never asked to open it.
                    if (!Globals.s_batchMode)
                    {
                        modExcelRoutines.AskOpenExcelFile(System.IO.Path.Combine(reportFilePath, reportFileName));
                    }
                }
            }
        }

        /// <summary>
        /// Runs the checks; only checks that found records are returned. Each entry's table holds
        /// pt_id, egasp_id, date_c and the failing value.
        /// </summary>
        /// <param name="databaseFileName">full path of the temporary database</param>
        internal static List<MessageAndData> GenerateStatistics(string databaseFileName)
        {
            // The whole table is read into memory; every check scans this one copy instead of
            // querying the database again.
            DataTable records = new DataTable();
            using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(databaseFileName)))
            using (SQLiteDataAdapter adapter = new SQLiteDataAdapter($"SELECT * FROM [{Constants.s_tableName}]", connection))
            {
                // Fill opens and closes the connection itself, and both using blocks dispose the
                // adapter and connection as soon as the rows are loaded.
                adapter.Fill(records);
            }

            List<MessageAndData> toReturn = new List<MessageAndData>();
            // Adds one entry per mandatory column, all with the same message and told apart by the
            // export column name, so there are seven mandatory checks.
            foreach (ExportDataFieldMap field in s_mandatoryFields)
            {
                toReturn.Add(new MessageAndData(TorroTec_Resources.Resources.ARequiredFieldIsMissing,
                                                SelectIssues(records, field.Export_Name, value => string.IsNullOrWhiteSpace(value)),
                                                field.Export_Name));
            }
            // Adds one entry per MIC column, nine in all. A blank MIC is not reported, because
            // missing values are only checked in the mandatory columns. A value such as "abc" that
            // is neither the sentinel nor in Constants.s_micValues is reported.
            foreach (ExportDataFieldMap field in s_micFields)
            {
                // 9999 is the sentinel that Record.FormatMic passes through unchanged.
                toReturn.Add(new MessageAndData(TorroTec_Resources.Resources.TheProvidedDataValueWasNotInTheExpectedRange,
                                                SelectIssues(records, field.Export_Name, value => !string.IsNullOrWhiteSpace(value) && value != Constants.s_nineNineNineNine && !Constants.s_micValues.Contains(value)),
                                                field.Export_Name));
            }
            // At most 16 entries survive, seven mandatory and nine MIC checks, and only those with
            // at least one failing row.
            return toReturn.Where(md => md.Data.Rows.Count > 0).ToList();
        }

        /// <summary>
        /// Rows of records whose value in the column fails the check: pt_id, egasp_id, date_c, value.
        /// </summary>
        private static DataTable SelectIssues(DataTable records, string columnName, System.Func<string, bool> fails)
        {
            // The four columns are added in a fixed order, and AddDetailsSheet reads them back by
            // position 0 to 3, so changing the order here moves values under the wrong headers.
            DataTable issues = new DataTable();
            issues.Columns.Add(DataFields.PatientID.Export_Name);
            issues.Columns.Add(DataFields.EGASP_ID.Export_Name);
            issues.Columns.Add(DataFields.SpecimenDate.Export_Name);
            issues.Columns.Add("value");
            foreach (DataRow record in records.Rows)
            {
                // Convert.ToString turns DBNull into an empty string, so a NULL in the database
                // reaches the check as "" and counts as missing. If columnName is not a column of
                // the table, the indexer throws.
                string value = System.Convert.ToString(record[columnName], System.Globalization.CultureInfo.InvariantCulture);
                if (fails(value))
                {
                    // The specimen date is written with Constants.s_dateFormatString when the
                    // database returns it as a DateTime, and otherwise as whatever text is stored.
                    // The failing value is added exactly as it was tested.
                    issues.Rows.Add(record[DataFields.PatientID.Export_Name].NullSafeString(),
                                    record[DataFields.EGASP_ID.Export_Name].NullSafeString(),
                                    record[DataFields.SpecimenDate.Export_Name] is System.DateTime date ? date.ToString(Constants.s_dateFormatString) : record[DataFields.SpecimenDate.Export_Name].NullSafeString(),
                                    value);
                }
            }
            return issues;
        }

        /// <summary>
        /// One row per check: message, field and number of records.
        /// </summary>
        private static void AddSummarySheet(ExcelPackage wb, List<MessageAndData> issues, int currentSheetNumber)
        {
            // The header row uses row 1, and the AutoFilter below starts from that row.
            ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.ValidationSummary), true);
            int excelRowIndex = 1;
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.Message, isBold: true);
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 2, TorroTec_Resources.Resources.DataField, isBold: true);
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 3, TorroTec_Resources.Resources.Number, isBold: true);
            // Checks with the most records come first. Ties are sorted by message and then by
            // field name, so 12 records missing pt_id appear above 3 records with a bad cfm value.
            foreach (MessageAndData issue in issues.OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName))
            {
                // The index is raised before each write, so data rows come after the header and
                // excelRowIndex ends on the last row written.
                excelRowIndex++;
                sheet.Cells[excelRowIndex, 1].Value = issue.Message;
                sheet.Cells[excelRowIndex, 2].Value = issue.FieldName;
                sheet.Cells[excelRowIndex, 3].Value = issue.Data.Rows.Count;
            }
            // The filter spans the header and every data row across the three columns.
            sheet.Cells[1, 1, excelRowIndex, 3].AutoFilter = true;
            // Dimension is the range of used cells; it exists here because the header cells have
            // just been written.
            sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
        }

        /// <summary>
        /// One row per failing record: message, field, pt_id, egasp_id, date_c and the value.
        /// </summary>
        private static void AddDetailsSheet(ExcelPackage wb, List<MessageAndData> issues, int currentSheetNumber)
        {
            // Six header columns: message, field, the three record identifiers and the failing
            // value.
            ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.ValidationDetails), true);
            int excelRowIndex = 1;
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.Message, isBold: true);
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 2, TorroTec_Resources.Resources.DataField, isBold: true);
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 3, DataFields.PatientID.Export_Name, isBold: true);
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 4, DataFields.EGASP_ID.Export_Name, isBold: true);
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 5, DataFields.SpecimenDate.Export_Name, isBold: true);
            modExcelRoutines.ExcelSaveText(sheet, ref excelRowIndex, 0, 6, TorroTec_Resources.Resources.UnexpectedDataValue, isBold: true);
            // The same ordering as the summary sheet keeps the checks in the same sequence on both
            // sheets.
            foreach (MessageAndData issue in issues.OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName))
            {
                foreach (DataRow row in issue.Data.Rows)
                {
                    excelRowIndex++;
                    sheet.Cells[excelRowIndex, 1].Value = issue.Message;
                    sheet.Cells[excelRowIndex, 2].Value = issue.FieldName;
                    // Positions 0 to 3 of the issue table, which are pt_id, egasp_id, date_c and
                    // the value, go to columns 3 to 6.
                    for (int i = 0; i < 4; i++)
                    {
                        sheet.Cells[excelRowIndex, 3 + i].Value = row[i].ToString();
                    }
                }
            }
            // The filter covers the header and all detail rows across the six columns.
            sheet.Cells[1, 1, excelRowIndex, 6].AutoFilter = true;
            sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
        }
    }
}
