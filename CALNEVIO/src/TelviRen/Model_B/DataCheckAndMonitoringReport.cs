/*
 * Checks a Model B temporary SQLite table for empty mandatory fields, for values that fail
 * code-table, range or number checks, and for values that conflict with the chosen surveillance
 * program or interpretation criteria. It then either reports the offending rows in an Excel
 * workbook or deletes them. Each of the three nested libraries pairs SELECT DISTINCT queries,
 * which build MessageAndData items, with DELETE statements that repeat the same conditions, so a
 * change to one condition has to be made in both places. GenerateReport only reads the table.
 * SuppressInvalidData deletes rows in a fixed order, missing, then validity, then consistency, and
 * returns the removed and remaining counts.
 */
using OfficeOpenXml;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using CALNEVIO.FeedbackReports;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO.TelviRen.Model_B
{
    /// <summary>
    /// Holds only static members and no state. GenerateReport prefixes the bare file name with
    /// Globals.TemporaryFilesPath. It collects the missing-mandatory, validity and consistency
    /// lists in that order, each filtered to checks with at least one hit, and passes them to
    /// GenerateExcelReport. It never deletes anything, so a row that fails several checks is listed
    /// under each one. If it runs after SuppressInvalidData, it sees only the rows that were kept.
    /// </summary>
    public class DataCheckAndMonitoringReport
    {
        /// <summary>
        /// Generates an Excel data validity report highlighting records that fail data checks. 
        /// Lists of problematic values and frequencies are included in the Excel report. 
        /// </summary>
        /// <param name="tempDatabaseFileName">temporary database file that contains the raw data</param>
        /// <param name="prilaLia_ReportFilePath">report folder for Excel report output</param>
        /// <param name="prilaLia_ReportFileName">file name for Excel report output</param>
        public static void GenerateReport(string tempDatabaseFileName,
                                                 string prilaLia_ReportFilePath,
                                                 string prilaLia_ReportFileName,
                                                 string surveillanceProgram)
        {
            //Mandatory fields missing check
            List<MessageAndData> MissingMandatoryDataValidations = MissingMandatoryDataCheckLibrary.GenerateMissingMandatoryDataStatistics(Globals.TemporaryFilesPath + tempDatabaseFileName);
            //Validity Checks
            List<MessageAndData> validityValidations = ValidityCheckLibrary.GenerateValidityStatistics(Globals.TemporaryFilesPath + tempDatabaseFileName);
            //Consistency Checks
            List<MessageAndData> consistencyValidations = ConsistencyCheckLibrary.GenerateConsistencyStatistics(Globals.TemporaryFilesPath + tempDatabaseFileName, surveillanceProgram);

            //Generate data validity Excel report
            GenerateExcelReport(prilaLia_ReportFilePath, prilaLia_ReportFileName, MissingMandatoryDataValidations, validityValidations, consistencyValidations);
        }

        /// <summary>
        /// Modifies temporary database as required to remove any invalid information
        /// </summary>
        /// <param name="tempDatabaseFileName">temporary interpreted data file to be modified</param>
        public static Tuple<int, int> SuppressInvalidData(string tempDatabaseFileName, string surveillanceProgram)
        {
            // The three deletes run one after another on the same file. A row removed by an
            // earlier step no longer exists for a later step, so each deleted row is counted once
            // in the sum. Inside each library the per-field deletes also run in sequence. A row
            // with two empty mandatory fields is removed by the first field's DELETE, and the
            // second DELETE no longer sees it.
            int rowsRemoved = MissingMandatoryDataCheckLibrary.SuppressMissingMandatoryData(Globals.TemporaryFilesPath + tempDatabaseFileName)
                              + ValidityCheckLibrary.SuppressInvalidData(Globals.TemporaryFilesPath + tempDatabaseFileName)
                              + ConsistencyCheckLibrary.SuppressInconsistentData(Globals.TemporaryFilesPath + tempDatabaseFileName, surveillanceProgram);
            // Counted after all deletes, so this is the number of rows that remain. Example: a
            // table of 100 rows that loses 7 missing, 3 invalid and 2 inconsistent rows gives
            // rowsRemoved 12 and recordCount 88.
            int recordCount = GetRecordCount(Globals.TemporaryFilesPath + tempDatabaseFileName);
            
            // Item1 is the number of rows deleted and Item2 the number of rows left. Because no
            // row is counted twice, the two add up to the row count before suppression, as long as
            // nothing else writes to the table in between.
            return new Tuple<int, int>(rowsRemoved, recordCount);
        }

        /// <summary>
        /// Generates an Excel report containing summaries of data validity tests
        /// </summary>
        /// <param name="reportFilePath">Folder to write Excel report</param>
        /// <param name="reportFileName">File name for Excel report</param>
        /// <param name="missingMandatoryDataIssues">List of missing mandatory data issues</param>
        /// <param name="validityIssues">List of validity issues</param>
        /// <param name="consistencyIssues">List of consistency issues</param>
        private static void GenerateExcelReport(string reportFilePath,
                                                string reportFileName,
                                                List<MessageAndData> missingMandatoryDataIssues,
                                                List<MessageAndData> validityIssues,
                                                List<MessageAndData> consistencyIssues)
        {
            // Declared outside the try so the finally block can reach it. If opening the workbook
            // throws, it stays null, the finally block skips saving and disposing, and the
            // exception propagates.
            ExcelPackage xlWB = null;
            try
            {
                bool newFile = true;
                // Opens or creates the workbook named reportFileName in
                // Globals.s_applicationOutputPathCurrent. The save in the finally block writes it
                // to reportFilePath under the same name.
                xlWB = modExcelRoutines.ExcelCreateOrOpenWorkbook(Globals.s_applicationOutputPathCurrent, reportFileName, true, out newFile);
                // Sheet position, shown as the "n - " prefix of each sheet name and raised after
                // every sheet added. Example: with only missing-data and consistency issues, the
                // sheets are numbered 1 and 2 for missing data and 3 and 4 for consistency, with
                // no gap where validity would have been.
                int currentSheetNumber = 1;
                // Each list has already dropped checks with zero rows. Any() is therefore true
                // only when that category has at least one failing check, and the pass sheet
                // appears only when all three categories are clean.
                if (missingMandatoryDataIssues.Any() || validityIssues.Any() || consistencyIssues.Any())
                {
                    // The summary sheet always comes before its details sheet, so within a
                    // category the summary gets the lower number.
                    if (missingMandatoryDataIssues.Any())
                    {
                        // Adds the missing-data summary sheet under the current number, which is 1
                        // here because this category is always handled first.
                        DataCheckAndMonitoringReport.MissingMandatoryDataCheckLibrary.AddSummarySheet(xlWB, missingMandatoryDataIssues, currentSheetNumber);
                        currentSheetNumber++;
                        DataCheckAndMonitoringReport.MissingMandatoryDataCheckLibrary.AddDetailsSheet(xlWB, missingMandatoryDataIssues, currentSheetNumber);
                        currentSheetNumber++;
                    }
                    // Validity sheets follow any missing-data sheets. Their numbers depend on
                    // whether the previous block added two sheets.
                    if (validityIssues.Any())
                    {
                        DataCheckAndMonitoringReport.ValidityCheckLibrary.AddSummarySheet(xlWB, validityIssues, currentSheetNumber);
                        currentSheetNumber++;
                        DataCheckAndMonitoringReport.ValidityCheckLibrary.AddDetailsSheet(xlWB, validityIssues, currentSheetNumber);
                        currentSheetNumber++;
                    }
                    // The consistency block is last, so no increment follows its details sheet.
                    // Adding another category after it would need the counter raised here as well.
                    if (consistencyIssues.Any())
                    {
                        DataCheckAndMonitoringReport.ConsistencyCheckLibrary.AddSummarySheet(xlWB, consistencyIssues, currentSheetNumber);
                        currentSheetNumber++;
                        DataCheckAndMonitoringReport.ConsistencyCheckLibrary.AddDetailsSheet(xlWB, consistencyIssues, currentSheetNumber);
                    }
                }
                else
                {
                    // No category had issues, so a single pass sheet is written, numbered 1.
                    DataCheckAndMonitoringReport.NoIssuesToReport(xlWB, currentSheetNumber);
                }                 
            }
            finally
            {
                // Runs even if building a sheet throws partway. The sheets added so far are saved,
                // and the package is released before the exception continues.
                if (xlWB != null)
                {
                    // Must come before Dispose, because saving needs the live package.
                    modExcelRoutines.ExcelSaveFile(xlWB, reportFilePath, reportFileName);
                    xlWB.Dispose();
                    // The prompt to open the file is skipped in batch mode, so unattended runs do
                    // not wait for input. The path is built from the same folder and name used for
                    // the save.
                    if (!Globals.s_batchMode)
                    {
                        modExcelRoutines.AskOpenExcelFile(Path.Combine(reportFilePath, reportFileName));
                    }
                }
            }
        }

        /// <summary>
        /// Writes the one sheet used when every check passed. Its name follows the same "n - title"
        /// pattern as the issue sheets.
        /// </summary>
        private static void NoIssuesToReport(ExcelPackage wb, int currentSheetNumber)
        {
            // Example: with currentSheetNumber 1 the sheet is named "1 - " followed by the
            // AnalysisSummary resource text.
            string missingDataSheetName = string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.AnalysisSummary);
            ExcelWorksheet missingDataSheet = modExcelRoutines.ExcelAddWorksheet(wb, missingDataSheetName, true);
            int excelRowIndex = 1;
            // Writes the bold pass message to the first row of column 1.
            modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.TheDataFileHasPassedAllDataQualityChecks, isBold: true);
            // Dimension is null while a sheet has no cells, so AutoFitColumns runs only after
            // something has been written.
            if (missingDataSheet.Dimension != null)
            {
                missingDataSheet.Cells[missingDataSheet.Dimension.Address].AutoFitColumns();
            }
        }

        #region Helper functions

        /// <summary>
        /// Takes a full path; SuppressInvalidData has already added Globals.TemporaryFilesPath.
        /// </summary>
        private static int GetRecordCount(string tempDatabaseFileName)
        {
            using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
            {
                connection.Open();
                // COUNT(1) counts every row of the temporary table, whatever the column values.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT COUNT(1) FROM [{Constants.ModelB_TempTableName}]", connection))
                {
                    // The scalar goes through NullSafeLong before Convert.ToInt32 narrows it to
                    // int. Convert.ToInt32 throws OverflowException for a count above
                    // int.MaxValue.
                    return Convert.ToInt32(DatabaseHelper.NullSafeLong(command.ExecuteScalar()));
                }
            }
        }

        #endregion
        /// <summary>
        /// Finds rows whose coded values are present in the code tables but are not allowed for the
        /// selected surveillance program. It also finds count columns that must be zero under a
        /// given interpretation criteria code. Unrecognised codes are left to ValidityCheckLibrary,
        /// because these queries require the code to be found in the map table. Every public method
        /// opens its own connection and attaches the code database before querying.
        /// </summary>
        public class ConsistencyCheckLibrary
        {
            #region Class-level Variables

            /// <summary>
            /// Used as the schema name in ATTACH and as the prefix in
            /// [Codes].[&lt;CALNEVIO_Name&gt;_Map] inside the queries. The attachment belongs to a
            /// single connection, so each method that opens a connection attaches again.
            /// </summary>
            private static readonly string s_codesDatabaseAlias = "Codes";

            /// <summary>
            /// Fields for which there are specific surveillance program restrictions on their contents
            /// </summary>
            private static List<ExportDataFieldMap> FieldsWithSurveillanceProgramRestrictions { get; set; } =
                new List<ExportDataFieldMap>(capacity: 4) //Including this hard-coded list for readibility rather than adding useless property values in DataFields.cs
                { DataFields.SPECIMEN, 
                  DataFields.ORIGIN, 
                  DataFields.SPECIES, 
                  DataFields.MICROORG };

            /// <summary>
            /// Set for which there are logical consistencies for the interpretation criteria and the wild/non-wild values)
            /// </summary>
            private static List<Tuple<string, List<string>>> MismatchedInterpretationSets { get; set; } =
                new List<Tuple<string, List<string>>>(capacity: 2)
                {
                    new Tuple<string, List<string>>(Constants.ClinicalBreakpointsCode,
                                                    new List<string>(capacity: 2)
                                                    {
                                                        DataFields.SpecialFields.Model_B_Only.WILD.Export_Name,
                                                        DataFields.SpecialFields.Model_B_Only.NON_WILD.Export_Name
                                                    }),
                    new Tuple<string, List<string>>(Constants.ECOFF_Code,
                                                    new List<string>(capacity: 3)
                                                    {
                                                        DataFields.SpecialFields.Model_B_Only.S.Export_Name,
                                                        DataFields.SpecialFields.Model_B_Only.I.Export_Name,
                                                        DataFields.SpecialFields.Model_B_Only.R.Export_Name
                                                    })
                };

            #endregion
            #region Public functions

            /// <summary>
            /// Determines number and types of inconsistent data
            /// </summary>
            /// <param name="tempDatabaseFileName">temporary file database</param>
            /// <param name="surveillanceProgram">surveillance program</param>        
            /// <returns>Statistics of invalid field values in the dataset incl. field name, reason for invalidity, and frequency</returns>
            protected internal static List<MessageAndData> GenerateConsistencyStatistics(string tempDatabaseFileName, string surveillanceProgram)
            {
                // Replaced by the list returned from TableDrivenDataFields once the code database
                // is attached.
                List<MessageAndData> toReturn = new List<MessageAndData>();
                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    connection.Open();
                    // Has to come before any query that names [Codes], or SQLite reports an
                    // unknown table. The attachment ends when the using block closes the
                    // connection.
                    SQLite_Database.AttachDatabase(connection, Globals.s_applicationCodePath + Constants.PrilaLia_Code_Database, s_codesDatabaseAlias);

                    //Field consistency checks based on surveillance program
                    toReturn = TableDrivenDataFields(connection, surveillanceProgram);

                    //Interpretation criteria and statistical consistency checks
                    toReturn.AddRange(CheckForInterpretationCriteriaAndStatisticConsistency(connection));
                }

                // The two steps produce one entry for each of the four program-restricted fields
                // and five interpretation entries, two under the clinical breakpoints code and
                // three under the ECOFF code, so up to nine entries. Only entries with at least
                // one matching row are kept.
                return toReturn.Where(l => l.Data.Rows.Count > 0).ToList();
            }

            /// <summary>
            /// Removes any rows that contain logical data errors or inconsistencies
            /// </summary>
            /// <param name="tempDatabaseFileName">temporary raw data file to be modified</param>
            /// <param name="surveillanceProgram">surveillance program</param>        
            protected internal static int SuppressInconsistentData(string tempDatabaseFileName, string surveillanceProgram)
            {
                // Opens a connection and attaches the code database, as the statistics method
                // does, because the delete subqueries read the map tables.
                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    connection.Open();
                    SQLite_Database.AttachDatabase(connection, Globals.s_applicationCodePath + Constants.PrilaLia_Code_Database, s_codesDatabaseAlias);

                    // Program-based deletes run first and interpretation deletes second. Rows
                    // removed by the first step are not counted again by the second.
                    return SuppressTableDrivenDataFields(connection, surveillanceProgram)
                           + SuppressInterpretationCriteriaAndStatisticInconsistency(connection);
                }
            }

            #endregion Public functions
            #region Excel reporting

            /// <summary>
            /// Adds a worksheet containing summary statistics for data consistency issues that were detected
            /// </summary>
            /// <param name="wb">Excel workbook reference</param>
            /// <param name="consistencyData">list of MessageAndData object instances representing each type of data consistency issue</param>
            /// <param name="currentSheetNumber">The place of the current sheet in the Excel file</param>
            protected internal static void AddSummarySheet(ExcelPackage wb,
                                                           List<MessageAndData> consistencyData,
                                                           int currentSheetNumber)
            {
                // The name is "n - " followed by the ConsistencySummary resource text, with n
                // taken from GenerateExcelReport's counter.
                string missingDataSheetName = string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.ConsistencySummary);
                ExcelWorksheet missingDataSheet = modExcelRoutines.ExcelAddWorksheet(wb, missingDataSheetName, true);
                int excelRowIndex = 1;
                // Writes the header row in row 1, columns 1 to 3. The loop below uses
                // excelRowIndex - 1 as the zero-based array row, so it expects excelRowIndex to
                // still be 1 after these header calls.
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.Message, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 2, TorroTec_Resources.Resources.DataField, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 3, TorroTec_Resources.Resources.Number, isBold: true);

                // Issue types with the most rows come first. Ties are broken by message and then
                // by field name. Example: counts 5, 12 and 5 give the 12 first, then the two 5s in
                // message order.
                IOrderedEnumerable<MessageAndData> processedData = consistencyData
                                                                .OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);

                // One report row per issue type, so the array has r rows and three columns:
                // message, field label and count.
                int r = processedData.Count();
                object[,] missingDataReportArray = new object[r, 3];
                foreach (MessageAndData ValidationData in processedData)
                {
                    missingDataReportArray[excelRowIndex - 1, 0] = ValidationData.Message;
                    missingDataReportArray[excelRowIndex - 1, 1] = ValidationData.FieldName;
                    // The count is the number of rows in the DataTable. Those rows come from
                    // SELECT DISTINCT over ten context columns, so the count is distinct
                    // combinations, not raw records. Example: 40 records that share all ten
                    // context values and fail the same check count as 1.
                    missingDataReportArray[excelRowIndex - 1, 2] = ValidationData.Data.Rows.Count.ToInvariant();
                    excelRowIndex++;
                }
                // With no entries, no data is written and no AutoFilter is set, so a zero-row
                // range is never created.
                if (r > 0)
                {
                    // Writes the whole array in one assignment starting at row 2, below the
                    // header. Example: r = 4 fills A2:C5, and the filter covers A1:C5 including
                    // the header.
                    missingDataSheet.Cells[2, 1, r + 1, 3].Value = missingDataReportArray;
                    missingDataSheet.Cells[1, 1, r + 1, 3].AutoFilter = true;
                }
                // Autofit runs only when the sheet has cells, since Dimension is null on an empty
                // sheet.
                if (missingDataSheet.Dimension != null)
                {
                    missingDataSheet.Cells[missingDataSheet.Dimension.Address].AutoFitColumns();
                }
            } //AddSummarySheet
            /// <summary>
            /// Adds a worksheet containing details of the specific data consistency issues and rows of data where the problems occurred
            /// </summary>
            /// <param name="wb">Excel workbook reference</param>
            /// <param name="consistencyData">list of MessageAndData object instances representing each type of data consistency issue</param>
            /// <param name="currentSheetNumber">The place of the current sheet in the Excel file</param>
            protected internal static void AddDetailsSheet(ExcelPackage wb,
                                                           List<MessageAndData> consistencyData,
                                                           int currentSheetNumber)
            {
                // Same naming as the summary sheet, using the ConsistencyDetails resource text.
                string missingDataSheetName = string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.ConsistencyDetails);
                ExcelWorksheet missingDataSheet = modExcelRoutines.ExcelAddWorksheet(wb, missingDataSheetName, true);
                int excelRowIndex = 1;
                // Columns 1 and 2 hold the message and the field label. Columns 3 to 12 list the
                // ten context fields in the same order as the SELECT lists in the check queries,
                // because array column k + 2 takes DataTable column k.
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.Message, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 2, TorroTec_Resources.Resources.DataField, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 3, DataFields.ORIGIN.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 4, DataFields.SPECIES.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 5, DataFields.SPECIES_SCALE.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 6, DataFields.SPECIES_PROD.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 7, DataFields.MARKET_CAT.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 8, DataFields.REASON.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 9, DataFields.SPECIMEN.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 10, DataFields.MICROORG.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 11, DataFields.MICROORG_SEROTYPE.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 12, DataFields.RES_PHENOTYPE.Export_Name, isBold: true);

                // Same ordering as the summary sheet, so the blocks of detail rows appear in the
                // same order as the summary lines.
                IOrderedEnumerable<MessageAndData> processedData = consistencyData
                                                                .OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                // One sheet row for every DataTable row across all issue types. Example: issue
                // types with 3 and 2 rows give r = 5.
                int r = processedData.Sum(md => md.Data.Rows.Count);
                object[,] missingDataReportArray = new object[r, 12];
                foreach (MessageAndData ValidationData in processedData)
                {
                    // Copies every row of this issue's table, repeating the message and field
                    // label on each line so the AutoFilter can select one issue.
                    for (int row_i = 0; row_i <= ValidationData.Data.Rows.Count - 1; row_i++)
                    {
                        missingDataReportArray[excelRowIndex - 1, 0] = ValidationData.Message;
                        missingDataReportArray[excelRowIndex - 1, 1] = ValidationData.FieldName;
                        // The origin value is copied as a plain string, while columns 1 to 9 have
                        // an apostrophe added in front. A NULL context value arrives as DBNull,
                        // whose ToString is empty, so it becomes an empty cell or just the
                        // apostrophe.
                        missingDataReportArray[excelRowIndex - 1, 2] = ValidationData.Data.Rows[row_i][0].ToString();
                        missingDataReportArray[excelRowIndex - 1, 3] = "'" + ValidationData.Data.Rows[row_i][1].ToString();
                        missingDataReportArray[excelRowIndex - 1, 4] = "'" + ValidationData.Data.Rows[row_i][2].ToString();
                        missingDataReportArray[excelRowIndex - 1, 5] = "'" + ValidationData.Data.Rows[row_i][3].ToString();
                        missingDataReportArray[excelRowIndex - 1, 6] = "'" + ValidationData.Data.Rows[row_i][4].ToString();
                        missingDataReportArray[excelRowIndex - 1, 7] = "'" + ValidationData.Data.Rows[row_i][5].ToString();
                        missingDataReportArray[excelRowIndex - 1, 8] = "'" + ValidationData.Data.Rows[row_i][6].ToString();
                        missingDataReportArray[excelRowIndex - 1, 9] = "'" + ValidationData.Data.Rows[row_i][7].ToString();
                        missingDataReportArray[excelRowIndex - 1, 10] = "'" + ValidationData.Data.Rows[row_i][8].ToString();
                        missingDataReportArray[excelRowIndex - 1, 11] = "'" + ValidationData.Data.Rows[row_i][9].ToString();
                        excelRowIndex++;
                    }
                }

                // Skips the write when no rows exist. Otherwise the block fills A2 to column 12 of
                // row r + 1 and filters from the header down.
                if (r > 0)
                {
                    missingDataSheet.Cells[2, 1, r + 1, 12].Value = missingDataReportArray;
                    missingDataSheet.Cells[1, 1, r + 1, 12].AutoFilter = true;
                }
                if (missingDataSheet.Dimension != null)
                {
                    missingDataSheet.Cells[missingDataSheet.Dimension.Address].AutoFitColumns();
                }
            }

            #endregion Excel reporting
            #region Private functions, Statistics

            /// <summary>
            /// Checks for cases where the surveillance data does not match expectations based on the surveillance program
            /// </summary>
            /// <param name="connection">SQLite database connection</param>
            /// <param name="surveillanceProgram">surveillance program</param>        
            /// <returns>List of MessageAndData object instances representing each type of surveillance program data consistency issue</returns>
            private static List<MessageAndData> TableDrivenDataFields(SQLiteConnection connection, string surveillanceProgram)
            {
                // Receives one entry per program-restricted field, even when nothing matched.
                // Empty entries are removed later by GenerateConsistencyStatistics.
                List<MessageAndData> missingDataValidations = new List<MessageAndData>();

                // Walks the four fields SPECIMEN, ORIGIN, SPECIES and MICROORG. Each is checked
                // against the column named after the surveillance program in its own map table.
                foreach (ExportDataFieldMap dataField in FieldsWithSurveillanceProgramRestrictions)
                {
                    System.Data.DataTable dtInvalidValues = CompareFieldWithSurveillanceProgram(connection, dataField, surveillanceProgram);

                    // The field label joins the field's export name and the program with " + ", so
                    // one label names both sides of the conflict.
                    missingDataValidations.Add(new MessageAndData(TorroTec_Resources.Resources.TheDataValueIsNotValidForTheChosenSurveillanceProgram,
                                                                  dtInvalidValues,
                                                                  dataField.Export_Name + " + " + surveillanceProgram));
                }

                return missingDataValidations;
            }
            /// <summary>
            /// Deletes, field by field, the same rows that TableDrivenDataFields reports, and adds
            /// up the number of rows removed.
            /// </summary>
            private static int SuppressTableDrivenDataFields(SQLiteConnection connection, string surveillanceProgram)
            {
                int rowsRemoved = 0;
                foreach (ExportDataFieldMap dataField in FieldsWithSurveillanceProgramRestrictions)
                {
                    rowsRemoved += SuppressOnFieldWithSurveillanceProgramInconsistency(connection, dataField, surveillanceProgram);
                }
                return rowsRemoved;
            }

            /// <summary>
            /// Checks for cases where the interpretation criteria does not match a logical assumption (e.g., data is considered as wild but still gets a non-wildtype category assigned by criteria)
            /// </summary>
            /// <param name="connection">SQLite database connection</param>
            /// <returns>List of MessageAndData object instances representing each type of interpretation criteria and statistical consistency issue</returns>
            private static List<MessageAndData> CheckForInterpretationCriteriaAndStatisticConsistency(SQLiteConnection connection)
            {
                List<MessageAndData> dataValidations = new List<MessageAndData>();
                foreach (Tuple<string, List<string>> interpretationSet in MismatchedInterpretationSets)
                {
                    foreach (string columnName in interpretationSet.Item2)
                    {
                        // Item1 is the interpretation criteria code to match, and columnName is a
                        // count column that must be zero for that code.
                        System.Data.DataTable mismatchedValues = CheckForNonZeroValues(connection, interpretationSet.Item1, columnName);
                        // The label names the column and the criteria that rules it out, in the
                        // form "<column> (<INT_CRITERIA export name> = <code>)".
                        dataValidations.Add(new MessageAndData(TorroTec_Resources.Resources.TheDataFieldMustBeEqualToZeroBecauseItIsNotValidForTheCurrentInterpretationCriteria,
                                                               mismatchedValues, columnName + " (" + DataFields.SpecialFields.INT_CRITERIA.Export_Name + " = " + interpretationSet.Item1 + ")"));
                    }
                }
                return dataValidations;
            }
            /// <summary>
            /// Runs the matching DELETE for each of the five column and criteria pairs, in the same
            /// order as the check, and sums the rows removed.
            /// </summary>
            private static int SuppressInterpretationCriteriaAndStatisticInconsistency(SQLiteConnection connection)
            {
                int rowsRemoved = 0;
                foreach (Tuple<string, List<string>> interpretationSet in MismatchedInterpretationSets)
                {
                    foreach (string columnName in interpretationSet.Item2)
                    {
                        rowsRemoved += SuppressNonZeroValues(connection, interpretationSet.Item1, columnName);
                    }
                }
                return rowsRemoved;
            }

            #endregion Private functions, Statistics
            #region Private functions, Individual checks

            /// <summary>
            /// Identifies rows of data with values not in the approved list based on surveillance program
            /// </summary>
            /// <param name="connection">SQLite database connection</param>
            /// <param name="dataField">The data field to assess</param>
            /// <param name="surveillanceProgram">The selected surveillance program</param>
            /// <returns>Data table containing rows of data that include the an unapproved tested compound for the dataset surveillance program</returns>
            private static System.Data.DataTable CompareFieldWithSurveillanceProgram(SQLiteConnection connection,
                                                                                     ExportDataFieldMap dataField, 
                                                                                     string surveillanceProgram)
            {
                // The LEFT JOIN finds the map row for the value. A row is flagged only when the
                // value is not blank, a map row exists, and that map row's column named after the
                // surveillance program is NULL. Codes missing from the map are handled by the
                // validity check. Any ']' in the program name is doubled so it stays inside the
                // bracket-quoted column name. DISTINCT keeps one row per combination of the ten
                // context columns.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT I.[{DataFields.ORIGIN.Export_Name}], I.[{DataFields.SPECIES.Export_Name}], I.[{DataFields.SPECIES_SCALE.Export_Name}], I.[{DataFields.SPECIES_PROD.Export_Name}], I.[{DataFields.MARKET_CAT.Export_Name}], I.[{DataFields.REASON.Export_Name}], I.[{DataFields.SPECIMEN.Export_Name}], I.[{DataFields.MICROORG.Export_Name}], I.[{DataFields.MICROORG_SEROTYPE.Export_Name}], I.[{DataFields.RES_PHENOTYPE.Export_Name}] " +
                                                                $"FROM [{Constants.ModelB_TempTableName}] I LEFT JOIN [{s_codesDatabaseAlias}].[{dataField.CALNEVIO_Name}_Map] C " +
                                                                $" ON I.[{dataField.Export_Name}] = C.[{Constants.CodeFieldName}] " +
                                                                $"WHERE coalesce(I.[{dataField.Export_Name}], @emptyString) <> @emptyString AND C.[{Constants.CodeFieldName}] IS NOT NULL AND C.[{surveillanceProgram?.Replace("]", "]]")}] IS NULL",
                                                                connection))
                    {
                        // NULL and empty values are both treated as blank by comparing
                        // COALESCE(value, '') with this parameter.
                        command.Parameters.AddWithValue("@emptyString", string.Empty);
                        return SQLite_Database.GetDataTableFromCommand(command);
                    }
            }

            /// <summary>
            /// Deletes the rows CompareFieldWithSurveillanceProgram reports for a field and returns
            /// how many were removed.
            /// </summary>
            private static int SuppressOnFieldWithSurveillanceProgramInconsistency(SQLiteConnection connection, ExportDataFieldMap dataField, string surveillanceProgram)
            {
                // The EXISTS subquery checks the same two conditions as the join in
                // CompareFieldWithSurveillanceProgram: the code is in the map table, and its
                // program column is NULL.
                using (SQLiteCommand command = new SQLiteCommand($"DELETE FROM [{Constants.ModelB_TempTableName}] WHERE coalesce([{dataField.Export_Name}], @emptyString) <> @emptyString AND EXISTS (SELECT 1 FROM [{s_codesDatabaseAlias}].[{dataField.CALNEVIO_Name}_Map] C WHERE [{dataField.Export_Name}] = C.[{Constants.CodeFieldName}] AND C.[{surveillanceProgram?.Replace("]", "]]")}] IS NULL)",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    // ExecuteNonQuery returns the number of rows deleted, which feeds the running
                    // total in SuppressTableDrivenDataFields.
                    return command.ExecuteNonQuery();
                }
            }

            /// <summary>
            /// Returns a data table containing unexpected non-zero values for an interpretation criteria associated column
            /// </summary>
            /// <param name="connection">SQLite database connection</param>
            /// <param name="interpretationCriteria">Database code for the interpretation criteria</param>
            /// <param name="columnName">Database column name for the field of interest</param>
            /// <returns>SQLite table containing all rows of data with non-zero non-null values in the field of interest despite a criteria that should exclude those rows</returns>
            private static System.Data.DataTable CheckForNonZeroValues(SQLiteConnection connection,
                                                                       string interpretationCriteria,
                                                                       string columnName)
            {
                // Filters on rows whose interpretation criteria equals the given code and whose
                // column is not blank. The column must also cast to an integer that is not NULL
                // and not zero. Example: under the clinical breakpoints code, WILD = '3' is
                // flagged and WILD = '0' is not.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT [{DataFields.ORIGIN.Export_Name}], [{DataFields.SPECIES.Export_Name}], [{DataFields.SPECIES_SCALE.Export_Name}], [{DataFields.SPECIES_PROD.Export_Name}], [{DataFields.MARKET_CAT.Export_Name}], [{DataFields.REASON.Export_Name}], [{DataFields.SPECIMEN.Export_Name}], [{DataFields.MICROORG.Export_Name}], [{DataFields.MICROORG_SEROTYPE.Export_Name}], [{DataFields.RES_PHENOTYPE.Export_Name}] " +
                                                                $"FROM [{Constants.ModelB_TempTableName}] WHERE [{DataFields.SpecialFields.INT_CRITERIA.Export_Name}] = @criteriaCode AND coalesce([{columnName}], @emptyString) <> @emptyString AND CAST([{columnName}] AS INTEGER) IS NOT NULL AND CAST([{columnName}] AS INTEGER) <> @zero",
                                                                connection))
                {
                    // The criteria code is compared as a string parameter, while @zero is bound as
                    // the integer 0 for the comparison with the integer cast.
                    command.Parameters.AddWithValue("@criteriaCode", interpretationCriteria);
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    command.Parameters.AddWithValue("@zero", 0);
                    return SQLite_Database.GetDataTableFromCommand(command);
                }
            }

            /// <summary>
            /// Uses the same WHERE clause as CheckForNonZeroValues, so it deletes exactly the rows
            /// that check would report. It returns the number of rows deleted.
            /// </summary>
            private static int SuppressNonZeroValues(SQLiteConnection connection, string interpretationCriteria, string columnName)
            {
                using (SQLiteCommand command = new SQLiteCommand($"DELETE FROM [{Constants.ModelB_TempTableName}] WHERE [{DataFields.SpecialFields.INT_CRITERIA.Export_Name}] = @criteriaCode AND coalesce([{columnName}], @emptyString) <> @emptyString AND CAST([{columnName}] AS INTEGER) IS NOT NULL AND CAST([{columnName}] AS INTEGER) <> @zero",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@criteriaCode", interpretationCriteria);
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    command.Parameters.AddWithValue("@zero", 0);
                    return command.ExecuteNonQuery();
                }
            }
            #endregion Private functions, Individual checks
        }

        /// <summary>
        /// Finds rows where any of sixteen required fields is NULL or an empty string. No code
        /// database is needed, so nothing is attached. The statistics method and the suppress
        /// method loop over the same MandatoryDataFields list.
        /// </summary>
        public class MissingMandatoryDataCheckLibrary
        {
            #region Class-level Variables

            /// <summary>
            /// List of the fields that must contain at least one character
            /// </summary>
            private static List<string> MandatoryDataFields { get; set; } =
                new List<string>(capacity: 16) {
                    DataFields.ORIGIN.Export_Name,
                    DataFields.SPECIES.Export_Name,
                    DataFields.SPECIMEN.Export_Name,
                    DataFields.MICROORG.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.ANTIBIOTIC.Export_Name,
                    DataFields.SpecialFields.GUIDELINE.Export_Name,
                    DataFields.SpecialFields.GUIDELINE_VERSION.Export_Name,
                    DataFields.SpecialFields.MET_AST.Export_Name,
                    DataFields.SpecialFields.INT_CRITERIA.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.S.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.I.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.R.Export_Name, 
                    DataFields.SpecialFields.Model_B_Only.WILD.Export_Name, 
                    DataFields.SpecialFields.Model_B_Only.NON_WILD.Export_Name, 
                    DataFields.SpecialFields.Model_B_Only.UNK_NO_AST.Export_Name, 
                    DataFields.SpecialFields.Model_B_Only.UNK_NO_BP.Export_Name,
                };
            #endregion

            #region Public functions
            /// <summary>
            /// Determines number of missing mandatory data fields
            /// </summary>
            /// <param name="tempDatabaseFileName">temporary file database</param>
            /// <returns>Statistics of invalid field values in the dataset incl. field name, reason for invalidity, and frequency</returns>
            protected internal static List<MessageAndData> GenerateMissingMandatoryDataStatistics(string tempDatabaseFileName)
            {
                // Filled by CheckForMissingMandatoryData inside the using block and filtered after
                // the connection is closed.
                List<MessageAndData> toReturn;
                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    connection.Open();
                    toReturn = CheckForMissingMandatoryData(connection);
                }
                // Drops fields with no missing values, so at most sixteen entries remain, one per
                // field that has a gap.
                return toReturn.Where(l => l.Data.Rows.Count > 0).ToList();
            }

            /// <summary>
            /// Removes any rows that contain missing mandatory data
            /// </summary>
            /// <param name="tempDatabaseFileName">temporary raw data file to be modified</param>
            protected internal static int SuppressMissingMandatoryData(string tempDatabaseFileName)
            {
                // Opens a plain connection, since the missing-value checks never read the code
                // tables.
                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    connection.Open();
                    // Calls the private overload that takes the open connection and returns the
                    // total number of rows deleted across all mandatory fields.
                    return SuppressMissingMandatoryData(connection);
                }
            }

            #endregion Public functions
            #region Excel reporting

            /// <summary>
            /// Adds a worksheet containing summary statistics for missing data issues that were detected
            /// </summary>
            /// <param name="wb">Excel workbook reference</param>
            /// <param name="validityData">list of MessageAndData object instances representing each type of missing data issue</param>
            /// <param name="currentSheetNumber">The place of the current sheet in the Excel file</param>
            protected internal static void AddSummarySheet(ExcelPackage wb,
                                                           List<MessageAndData> validityData,
                                                           int currentSheetNumber)
            {
                // Builds the same three-column summary layout as the consistency summary, with
                // MissingDataSummary in the sheet name.
                string missingDataSheetName = string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.MissingDataSummary);
                ExcelWorksheet missingDataSheet = modExcelRoutines.ExcelAddWorksheet(wb, missingDataSheetName, true);
                int excelRowIndex = 1;
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.Message, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 2, TorroTec_Resources.Resources.DataField, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 3, TorroTec_Resources.Resources.Number, isBold: true);

                IOrderedEnumerable<MessageAndData> processedData = validityData
                                                                .OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);

                // Each entry here is one mandatory field, so r is the number of fields with at
                // least one gap.
                int r = processedData.Count();
                object[,] missingDataReportArray = new object[r, 3];
                foreach (MessageAndData ValidationData in processedData)
                {
                    missingDataReportArray[excelRowIndex - 1, 0] = ValidationData.Message;
                    missingDataReportArray[excelRowIndex - 1, 1] = ValidationData.FieldName;
                    // The number is distinct context combinations, not records. The context
                    // columns omit fields such as GUIDELINE, so records that differ only there
                    // collapse into one line.
                    missingDataReportArray[excelRowIndex - 1, 2] = ValidationData.Data.Rows.Count.ToInvariant();
                    excelRowIndex++;
                }
                if (r > 0)
                {
                    // Fills the rows under the header in one assignment. Example: three fields
                    // with gaps give A2:C4.
                    missingDataSheet.Cells[2, 1, r + 1, 3].Value = missingDataReportArray;
                    missingDataSheet.Cells[1, 1, r + 1, 3].AutoFilter = true;
                }
                if (missingDataSheet.Dimension != null)
                {
                    missingDataSheet.Cells[missingDataSheet.Dimension.Address].AutoFitColumns();
                }
            } //AddSummarySheet
            /// <summary>
            /// Adds a worksheet containing details of the specific data issues and rows of data where missing values occurred
            /// </summary>
            /// <param name="wb">Excel workbook reference</param>
            /// <param name="validityData">list of MessageAndData object instances representing each type of missing data issue</param>
            /// <param name="currentSheetNumber">The place of the current sheet in the Excel file</param>
            protected internal static void AddDetailsSheet(ExcelPackage wb,
                                                           List<MessageAndData> validityData,
                                                           int currentSheetNumber)
            {
                // Builds the same twelve-column details layout as the consistency details sheet,
                // named with MissingDataDetails.
                string missingDataSheetName = string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.MissingDataDetails);
                ExcelWorksheet missingDataSheet = modExcelRoutines.ExcelAddWorksheet(wb, missingDataSheetName, true);
                int excelRowIndex = 1;
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.Message, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 2, TorroTec_Resources.Resources.DataField, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 3, DataFields.ORIGIN.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 4, DataFields.SPECIES.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 5, DataFields.SPECIES_SCALE.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 6, DataFields.SPECIES_PROD.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 7, DataFields.MARKET_CAT.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 8, DataFields.REASON.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 9, DataFields.SPECIMEN.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 10, DataFields.MICROORG.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 11, DataFields.MICROORG_SEROTYPE.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 12, DataFields.RES_PHENOTYPE.Export_Name, isBold: true);

                IOrderedEnumerable<MessageAndData> processedData = validityData
                                                                .OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                // The total number of rows across all missing-field tables sets the array height.
                int r = processedData.Sum(md => md.Data.Rows.Count);
                object[,] missingDataReportArray = new object[r, 12];
                foreach (MessageAndData ValidationData in processedData)
                {
                    // One sheet row per distinct context row. The field label says which mandatory
                    // field was empty.
                    for (int row_i = 0; row_i <= ValidationData.Data.Rows.Count - 1; row_i++)
                    {
                        missingDataReportArray[excelRowIndex - 1, 0] = ValidationData.Message;
                        missingDataReportArray[excelRowIndex - 1, 1] = ValidationData.FieldName;
                        missingDataReportArray[excelRowIndex - 1, 2] = ValidationData.Data.Rows[row_i][0].ToString();
                        missingDataReportArray[excelRowIndex - 1, 3] = "'" + ValidationData.Data.Rows[row_i][1].ToString();
                        missingDataReportArray[excelRowIndex - 1, 4] = "'" + ValidationData.Data.Rows[row_i][2].ToString();
                        missingDataReportArray[excelRowIndex - 1, 5] = "'" + ValidationData.Data.Rows[row_i][3].ToString();
                        missingDataReportArray[excelRowIndex - 1, 6] = "'" + ValidationData.Data.Rows[row_i][4].ToString();
                        missingDataReportArray[excelRowIndex - 1, 7] = "'" + ValidationData.Data.Rows[row_i][5].ToString();
                        missingDataReportArray[excelRowIndex - 1, 8] = "'" + ValidationData.Data.Rows[row_i][6].ToString();
                        missingDataReportArray[excelRowIndex - 1, 9] = "'" + ValidationData.Data.Rows[row_i][7].ToString();
                        missingDataReportArray[excelRowIndex - 1, 10] = "'" + ValidationData.Data.Rows[row_i][8].ToString();
                        missingDataReportArray[excelRowIndex - 1, 11] = "'" + ValidationData.Data.Rows[row_i][9].ToString();
                        excelRowIndex++;
                    }
                }

                // Guards against an empty array before writing the data and setting the filter.
                if (r > 0)
                {
                    missingDataSheet.Cells[2, 1, r + 1, 12].Value = missingDataReportArray;
                    missingDataSheet.Cells[1, 1, r + 1, 12].AutoFilter = true;
                }
                if (missingDataSheet.Dimension != null)
                {
                    missingDataSheet.Cells[missingDataSheet.Dimension.Address].AutoFitColumns();
                }
            }

            #endregion Excel reporting
            #region Private functions, Statistics

            /// <summary>
            /// Checks for cases where the surveillance data contains missing mandatory data fields
            /// </summary>
            /// <param name="connection">SQLite database connection</param>
            /// <returns>List of MessageAndData object instances representing each mandatory field may be missing</returns>
            private static List<MessageAndData> CheckForMissingMandatoryData(SQLiteConnection connection)
            {
                // Builds one entry per mandatory field, in list order, before any filtering.
                List<MessageAndData> missingDataValidations = new List<MessageAndData>();

                //Identify missing values in each mandatory field
                foreach (string exportFieldName in MandatoryDataFields)
                {
                    // Returns the distinct context rows in which this field is NULL or empty.
                    System.Data.DataTable dtMissingValues = IdentifyMissingMandatoryValues(connection, exportFieldName);
                    
                    missingDataValidations.Add(new MessageAndData(TorroTec_Resources.Resources.ARequiredFieldIsMissing,
                                                                  dtMissingValues,
                                                                  exportFieldName));
                }
                return missingDataValidations;
            }
            /// <summary>
            /// Sums the rows deleted for each mandatory field. A row missing several fields is
            /// removed by the first matching DELETE and counted only there.
            /// </summary>
            private static int SuppressMissingMandatoryData(SQLiteConnection connection)
            {
                int rowsRemoved = 0;
                foreach (string exportFieldName in MandatoryDataFields)
                {
                    rowsRemoved += SuppressMissingMandatoryValueRows(connection, exportFieldName);
                }
                return rowsRemoved;
            }

            #endregion Private functions, Statistics
            #region Private functions, Individual checks

            private static System.Data.DataTable IdentifyMissingMandatoryValues(SQLiteConnection connection, string exportFieldName)
            {
                // COALESCE turns NULL into '' so one comparison catches both NULL and empty text.
                // A value of only spaces is not equal to '' and is not flagged.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT [{DataFields.ORIGIN.Export_Name}], [{DataFields.SPECIES.Export_Name}], [{DataFields.SPECIES_SCALE.Export_Name}], [{DataFields.SPECIES_PROD.Export_Name}], [{DataFields.MARKET_CAT.Export_Name}], [{DataFields.REASON.Export_Name}], [{DataFields.SPECIMEN.Export_Name}], [{DataFields.MICROORG.Export_Name}], [{DataFields.MICROORG_SEROTYPE.Export_Name}], [{DataFields.RES_PHENOTYPE.Export_Name}] FROM [{Constants.ModelB_TempTableName}] WHERE COALESCE([{exportFieldName}], @emptyString) = @emptyString",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    return SQLite_Database.GetDataTableFromCommand(command);
                }
            }

            private static int SuppressMissingMandatoryValueRows(SQLiteConnection connection, string exportFieldName)
            {
                // Uses the same blank test as IdentifyMissingMandatoryValues, so the deleted rows
                // are the rows that query reports.
                using (SQLiteCommand command = new SQLiteCommand($"DELETE FROM [{Constants.ModelB_TempTableName}] WHERE COALESCE([{exportFieldName}], @emptyString) = @emptyString",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    return command.ExecuteNonQuery();
                }
            }

            #endregion Private functions, Individual checks
        }

        /// <summary>
        /// Checks values without regard to the surveillance program. It covers coded fields that
        /// must appear in their map table, antibiotic codes that must appear in
        /// Constants.DrugCodeList, coordinates that must lie within a range, count fields that must
        /// be whole numbers of zero or more, and two decimal fields that must not be negative.
        /// Blank values are skipped by every check, because missing data is reported by
        /// MissingMandatoryDataCheckLibrary.
        /// </summary>
        public class ValidityCheckLibrary
        {
            #region Class-level Variables

            /// <summary>
            /// Alias for the attached code database. The lookup table for a field is
            /// Codes.&lt;CALNEVIO_Name&gt;_Map.
            /// </summary>
            private static readonly string s_codesDatabaseAlias = "Codes";

            /// <summary>
            /// List of all data fields that are validated based on a database of valid codes
            /// </summary>
             private static List<ExportDataFieldMap> TableDrivenFields { get; set; } = 
                new List<ExportDataFieldMap>(capacity: 13) //Including this hard-coded list for readibility rather than adding useless property values in DataFields.cs
                {
                    DataFields.ORIGIN,
                    DataFields.SPECIES,
                    DataFields.SPECIES_SCALE,
                    DataFields.SPECIES_PROD,
                    DataFields.MARKET_CAT,
                    DataFields.REASON,
                    DataFields.SPECIMEN,
                    DataFields.MICROORG,
                    DataFields.MICROORG_SEROTYPE,
                    DataFields.RES_PHENOTYPE,
                    DataFields.SpecialFields.GUIDELINE,
                    DataFields.SpecialFields.MET_AST,
                    DataFields.SpecialFields.INT_CRITERIA
                };

            /// <summary>
            /// List of all data fields that are geographic coordinates
            /// </summary>
            private static List<Tuple<ExportDataFieldMap, string, int>> CoordinateFields { get; set; } =
                new List<Tuple<ExportDataFieldMap, string, int>> (capacity: 2) //Including this hard-coded list for readibility rather than adding useless property values in DataFields.cs
                { new Tuple<ExportDataFieldMap, string, int>(DataFields.XCOORD, TorroTec_Resources.Resources.TheProvidedDataValueWasNotInTheExpectedRange, 180),
                  new Tuple<ExportDataFieldMap, string, int>(DataFields.YCOORD, TorroTec_Resources.Resources.TheProvidedDataValueWasNotInTheExpectedRange, 90)};

            /// <summary>
            /// List of all data fields that must be an integer >= 0
            /// </summary>
            private static List<string> PositiveIntegerFields { get; set; } =
                new List<string>(capacity: 10) //Including this hard-coded list for readibility rather than adding useless property values in DataFields.cs
                {
                    DataFields.SpecialFields.Model_B_Only.S.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.I.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.R.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.WILD.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.NON_WILD.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.UNK_NO_AST.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.UNK_NO_BP.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.N_SAMPLES.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.N_POSITIVE.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.N_AST.Export_Name
                };

            /// <summary>
            /// List of additional decimal number fields that must be >= 0
            /// </summary>
            private static List<string> OtherPositiveDecimalFields { get; set; } =
                new List<string>(capacity: 2) //Including this hard-coded list for readibility versus adding property values to DataFields.cs
                {
                    DataFields.SpecialFields.Model_B_Only.CONCG.Export_Name,
                    DataFields.SpecialFields.Model_B_Only.BREAKPOINT.Export_Name
                };
            #endregion

            #region Public functions
            /// <summary>
            /// Analyzes all values and determines exceptions (e.g. unexpected values)
            /// </summary>
            /// <param name="tempDatabaseFileName">temporary file database</param>
            /// <returns>Statistics of invalid field values in the dataset incl. field name, reason for invalidity, and frequency</returns>
            protected internal static List<MessageAndData> GenerateValidityStatistics(string tempDatabaseFileName)
            {
                // Filled by TableDrivenValidations and extended by the other checks while the code
                // database is attached.
                List<MessageAndData> toReturn;
                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    connection.Open();
                    // Required before TableDrivenValidations, whose joins read
                    // [Codes].[<CALNEVIO_Name>_Map]. The other checks do not use the attachment.
                    SQLite_Database.AttachDatabase(connection, Globals.s_applicationCodePath + Constants.PrilaLia_Code_Database, s_codesDatabaseAlias);

                    //Field Validity checks based on code lookup tables
                    toReturn = TableDrivenValidations(connection);

                    //Antibiotic Code checks based on code lookup tables
                    toReturn.AddRange(CheckForInvalidAntibioticCodes(connection));

                    //Coordinate checks 
                    toReturn.AddRange(CheckCoordinateFields(connection));

                    //Check fields that must be positive integer
                    toReturn.AddRange(CheckForInvalidIntegerFields(connection));

                    //Check for anomalous non-zero values for numeric fields with type decimal
                    toReturn.AddRange(CheckForOtherInvalidDecimalFields(connection));
                }
                // Gives thirteen code-table entries, one antibiotic entry, two coordinate entries,
                // ten integer entries and two decimal entries, twenty-eight in all before
                // filtering. Only entries with hits are kept.
                return toReturn.Where(l => l.Data.Rows.Count > 0).ToList();
            }

            /// <summary>
            /// Removes any rows that contain invalid data
            /// </summary>
            /// <param name="tempDatabaseFileName">temporary raw data file to be modified</param>
            protected internal static int SuppressInvalidData(string tempDatabaseFileName)
            {
                // Attaches the code database so the code-table delete can run its NOT IN subquery
                // against the map tables.
                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    connection.Open();
                    SQLite_Database.AttachDatabase(connection, Globals.s_applicationCodePath + Constants.PrilaLia_Code_Database, s_codesDatabaseAlias);

                    // Deletes in the same order as the statistics checks: codes, antibiotics,
                    // coordinates, integers, decimals. A row removed by one step is not counted
                    // again by a later one.
                    return SuppressTableDrivenViolations(connection)
                            + SuppressInvalidAntibioticCodes(connection)
                            + SuppressCoordinateViolations(connection)
                            + SuppressInvalidIntegerFields(connection)
                            + SuppressOtherInvalidDecimalFields(connection);
                }
            }

            #endregion Public functions
            #region Excel reporting

            /// <summary>
            /// Adds a worksheet containing summary statistics for data validity issues that were detected
            /// </summary>
            /// <param name="wb">Excel workbook reference</param>
            /// <param name="validityData">list of MessageAndData object instances representing each type of data validation issue</param>
            /// <param name="currentSheetNumber">The place of the current sheet in the Excel file</param>
            protected internal static void AddSummarySheet(ExcelPackage wb,
                                                           List<MessageAndData> validityData,
                                                           int currentSheetNumber)
            {
                // Same three-column summary layout, with ValidationSummary in the sheet name.
                string missingDataSheetName = string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.ValidationSummary);
                ExcelWorksheet missingDataSheet = modExcelRoutines.ExcelAddWorksheet(wb, missingDataSheetName, true);
                int excelRowIndex = 1;
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.Message, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 2, TorroTec_Resources.Resources.DataField, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 3, TorroTec_Resources.Resources.Number, isBold: true);

                IOrderedEnumerable<MessageAndData> processedData = validityData
                                                                .OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);

                // One line per failing check. In this library a check is a field, or for
                // coordinates a field with its range.
                int r = processedData.Count();
                object[,] missingDataReportArray = new object[r, 3];
                foreach (MessageAndData ValidationData in processedData)
                {
                    missingDataReportArray[excelRowIndex - 1, 0] = ValidationData.Message;
                    missingDataReportArray[excelRowIndex - 1, 1] = ValidationData.FieldName;
                    missingDataReportArray[excelRowIndex - 1, 2] = ValidationData.Data.Rows.Count.ToInvariant();
                    excelRowIndex++;
                }
                // Writes the data and sets the AutoFilter only when at least one check failed.
                if (r > 0)
                {
                    missingDataSheet.Cells[2, 1, r + 1, 3].Value = missingDataReportArray;
                    missingDataSheet.Cells[1, 1, r + 1, 3].AutoFilter = true;
                }
                if (missingDataSheet.Dimension != null)
                {
                    missingDataSheet.Cells[missingDataSheet.Dimension.Address].AutoFitColumns();
                }
            } //AddSummarySheet
            /// <summary>
            /// Adds a worksheet containing details of the specific data validity issues and rows of data where the problems occurred
            /// </summary>
            /// <param name="wb">Excel workbook reference</param>
            /// <param name="validityData">list of MessageAndData object instances representing each type of data validity issue</param>
            /// <param name="currentSheetNumber">The place of the current sheet in the Excel file</param>
            protected internal static void AddDetailsSheet(ExcelPackage wb,
                                                           List<MessageAndData> validityData,
                                                           int currentSheetNumber)
            {
                // Same twelve-column details layout, named with ValidationDetails.
                string missingDataSheetName = string.Format("{0} - {1}", currentSheetNumber, TorroTec_Resources.Resources.ValidationDetails);
                ExcelWorksheet missingDataSheet = modExcelRoutines.ExcelAddWorksheet(wb, missingDataSheetName, true);
                int excelRowIndex = 1;
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 1, TorroTec_Resources.Resources.Message, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 2, TorroTec_Resources.Resources.DataField, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 3, DataFields.ORIGIN.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 4, DataFields.SPECIES.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 5, DataFields.SPECIES_SCALE.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 6, DataFields.SPECIES_PROD.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 7, DataFields.MARKET_CAT.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 8, DataFields.REASON.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 9, DataFields.SPECIMEN.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 10, DataFields.MICROORG.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 11, DataFields.MICROORG_SEROTYPE.Export_Name, isBold: true);
                modExcelRoutines.ExcelSaveText(missingDataSheet, ref excelRowIndex, 0, 12, DataFields.RES_PHENOTYPE.Export_Name, isBold: true);

                IOrderedEnumerable<MessageAndData> processedData = validityData
                                                                .OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                // Sums the rows of all failing checks to size the array.
                int r = processedData.Sum(md => md.Data.Rows.Count);
                object[,] missingDataReportArray = new object[r, 12];
                foreach (MessageAndData ValidationData in processedData)
                {
                    // A context row that fails several checks appears once under each check.
                    for (int row_i = 0; row_i <= ValidationData.Data.Rows.Count - 1; row_i++)
                    {
                        missingDataReportArray[excelRowIndex - 1, 0] = ValidationData.Message;
                        missingDataReportArray[excelRowIndex - 1, 1] = ValidationData.FieldName;
                        missingDataReportArray[excelRowIndex - 1, 2] = ValidationData.Data.Rows[row_i][0].ToString();
                        missingDataReportArray[excelRowIndex - 1, 3] = "'" + ValidationData.Data.Rows[row_i][1].ToString();
                        missingDataReportArray[excelRowIndex - 1, 4] = "'" + ValidationData.Data.Rows[row_i][2].ToString();
                        missingDataReportArray[excelRowIndex - 1, 5] = "'" + ValidationData.Data.Rows[row_i][3].ToString();
                        missingDataReportArray[excelRowIndex - 1, 6] = "'" + ValidationData.Data.Rows[row_i][4].ToString();
                        missingDataReportArray[excelRowIndex - 1, 7] = "'" + ValidationData.Data.Rows[row_i][5].ToString();
                        missingDataReportArray[excelRowIndex - 1, 8] = "'" + ValidationData.Data.Rows[row_i][6].ToString();
                        missingDataReportArray[excelRowIndex - 1, 9] = "'" + ValidationData.Data.Rows[row_i][7].ToString();
                        missingDataReportArray[excelRowIndex - 1, 10] = "'" + ValidationData.Data.Rows[row_i][8].ToString();
                        missingDataReportArray[excelRowIndex - 1, 11] = "'" + ValidationData.Data.Rows[row_i][9].ToString();
                        excelRowIndex++;
                    }
                }

                // Writes the rows from A2 down to column 12 of row r + 1 and filters from the
                // header down.
                if (r > 0)
                {
                    missingDataSheet.Cells[2, 1, r + 1, 12].Value = missingDataReportArray;
                    missingDataSheet.Cells[1, 1, r + 1, 12].AutoFilter = true;
                }
                if (missingDataSheet.Dimension != null)
                {
                    missingDataSheet.Cells[missingDataSheet.Dimension.Address].AutoFitColumns();
                }
            }

            #endregion Excel reporting
            #region Private functions, Statistics

            /// <summary>
            /// Checks for cases where the surveillance data values do not match the CALNEVIO codes defined for a variable
            /// </summary>
            /// <param name="connection">SQLite database connection</param>
            /// <returns>List of MessageAndData object instances representing each type of coded variable validity issue</returns>
            private static List<MessageAndData> TableDrivenValidations(SQLiteConnection connection)
            {
                // Runs the lookup check for each of the thirteen coded fields and keeps every
                // result, empty or not.
                List<MessageAndData> missingDataValidations = new List<MessageAndData>();

                //Identify unrecognized values in each coded field for additional exploration later if required
                foreach (ExportDataFieldMap field in TableDrivenFields)
                {
                    // Returns distinct context rows whose value for this field is missing from the
                    // field's map table.
                    System.Data.DataTable dtInvalidValues = IdentifyInvalidValuesFromLookupTable(connection, field);

                    missingDataValidations.Add(new MessageAndData(TorroTec_Resources.Resources.UnrecognizedCodes,
                                                                  dtInvalidValues,
                                                                  field.Export_Name));
                }
                return missingDataValidations;
            }

            /// <summary>
            /// Deletes, field by field, the rows whose coded value is not found in the map table.
            /// </summary>
            private static int SuppressTableDrivenViolations(SQLiteConnection connection)
            {
                int rowsRemoved = 0;
                foreach (ExportDataFieldMap field in TableDrivenFields)
                {
                    rowsRemoved += SuppressInvalidValuesFromLookupTable(connection, field);
                }
                return rowsRemoved;
            }
            private static List<MessageAndData> CheckForInvalidAntibioticCodes(SQLiteConnection connection)
            {
                // The allowed codes are not read from the database. Each entry of
                // Constants.DrugCodeList is wrapped in single quotes and joined with ", " into an
                // inline IN list, and matches must be exact strings. Example: a list of "A" and
                // "B" produces NOT IN ('A', 'B'). A blank antibiotic is skipped here.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT [{DataFields.ORIGIN.Export_Name}], [{DataFields.SPECIES.Export_Name}], [{DataFields.SPECIES_SCALE.Export_Name}], [{DataFields.SPECIES_PROD.Export_Name}], [{DataFields.MARKET_CAT.Export_Name}], [{DataFields.REASON.Export_Name}], [{DataFields.SPECIMEN.Export_Name}], [{DataFields.MICROORG.Export_Name}], [{DataFields.MICROORG_SEROTYPE.Export_Name}], [{DataFields.RES_PHENOTYPE.Export_Name}] " +
                                                                $"FROM [{Constants.ModelB_TempTableName}] " +
                                                                $"WHERE coalesce([{DataFields.SpecialFields.Model_B_Only.ANTIBIOTIC.Export_Name}], @emptyString) <> @emptyString AND [{DataFields.SpecialFields.Model_B_Only.ANTIBIOTIC.Export_Name}] NOT IN ({string.Join(", ", Constants.DrugCodeList.Select(abx => $"'{abx}'"))})",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    // Unlike the other checks, this returns a list holding exactly one entry, so
                    // it can be added with AddRange like the rest.
                    return new List<MessageAndData>(1) { new MessageAndData (TorroTec_Resources.Resources.UnrecognizedAntibioticCode,
                                                                             SQLite_Database.GetDataTableFromCommand(command),
                                                                             DataFields.SpecialFields.Model_B_Only.ANTIBIOTIC.Export_Name)};
                }
            }

            /// <summary>
            /// Builds the same inline code list and WHERE clause as CheckForInvalidAntibioticCodes,
            /// so it deletes the rows that check reports.
            /// </summary>
            private static int SuppressInvalidAntibioticCodes(SQLiteConnection connection)
            {
                using (SQLiteCommand command = new SQLiteCommand($"DELETE FROM [{Constants.ModelB_TempTableName}] " +
                                                                $"WHERE coalesce([{DataFields.SpecialFields.Model_B_Only.ANTIBIOTIC.Export_Name}], @emptyString) <> @emptyString AND [{DataFields.SpecialFields.Model_B_Only.ANTIBIOTIC.Export_Name}] NOT IN ({string.Join(", ", Constants.DrugCodeList.Select(abx => $"'{abx}'"))})",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    return command.ExecuteNonQuery();
                }
            }
            /// <summary>
            /// Checks geographic coordinate fields for unlikely values
            /// </summary>
            /// <param name="connection">SQLite database connection</param>
            /// <returns>List of MessageAndData object instances representing each type of coordinate validity issue</returns>
            private static List<MessageAndData> CheckCoordinateFields(SQLiteConnection connection)
            {
                // Each CoordinateFields tuple holds the field, the message text and the absolute
                // bound: 180 for XCOORD and 90 for YCOORD.
                List<MessageAndData> missingDataValidations = new List<MessageAndData>();

                foreach (Tuple<ExportDataFieldMap, string, int> coordinateFieldInfo in CoordinateFields)
                {
                    // Item3 becomes the symmetric range, from minus the bound to plus the bound,
                    // used by the query.
                    System.Data.DataTable dtInvalidValues = IdentifyInvalidCoordinatesForField(connection, coordinateFieldInfo.Item1, coordinateFieldInfo.Item3);

                    missingDataValidations.Add(new MessageAndData(coordinateFieldInfo.Item2,
                                                                  dtInvalidValues,
                                                                  coordinateFieldInfo.Item1.Export_Name));
                }
                return missingDataValidations;
            }

            /// <summary>
            /// Applies the coordinate delete to both fields in turn and sums the rows removed.
            /// </summary>
            private static int SuppressCoordinateViolations(SQLiteConnection connection)
            {

                int rowsRemoved = 0;
                foreach (Tuple<ExportDataFieldMap, string, int> coordinateFieldInfo in CoordinateFields)
                {
                    rowsRemoved += SuppressInvalidCoordinatesForField(connection, coordinateFieldInfo.Item1, coordinateFieldInfo.Item3);
                }
                return rowsRemoved;
            }
            /// <summary>
            /// Produces one entry for each of the ten count fields, each holding rows that are not
            /// whole numbers of zero or more.
            /// </summary>
            private static List<MessageAndData> CheckForInvalidIntegerFields(SQLiteConnection connection)
            {
                List<MessageAndData> missingDataValidations = new List<MessageAndData>();

                foreach (string fieldName in PositiveIntegerFields)
                {
                    System.Data.DataTable dtInvalidValues = IdentifyIndividualFieldWithInvalidIntegers(connection, fieldName);

                    missingDataValidations.Add(new MessageAndData(TorroTec_Resources.Resources.TheValueMustBeAnIntegerGreaterThanOrEqualToZero,
                                                                  dtInvalidValues,
                                                                  fieldName));
                }

                return missingDataValidations;
            }
            /// <summary>
            /// Deletes the rows that fail the integer check, field by field, and totals the count.
            /// </summary>
            private static int SuppressInvalidIntegerFields(SQLiteConnection connection)
            {
                int rowsRemoved = 0;
                foreach (string fieldName in PositiveIntegerFields)
                {
                    rowsRemoved += SuppressIndividualFieldWithInvalidIntegers(connection, fieldName);
                }
                return rowsRemoved;
            }
            /// <summary>
            /// Checks CONCG and BREAKPOINT, which may hold decimals but must not be negative.
            /// </summary>
            private static List<MessageAndData> CheckForOtherInvalidDecimalFields(SQLiteConnection connection)
            {
                List<MessageAndData> missingDataValidations = new List<MessageAndData>();

                foreach (string fieldName in OtherPositiveDecimalFields)
                {
                    System.Data.DataTable dtInvalidValues = IdentifyIndividualFieldWithInvalidDecimals(connection, fieldName);

                    missingDataValidations.Add(new MessageAndData(TorroTec_Resources.Resources.TheValueMustBeANumberGreaterThanOrEqualToZero,
                                                                  dtInvalidValues,
                                                                  fieldName));
                }

                return missingDataValidations;
            }
            /// <summary>
            /// Deletes the rows that fail the decimal check for each of the two fields and totals
            /// the count.
            /// </summary>
            private static int SuppressOtherInvalidDecimalFields(SQLiteConnection connection)
            {
                int rowsRemoved = 0;
                foreach (string fieldName in OtherPositiveDecimalFields)
                {
                    rowsRemoved += SuppressIndividualFieldWithInvalidDecimals(connection, fieldName);
                }
                return rowsRemoved;
            }

            #endregion Private functions, Statistics
            #region Private functions, Individual checks
            private static System.Data.DataTable IdentifyInvalidValuesFromLookupTable(SQLiteConnection connection, ExportDataFieldMap field)
            {
                // The LEFT JOIN leaves the validCodes columns NULL when no map row has this value
                // as its code. A non-blank value with no match is flagged. Example: a SPECIES
                // value that is absent from the species map table is reported here.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT [{DataFields.ORIGIN.Export_Name}], [{DataFields.SPECIES.Export_Name}], [{DataFields.SPECIES_SCALE.Export_Name}], [{DataFields.SPECIES_PROD.Export_Name}], [{DataFields.MARKET_CAT.Export_Name}], [{DataFields.REASON.Export_Name}], [{DataFields.SPECIMEN.Export_Name}], [{DataFields.MICROORG.Export_Name}], [{DataFields.MICROORG_SEROTYPE.Export_Name}], [{DataFields.RES_PHENOTYPE.Export_Name}] " +
                                                                $"FROM [{Constants.ModelB_TempTableName}] output LEFT JOIN [{s_codesDatabaseAlias}].[{field.CALNEVIO_Name}_Map] validCodes " +
                                                                $" ON output.[{field.Export_Name}] = validCodes.[{Constants.CodeFieldName}] " +
                                                                $" WHERE COALESCE(output.[{field.Export_Name}], @emptyString) <> @emptyString AND validCodes.[{Constants.CodeFieldName}] IS NULL",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    return SQLite_Database.GetDataTableFromCommand(command);
                }
            }

            private static int SuppressInvalidValuesFromLookupTable(SQLiteConnection connection, ExportDataFieldMap field)
            {
                // Uses a NOT IN subquery over the map table's code column instead of the join used
                // for reporting. Blank values are skipped in both.
                using (SQLiteCommand command = new SQLiteCommand($"DELETE FROM [{Constants.ModelB_TempTableName}] " +
                                                                $"WHERE COALESCE([{field.Export_Name}], @emptyString) <> @emptyString AND [{field.Export_Name}] NOT IN (SELECT DISTINCT [{Constants.CodeFieldName}] FROM [{s_codesDatabaseAlias}].[{field.CALNEVIO_Name}_Map])",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    return command.ExecuteNonQuery();
                }
            }

            private static System.Data.DataTable IdentifyInvalidCoordinatesForField(SQLiteConnection connection, ExportDataFieldMap coordinateField, int range)
            {
                // Flags a row when its value is outside the range, or when it casts to 0.0 but is
                // equal to neither 0.0 nor 0. SQLite casts text that is not a number to 0.0, so
                // 'abc' is flagged while '0' is not. Example with bound 180: 180.5 and -181 are
                // flagged, and -180 and 180 pass.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT [{DataFields.ORIGIN.Export_Name}], [{DataFields.SPECIES.Export_Name}], [{DataFields.SPECIES_SCALE.Export_Name}], [{DataFields.SPECIES_PROD.Export_Name}], [{DataFields.MARKET_CAT.Export_Name}], [{DataFields.REASON.Export_Name}], [{DataFields.SPECIMEN.Export_Name}], [{DataFields.MICROORG.Export_Name}], [{DataFields.MICROORG_SEROTYPE.Export_Name}], [{DataFields.RES_PHENOTYPE.Export_Name}] " +
                                                                 $"FROM [{Constants.ModelB_TempTableName}] WHERE coalesce([{coordinateField.Export_Name}], @emptyString) <> @emptyString AND ((CAST([{coordinateField.Export_Name}] AS REAL) = @zeroR AND [{coordinateField.Export_Name}] <> @zeroR AND [{coordinateField.Export_Name}] <> @zeroI) OR CAST([{coordinateField.Export_Name}] AS REAL) < @negativeMin OR CAST([{coordinateField.Export_Name}] AS REAL) > @positiveMax)",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    command.Parameters.AddWithValue("@zeroR", 0.0);
                    command.Parameters.AddWithValue("@zeroI", 0);
                    // Both limits come from the same bound, so the allowed range is always centred
                    // on zero.
                    command.Parameters.AddWithValue("@negativeMin", -range);
                    command.Parameters.AddWithValue("@positiveMax", range);
                    return SQLite_Database.GetDataTableFromCommand(command);
                }
            }

            private static int SuppressInvalidCoordinatesForField(SQLiteConnection connection, ExportDataFieldMap coordinateField, int range)
            {
                // Uses the same WHERE clause and parameters as IdentifyInvalidCoordinatesForField.
                using (SQLiteCommand command = new SQLiteCommand($"DELETE FROM [{Constants.ModelB_TempTableName}] WHERE coalesce([{coordinateField.Export_Name}], @emptyString) <> @emptyString AND ((CAST([{coordinateField.Export_Name}] AS REAL) = @zeroR AND [{coordinateField.Export_Name}] <> @zeroR AND [{coordinateField.Export_Name}] <> @zeroI) OR CAST([{coordinateField.Export_Name}] AS REAL) < @negativeMin OR CAST([{coordinateField.Export_Name}] AS REAL) > @positiveMax)",
                                                                connection))
                { 
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    command.Parameters.AddWithValue("@zeroR", 0.0);
                    command.Parameters.AddWithValue("@zeroI", 0);
                    command.Parameters.AddWithValue("@negativeMin", -range);
                    command.Parameters.AddWithValue("@positiveMax", range);
                    return command.ExecuteNonQuery();
                }
            }

            private static System.Data.DataTable IdentifyIndividualFieldWithInvalidIntegers(SQLiteConnection connection, string fieldName)
            {
                // After TRIM, GLOB '*[^0-9]*' matches any value that contains a character other
                // than a digit. Signs, decimal points and letters are therefore flagged, for
                // example '-3', '1.5' and '12a', while '007' passes. The CAST comparison also
                // flags negative values.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT [{DataFields.ORIGIN.Export_Name}], [{DataFields.SPECIES.Export_Name}], [{DataFields.SPECIES_SCALE.Export_Name}], [{DataFields.SPECIES_PROD.Export_Name}], [{DataFields.MARKET_CAT.Export_Name}], [{DataFields.REASON.Export_Name}], [{DataFields.SPECIMEN.Export_Name}], [{DataFields.MICROORG.Export_Name}], [{DataFields.MICROORG_SEROTYPE.Export_Name}], [{DataFields.RES_PHENOTYPE.Export_Name}] " +
                                                                $"FROM [{Constants.ModelB_TempTableName}] WHERE coalesce([{fieldName}], @emptyString) <> @emptyString AND (TRIM([{fieldName}]) GLOB '*[^0-9]*' OR CAST([{fieldName}] AS INTEGER) < @zero)",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    command.Parameters.AddWithValue("@zero", 0);
                    return SQLite_Database.GetDataTableFromCommand(command);
                }
            }
            private static int SuppressIndividualFieldWithInvalidIntegers(SQLiteConnection connection, string fieldName)
            {
                // Removes rows with the same test, so leading or trailing spaces around digits are
                // accepted here as well.
                using (SQLiteCommand command = new SQLiteCommand($"DELETE FROM [{Constants.ModelB_TempTableName}] WHERE coalesce([{fieldName}], @emptyString) <> @emptyString AND (TRIM([{fieldName}]) GLOB '*[^0-9]*' OR CAST([{fieldName}] AS INTEGER) < @zero)",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    command.Parameters.AddWithValue("@zero", 0);
                    return command.ExecuteNonQuery();
                }
            }

            private static System.Data.DataTable IdentifyIndividualFieldWithInvalidDecimals(SQLiteConnection connection, string fieldName)
            {
                // Flags non-blank values whose REAL cast is NULL or below zero. Example: '-0.5' is
                // flagged, and '2.5' and '0' pass.
                using (SQLiteCommand command = new SQLiteCommand($"SELECT DISTINCT [{DataFields.ORIGIN.Export_Name}], [{DataFields.SPECIES.Export_Name}], [{DataFields.SPECIES_SCALE.Export_Name}], [{DataFields.SPECIES_PROD.Export_Name}], [{DataFields.MARKET_CAT.Export_Name}], [{DataFields.REASON.Export_Name}], [{DataFields.SPECIMEN.Export_Name}], [{DataFields.MICROORG.Export_Name}], [{DataFields.MICROORG_SEROTYPE.Export_Name}], [{DataFields.RES_PHENOTYPE.Export_Name}] " +
                                                                $"FROM [{Constants.ModelB_TempTableName}] WHERE coalesce([{fieldName}], @emptyString) <> @emptyString AND (CAST([{fieldName}] AS REAL) IS NULL OR CAST([{fieldName}] AS REAL) < @zero)",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    command.Parameters.AddWithValue("@zero", 0);
                    return SQLite_Database.GetDataTableFromCommand(command);
                }
            }

            private static int SuppressIndividualFieldWithInvalidDecimals(SQLiteConnection connection, string fieldName)
            {
                // Deletes with the same WHERE clause as
                // IdentifyIndividualFieldWithInvalidDecimals, so the rows removed are the rows
                // reported.
                using (SQLiteCommand command = new SQLiteCommand($"DELETE FROM [{Constants.ModelB_TempTableName}] WHERE coalesce([{fieldName}], @emptyString) <> @emptyString AND (CAST([{fieldName}] AS REAL) IS NULL OR CAST([{fieldName}] AS REAL) < @zero)",
                                                                connection))
                {
                    command.Parameters.AddWithValue("@emptyString", string.Empty);
                    command.Parameters.AddWithValue("@zero", 0);
                    return command.ExecuteNonQuery();
                }
            }
            #endregion Private functions, Individual checks
        }
    }
}
