/*
 * Runs data-quality checks over records in a temporary SQLite table, then either reports the
 * problems in an Excel workbook or deletes the offending records. Three nested libraries each pair
 * check queries with DELETE statements that use matching conditions; the check queries select the
 * identifying columns of bad records into DataTables wrapped in MessageAndData. GenerateReport
 * collects the three issue lists and passes them to GenerateExcelReport, which adds numbered
 * summary and details sheets for each library that has issues. SuppressInvalidData runs the
 * deletions in a fixed order and returns the deleted and remaining counts. The validity and
 * consistency libraries attach a codes database to each connection they open.
 */
using OfficeOpenXml;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CALNEVIO.FeedbackReports;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO.TelviRen.Model_A
{
    /// <summary>
    /// Has no fields. Its methods reach the data only through the temporary database file name they
    /// are given, which is resolved under Globals.TemporaryFilesPath.
    /// </summary>
    public class DataCheckAndMonitoringReport
    {
        /// <summary>
        /// Checks the temporary database without changing it and writes the report. Each of the
        /// three check libraries opens its own connection to the same file, so this method holds no
        /// connection itself. The finished workbook is saved under prilaLia_ReportFilePath with
        /// prilaLia_ReportFileName.
        /// </summary>
        public static void GenerateReport(string tempDatabaseFileName, string prilaLia_ReportFilePath, string prilaLia_ReportFileName,
            string surveillanceProgram, int dataYear)
        {
            // The checks only read the database, so their results do not depend on one another.
            // The order here decides only where their sheets appear in the workbook: missing data
            // first, then validity, then consistency.
            var missingMandatoryDataIssues = MissingMandatoryDataCheckLibrary.GenerateMissingMandatoryDataStatistics(Globals.TemporaryFilesPath + tempDatabaseFileName);
            var validityIssues = ValidityCheckLibrary.GenerateValidityStatistics(Globals.TemporaryFilesPath + tempDatabaseFileName);
            // Only the consistency checks depend on the chosen surveillance program and data year.
            // The program name is later inserted as a column name in the code lookup queries.
            var consistencyIssues = ConsistencyCheckLibrary.GenerateConsistencyStatistics(Globals.TemporaryFilesPath + tempDatabaseFileName, surveillanceProgram, dataYear);

            // The report is built only from the three issue lists; this path never modifies the
            // temporary database.
            GenerateExcelReport(prilaLia_ReportFilePath, prilaLia_ReportFileName, missingMandatoryDataIssues, validityIssues, consistencyIssues);
        }

        /// <summary>
        /// Deletes every record that fails any check and returns (deleted, remaining). Item2 is
        /// counted after the deletions, so it is the number of records left, not the number at the
        /// start. Example: 100 records with 6 deleted gives (6, 94).
        /// </summary>
        public static Tuple<int, int> SuppressInvalidData(string tempDatabaseFileName, string surveillanceProgram, int dataYear)
        {
            // The three libraries delete in this order, each on its own connection, and each
            // DELETE reports only the rows it removed. A record that fails several rules is
            // therefore counted once, by the first step that deletes it, whereas the report lists
            // it under every issue it has. Example: a record that lacks a mandatory field and also
            // has a bad code is removed by the missing-data step and is gone before the validity
            // step runs.
            var numberOfDeletedRecords = MissingMandatoryDataCheckLibrary.SuppressMissingMandatoryData(Globals.TemporaryFilesPath + tempDatabaseFileName)
                + ValidityCheckLibrary.SuppressInvalidData(Globals.TemporaryFilesPath + tempDatabaseFileName)
                + ConsistencyCheckLibrary.SuppressInconsistentData(Globals.TemporaryFilesPath + tempDatabaseFileName, surveillanceProgram, dataYear);
            // Counted after all three deletion passes, on a fresh connection to the same file.
            var numberOfTotalRecords = GetRecordCount(Globals.TemporaryFilesPath + tempDatabaseFileName);

            return new Tuple<int, int>(numberOfDeletedRecords, numberOfTotalRecords);
        }

        /// <summary>
        /// Builds the workbook from the three issue lists, which the libraries have already
        /// filtered to issues with at least one row. Each non-empty list adds a summary sheet
        /// followed by a details sheet. If all three are empty, a single sheet states that every
        /// check passed.
        /// </summary>
        private static void GenerateExcelReport(string reportFilePath, string reportFileName, List<MessageAndData> missingMandatoryDataIssues,
            List<MessageAndData> validityIssues, List<MessageAndData> consistencyIssues)
        {
            ExcelPackage wb = null;

            try
            {
                bool boFileFound;
                // Creates or opens the workbook under Globals.s_applicationOutputPathCurrent.
                // Saving happens in the finally block, using the path and name the caller
                // supplied.
                wb = modExcelRoutines.ExcelCreateOrOpenWorkbook(Globals.s_applicationOutputPathCurrent, reportFileName, true, out boFileFound);
                // Sheet numbers prefix the sheet names and advance by one after each sheet is
                // added, so they stay consecutive whichever lists are empty. Example: with no
                // missing data but with validity and consistency issues, validity gets sheets 1
                // and 2 and consistency gets sheets 3 and 4.
                int currentSheet = 1;

                // A list is empty only when none of its checks found any rows, because each
                // library drops zero-row results before returning.
                if (missingMandatoryDataIssues.Any() || validityIssues.Any() || consistencyIssues.Any())
                {
                    if (missingMandatoryDataIssues.Any())
                    {
                        MissingMandatoryDataCheckLibrary.AddSummarySheet(wb, missingMandatoryDataIssues, currentSheet);
                        currentSheet++;
                        MissingMandatoryDataCheckLibrary.AddDetailsSheet(wb, missingMandatoryDataIssues, currentSheet);
                        currentSheet++;
                    }

                    if (validityIssues.Any())
                    {
                        ValidityCheckLibrary.AddSummarySheet(wb, validityIssues, currentSheet);
                        currentSheet++;
                        ValidityCheckLibrary.AddDetailsSheet(wb, validityIssues, currentSheet);
                        currentSheet++;
                    }

                    // Consistency is the last pair, so the counter is not advanced after its
                    // details sheet.
                    if (consistencyIssues.Any())
                    {
                        ConsistencyCheckLibrary.AddSummarySheet(wb, consistencyIssues, currentSheet);
                        currentSheet++;
                        ConsistencyCheckLibrary.AddDetailsSheet(wb, consistencyIssues, currentSheet);
                    }
                }
                else
                {
                    // Reached only when all three lists are empty, so this sheet always takes
                    // number 1.
                    NoIssuesToReport(wb, currentSheet);
                }
            }
            finally
            {
                // Runs even when adding a sheet throws. The sheets built so far are still saved
                // and the package disposed before the exception continues to the caller. If
                // workbook creation itself failed, wb is still null and nothing is saved or
                // offered.
                if (wb != null)
                {
                    modExcelRoutines.ExcelSaveFile(wb, reportFilePath, reportFileName);
                    wb.Dispose();

                    // In batch mode no prompt is shown. Otherwise the user is asked whether to
                    // open the saved file, and the question includes its full path.
                    if (!Globals.s_batchMode)
                    {
                        modExcelRoutines.AskOpenExcelFile(Path.Combine(reportFilePath, reportFileName), Resources.DoYouWantToOpenTheValidationReportNow + Environment.NewLine + Path.Combine(reportFilePath, reportFileName));
                    }
                }
            }
        }

        /// <summary>
        /// Adds a sheet named from the given number and writes the passing message in its first
        /// cell.
        /// </summary>
        private static void NoIssuesToReport(ExcelPackage wb, int currentSheetNumber)
        {
            var currentSheetName = $"{currentSheetNumber} - {Resources.AnalysisSummary}";
            ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, currentSheetName);

            int rwMain = 1;
            modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 1, Resources.TheDataFileHasPassedAllDataQualityChecks, true, false);

            // Dimension is null for a sheet with no cells, and reading its Address would then
            // throw. The guard skips auto-fit in that case.
            if (sheet.Dimension != null)
            {
                sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
            }
        }

        /// <summary>
        /// Counts the rows left in the temporary table on a new connection. The argument is already
        /// the full path, joined with the temporary files folder by the caller.
        /// </summary>
        private static int GetRecordCount(string tempDatabaseFileName)
        {
            var countCommand = $"SELECT COUNT(1) FROM [{Constants.ModelA_TempTableName}]";
            using (var cn = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
            {
                cn.Open();
                using (var cmd = new System.Data.SQLite.SQLiteCommand(countCommand, cn))
                {
                    // The scalar goes through NullSafeLong and then Convert.ToInt32, which throws
                    // OverflowException for a count above Int32.MaxValue.
                    return Convert.ToInt32(cmd.ExecuteScalar().NullSafeLong());
                }
            }
        }

        /// <summary>
        /// Checks that coded values are allowed for the chosen surveillance program, that
        /// antibiotic interpretations agree with the interpretation criteria, and that specimen
        /// dates fall in the data year. Each check has a matching suppression that deletes the same
        /// records instead of selecting them.
        /// </summary>
        public class ConsistencyCheckLibrary
        {
            /// <summary>
            /// Schema name under which the codes database is attached. The lookup queries qualify
            /// map tables with this name, so the two must stay equal.
            /// </summary>
            private static readonly string s_codesDatabaseAlias = "Codes";
            /// <summary>
            /// Fields whose codes are also constrained by surveillance program. Each needs a
            /// &lt;CALNEVIO_Name&gt;_Map table in the codes database, with a column named after
            /// every surveillance program that can be chosen.
            /// </summary>
            private static List<ExportDataFieldMap> FieldsWithSurveillanceProgramConstraints { get; set; } = new List<ExportDataFieldMap>
            {
                DataFields.SPECIMEN,
                DataFields.ORIGIN,
                DataFields.SPECIES,
                DataFields.MICROORG
            };
            /// <summary>
            /// Pairs each interpretation-criteria code with the interpretation codes that
            /// contradict it. Records using clinical breakpoints must not carry WildType or
            /// NonWildType. Records using ECOFF must not carry Susceptible, Intermediate, Resistant
            /// or NonSusceptible.
            /// </summary>
            private static List<Tuple<string, List<string>>> MismatchedInterpretationSets { get; set; } = new List<Tuple<string, List<string>>>
            {
                new Tuple<string, List<string>>(Constants.ClinicalBreakpointsCode, new List<string>
                {
                    AMR_Engine.Constants.InterpretationCodes.WildType,
                    AMR_Engine.Constants.InterpretationCodes.NonWildType
                }),
                new Tuple<string, List<string>>(Constants.ECOFF_Code, new List<string>
                {
                    AMR_Engine.Constants.InterpretationCodes.Susceptible,
                    AMR_Engine.Constants.InterpretationCodes.Intermediate,
                    AMR_Engine.Constants.InterpretationCodes.Resistant,
                    AMR_Engine.Constants.InterpretationCodes.NonSusceptible
                }),
            };

            /// <summary>
            /// Opens one connection, attaches the codes database, and collects the program,
            /// interpretation and specimen-date results in that order. Each check adds an entry per
            /// field or criteria code even when no records fail, so the final Where keeps only
            /// entries with rows. An empty result means no consistency problems.
            /// </summary>
            protected internal static List<MessageAndData> GenerateConsistencyStatistics(string tempDatabaseFileName, string surveillanceProgram, int dataYear)
            {
                List<MessageAndData> AllDataChecksForConsistency;

                using (var cn = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    cn.Open();
                    // An attachment belongs to a single connection, so each method here that
                    // queries map tables attaches again after opening.
                    TorroTec.SQLite_Database.AttachDatabase(cn, Globals.s_applicationCodePath + Constants.PrilaLia_Code_Database, s_codesDatabaseAlias);

                    AllDataChecksForConsistency = CheckForSurveillanceProgramConsistency(cn, surveillanceProgram);
                    AllDataChecksForConsistency.AddRange(CheckForInterpretationCriteriaAndStatisticConsistency(cn));
                    AllDataChecksForConsistency.AddRange(CheckForDataYearAndSpecimenDateConsistency(cn, dataYear));
                }

                // Dropping empty entries here is what lets GenerateExcelReport decide with Any()
                // whether to add this library's sheets.
                return AllDataChecksForConsistency.Where(l => l.Data.Rows.Count > 0).ToList();
            }

            /// <summary>
            /// Deletes the records that fail the consistency rules and returns how many were
            /// removed. The three deletions run in sequence on one connection, so a record removed
            /// by an earlier step is not counted again by a later one.
            /// </summary>
            protected internal static int SuppressInconsistentData(string tempDatabaseFileName, string surveillanceProgram, int dataYear)
            {
                using (var cn = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    cn.Open();
                    TorroTec.SQLite_Database.AttachDatabase(cn, Globals.s_applicationCodePath + Constants.PrilaLia_Code_Database, s_codesDatabaseAlias);

                    return SuppressOnInconsistentSurveillanceProgram(cn, surveillanceProgram)
                        + SuppressInconsistentInterpretationCriteria(cn)
                        + SuppressInconsistentSpecimenDates(cn, dataYear);
                }
            }

            /// <summary>
            /// Writes one row per issue under a header row: message, field label and number of
            /// affected rows. The other two libraries' summary sheets repeat this layout under
            /// their own sheet names.
            /// </summary>
            protected internal static void AddSummarySheet(ExcelPackage wb, List<MessageAndData> consistencyData, int currentSheetNumber)
            {
                var currentSheetName = $"{currentSheetNumber} - {Resources.ConsistencySummary}";
                ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, currentSheetName);

                int rwMain = 1;
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 1, Resources.Message, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 2, Resources.DataField, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 3, Resources.Number, true, false);

                // Largest issues come first, with ties broken by message text and then by field
                // label. Example: issues with 12, 3 and 3 rows list the 12 first, then the two 3s
                // in message order.
                var sortedIssues = consistencyData.OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                int issueCount = sortedIssues.Count();
                // Values are gathered into one rectangular array and written in a single range
                // assignment instead of cell by cell.
                var cellValues = new object[issueCount, 3];

                foreach (var issue in sortedIssues)
                {
                    // The array is indexed by rwMain - 1, so this loop needs rwMain to still be 1
                    // after the header writes. Array row 0 then lands on sheet row 2 through the
                    // range assignment below.
                    cellValues[rwMain - 1, 0] = issue.Message;
                    cellValues[rwMain - 1, 1] = issue.FieldName;
                    cellValues[rwMain - 1, 2] = issue.Data.Rows.Count.ToInvariant();
                    rwMain++;
                }

                if (issueCount > 0)
                {
                    // Data fills sheet rows 2 to issueCount + 1. The filter range starts at row 1
                    // so that the header row carries the filter. When the list is empty this is
                    // skipped, leaving only the header.
                    sheet.Cells[2, 1, issueCount + 1, 3].Value = cellValues;
                    sheet.Cells[1, 1, issueCount + 1, 3].AutoFilter = true;
                }

                if (sheet.Dimension != null)
                {
                    sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
                }
            }

            /// <summary>
            /// Expands each issue into one row per affected record. The columns are message, field
            /// label, laboratory, sample and isolate identifiers, their local-code counterparts,
            /// and the unexpected value. Issues are sorted as on the summary sheet, so the rows of
            /// one issue stay together.
            /// </summary>
            protected internal static void AddDetailsSheet(ExcelPackage wb, List<MessageAndData> consistencyData, int currentSheetNumber)
            {
                var currentSheetName = $"{currentSheetNumber} - {Resources.ConsistencyDetails}";
                ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, currentSheetName);

                int rwMain = 1;
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 1, Resources.Message, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 2, Resources.DataField, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 3, Resources.Laboratory, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 4, Resources.SampleNumber, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 5, Resources.IsolateNumber, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 6, Resources.SampleNumber + " - " + Resources.LocalCode, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 7, Resources.IsolateNumber + " - " + Resources.LocalCode, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 8, Resources.UnexpectedDataValue, true, false);

                var sortedIssues = consistencyData.OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                // The array needs one row per affected record across all issues. Example: issues
                // with 4 and 2 rows give 6 data rows, written to sheet rows 2 to 7.
                int totalRows = sortedIssues.Sum(r => r.Data.Rows.Count);
                var cellValues = new object[totalRows, 8];

                foreach (var issue in sortedIssues)
                {
                    for (int i = 0; i < issue.Data.Rows.Count; i++)
                    {
                        var row = issue.Data.Rows[i];
                        cellValues[rwMain - 1, 0] = issue.Message;
                        cellValues[rwMain - 1, 1] = issue.FieldName;
                        // The DataRow columns follow the check queries' SELECT order: laboratory,
                        // sample, isolate, sample local code, isolate local code, then the checked
                        // value. Every consistency query must therefore return six columns.
                        cellValues[rwMain - 1, 2] = row[0].ToString();
                        // The identifier and value columns are written as strings prefixed with an
                        // apostrophe; the laboratory column is not.
                        cellValues[rwMain - 1, 3] = "'" + row[1].ToString();
                        cellValues[rwMain - 1, 4] = "'" + row[2].ToString();
                        cellValues[rwMain - 1, 5] = "'" + row[3].ToString();
                        cellValues[rwMain - 1, 6] = "'" + row[4].ToString();
                        cellValues[rwMain - 1, 7] = "'" + row[5].ToString();
                        rwMain++;
                    }
                }

                if (totalRows > 0)
                {
                    sheet.Cells[2, 1, totalRows + 1, 8].Value = cellValues;
                    sheet.Cells[1, 1, totalRows + 1, 8].AutoFilter = true;
                }

                if (sheet.Dimension != null)
                {
                    sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
                }
            }

            /// <summary>
            /// Runs the program check once per constrained field, so the result always has one
            /// entry per field, empty or not.
            /// </summary>
            private static List<MessageAndData> CheckForSurveillanceProgramConsistency(System.Data.SQLite.SQLiteConnection connection, string surveillanceProgram)
            {
                var programInformationMismatch = new List<MessageAndData>();

                foreach (var dataField in FieldsWithSurveillanceProgramConstraints)
                {
                    var addInformationMissing = CompareFieldWithSurveillanceProgram(connection, dataField, surveillanceProgram);
                    // The label joins the field's export name and the program, so results for the
                    // same field read differently under another program. For field F and program P
                    // the label is "F - P".
                    programInformationMismatch.Add(new MessageAndData(Resources.TheDataValueIsNotValidForTheChosenSurveillanceProgram, addInformationMissing, $"{dataField.Export_Name} - {surveillanceProgram}"));
                }

                return programInformationMismatch;
            }

            /// <summary>
            /// Deletes, field by field, the records whose code is known but not allowed for the
            /// program. Later fields see only the rows that remain, so the sum counts each deleted
            /// record once.
            /// </summary>
            private static int SuppressOnInconsistentSurveillanceProgram(System.Data.SQLite.SQLiteConnection connection, string surveillanceProgram)
            {
                var rowsAlteredCount = 0;

                foreach (var dataField in FieldsWithSurveillanceProgramConstraints)
                {
                    rowsAlteredCount += SuppressOnFieldWithSurveillanceProgramInconsistency(connection, dataField, surveillanceProgram);
                }

                return rowsAlteredCount;
            }

            /// <summary>
            /// Runs the interpretation check once per criteria set. The field label on each result
            /// is the criteria code itself.
            /// </summary>
            private static List<MessageAndData> CheckForInterpretationCriteriaAndStatisticConsistency(System.Data.SQLite.SQLiteConnection connection)
            {
                var interpretationInconsistency = new List<MessageAndData>();

                foreach (var interpretationCodeSet in MismatchedInterpretationSets)
                {
                    var tableWithInconsistentInterpretation = CheckForInvalidInterpretationCodes(connection, interpretationCodeSet.Item1, interpretationCodeSet.Item2);

                    interpretationInconsistency.Add(new MessageAndData(Resources.TheAntibioticInterpretationIsInconsistentWithTheInterpretationCriteria,
                        tableWithInconsistentInterpretation, interpretationCodeSet.Item1));
                }

                return interpretationInconsistency;
            }

            /// <summary>
            /// The deletion counterpart: one DELETE per criteria set, with the counts summed.
            /// </summary>
            private static int SuppressInconsistentInterpretationCriteria(System.Data.SQLite.SQLiteConnection connection)
            {
                var rowsAlteredCount = 0;

                foreach (var interpretationCodeSet in MismatchedInterpretationSets)
                {
                    rowsAlteredCount += SuppressInvalidInterpretationCodes(connection, interpretationCodeSet.Item1, interpretationCodeSet.Item2);
                }

                return rowsAlteredCount;
            }

            /// <summary>
            /// Finds records with a non-empty specimen date whose last four characters differ, as
            /// text, from the data year. Example: with dataYear 2021, '15/03/2021' passes, while
            /// '2021-03-15' ends in '3-15' and is reported. Null and empty dates are not reported.
            /// </summary>
            private static List<MessageAndData> CheckForDataYearAndSpecimenDateConsistency(System.Data.SQLite.SQLiteConnection connection, int dataYear)
            {
                var getInconsistenciesCommand = $"SELECT DISTINCT [{DataFields.ID_LAB.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name}], [{DataFields.ID_ISOLATE.Export_Name}], " +
                    $"[{DataFields.ID_SAMPLE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{DataFields.ID_ISOLATE.Export_Name + Constants.OriginalDataFieldsSuffix}], " +
                    $"[{DataFields.SPECIMEN_DATE.Export_Name}] FROM [{Constants.ModelA_TempTableName}] WHERE coalesce([{DataFields.SPECIMEN_DATE.Export_Name}], @emptyString) <> @emptyString AND " +
                    $"substr([{DataFields.SPECIMEN_DATE.Export_Name}], @negativeFour) <> @dataYear";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(getInconsistenciesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    // A negative start makes substr count from the end of the string, so -4
                    // selects the final four characters.
                    cmd.Parameters.AddWithValue("@negativeFour", -4);
                    // The year is bound as invariant-culture text so that it compares with the
                    // substring as text; 2021 becomes '2021'.
                    cmd.Parameters.AddWithValue("@dataYear", dataYear.ToInvariant());

                    return new List<MessageAndData> { new MessageAndData(Resources.TheSpecimenDateIsNotWithinTheSelectedDataYear,
                        SQLite_Database.GetDataTableFromCommand(cmd), DataFields.SPECIMEN_DATE.Export_Name) };
                }
            }

            /// <summary>
            /// Deletes exactly the records the check above reports, using the same WHERE clause and
            /// parameters; the two clauses must stay in step.
            /// </summary>
            private static int SuppressInconsistentSpecimenDates(System.Data.SQLite.SQLiteConnection connection, int dataYear)
            {
                var suppressCommand = $"DELETE FROM [{Constants.ModelA_TempTableName}] WHERE coalesce([{DataFields.SPECIMEN_DATE.Export_Name}], @emptyString) <> @emptyString AND " +
                    $"substr([{DataFields.SPECIMEN_DATE.Export_Name}], @negativeFour) <> @dataYear";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(suppressCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    cmd.Parameters.AddWithValue("@negativeFour", -4);
                    cmd.Parameters.AddWithValue("@dataYear", dataYear.ToInvariant());

                    return cmd.ExecuteNonQuery();
                }
            }

            /// <summary>
            /// Returns records whose value for the field is a known code that the program does not
            /// permit. The LEFT JOIN, together with C.code IS NOT NULL, keeps only codes present in
            /// the map table, so unknown codes are not reported here. C.[program] IS NULL marks a
            /// code the program does not allow. Example: a code whose map row holds null in the
            /// program's column is reported.
            /// </summary>
            private static DataTable CompareFieldWithSurveillanceProgram(System.Data.SQLite.SQLiteConnection connection, ExportDataFieldMap dataField, string surveillanceProgram)
            {
                // The program name is inserted as a column identifier, so it must name an existing
                // column of the map table. Results are ordered by laboratory and then by the
                // checked value.
                var getInformationMismatchCommand = $"SELECT DISTINCT I.[{DataFields.ID_LAB.Export_Name}], I.[{DataFields.ID_SAMPLE.Export_Name}], " +
                    $"I.[{DataFields.ID_ISOLATE.Export_Name}], I.[{DataFields.ID_SAMPLE.Export_Name + Constants.OriginalDataFieldsSuffix}], " +
                    $"I.[{DataFields.ID_ISOLATE.Export_Name + Constants.OriginalDataFieldsSuffix}], I.[{dataField.Export_Name}] " +
                    $"FROM [{Constants.ModelA_TempTableName}] I LEFT JOIN [{s_codesDatabaseAlias}].[{dataField.CALNEVIO_Name}_Map] C " +
                    $" ON I.[{dataField.Export_Name}] = C.[{Constants.CodeFieldName}] " +
                    $"WHERE coalesce(I.[{dataField.Export_Name}], @emptyString) <> @emptyString AND C.[{Constants.CodeFieldName}] IS NOT NULL AND C.[{surveillanceProgram}] IS NULL " +
                    $"ORDER BY I.[{DataFields.ID_LAB.Export_Name}], I.[{dataField.Export_Name}]";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(getInformationMismatchCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    return SQLite_Database.GetDataTableFromCommand(cmd);
                }
            }

            /// <summary>
            /// Applies the same rule as the comparison above, written as EXISTS so the DELETE needs
            /// no join. Returns the number of records removed.
            /// </summary>
            private static int SuppressOnFieldWithSurveillanceProgramInconsistency(System.Data.SQLite.SQLiteConnection connection, ExportDataFieldMap dataField, string surveillanceProgram)
            {
                var suppressInformationMismatchCommand = $"DELETE FROM [{Constants.ModelA_TempTableName}] WHERE coalesce([{dataField.Export_Name}], @emptyString) <> @emptyString AND EXISTS " +
                    $"(SELECT 1 FROM [{s_codesDatabaseAlias}].[{dataField.CALNEVIO_Name}_Map] C WHERE [{dataField.Export_Name}] = C.[{Constants.CodeFieldName}] AND C.[{surveillanceProgram}] IS NULL)";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(suppressInformationMismatchCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    return cmd.ExecuteNonQuery();
                }
            }

            /// <summary>
            /// Returns records with the given criteria code in which any antibiotic's
            /// interpretation column holds one of the contradicting codes. The sixth column is not
            /// a record value but the joined list of contradicting codes. The details sheet
            /// therefore shows which set was broken.
            /// </summary>
            private static DataTable CheckForInvalidInterpretationCodes(System.Data.SQLite.SQLiteConnection connection, string interpretationCriteria, List<string> invalidInterpretationCodes)
            {
                // Builds one IN test per drug in Constants.DrugCodeList, with the codes inlined as
                // quoted literals, and joins the tests with OR. Example: two drugs and codes a and
                // b give ([col1] IN ('a', 'b')) OR ([col2] IN ('a', 'b')), where the column names
                // come from InterpretationColumnName.
                var criteriaComparisonSets = Constants.DrugCodeList.Select(c =>
                    $"([{Model_A_Record.InterpretationColumnName(c)}] IN ({string.Join(", ", invalidInterpretationCodes.Select(@int => $"'{@int}'"))}))").ToList();

                // A single quoted literal such as 'a, b', selected as a constant sixth column.
                var caseStatement = $"'{string.Join(", ", invalidInterpretationCodes)}'";

                var getInconsistenciesCommand = $"SELECT DISTINCT [{DataFields.ID_LAB.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name}], [{DataFields.ID_ISOLATE.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name + Constants.OriginalDataFieldsSuffix}], " +
                    $"[{DataFields.ID_ISOLATE.Export_Name + Constants.OriginalDataFieldsSuffix}], {caseStatement} FROM [{Constants.ModelA_TempTableName}] " +
                    $"WHERE [{DataFields.SpecialFields.INT_CRITERIA.Export_Name}] = @criteriaCode AND ({string.Join(" OR ", criteriaComparisonSets)})";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(getInconsistenciesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@criteriaCode", interpretationCriteria);
                    return SQLite_Database.GetDataTableFromCommand(cmd);
                }
            }

            /// <summary>
            /// Deletes the records the query above reports, built from the same per-drug IN tests
            /// and the same criteria parameter.
            /// </summary>
            private static int SuppressInvalidInterpretationCodes(System.Data.SQLite.SQLiteConnection connection, string interpretationCriteria, List<string> invalidInterpretationCodes)
            {
                var criteriaComparisonSets = Constants.DrugCodeList.Select(c =>
                    $"([{Model_A_Record.InterpretationColumnName(c)}] IN ({string.Join(", ", invalidInterpretationCodes.Select(@int => $"'{@int}'"))}))").ToList();

                var suppressInconsistenciesCommand = $"DELETE FROM [{Constants.ModelA_TempTableName}] WHERE [{DataFields.SpecialFields.INT_CRITERIA.Export_Name}] = @criteriaCode " +
                    $"AND ({string.Join(" OR ", criteriaComparisonSets)})";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(suppressInconsistenciesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@criteriaCode", interpretationCriteria);
                    return cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Reports and deletes records that have no value in a mandatory field, where null and the
        /// empty string both count as missing. This library needs no codes database.
        /// </summary>
        public class MissingMandatoryDataCheckLibrary
        {
            /// <summary>
            /// Export column names that must be filled. Each gets its own check and its own DELETE,
            /// in this order.
            /// </summary>
            private static List<string> MandatoryDataFields { get; set; } = new List<string>
            {
                DataFields.ORIGIN.Export_Name,
                DataFields.SPECIES.Export_Name,
                DataFields.ID_LAB.Export_Name,
                DataFields.ID_ISOLATE.Export_Name,
                DataFields.SPECIMEN.Export_Name,
                DataFields.MICROORG.Export_Name,
                DataFields.SpecialFields.GUIDELINE.Export_Name,
                DataFields.SpecialFields.GUIDELINE_VERSION.Export_Name,
                DataFields.SpecialFields.MET_AST.Export_Name,
                DataFields.SpecialFields.INT_CRITERIA.Export_Name
            };

            /// <summary>
            /// Uses one connection and produces one result per mandatory field. The result is
            /// filtered to fields with at least one missing value.
            /// </summary>
            protected internal static List<MessageAndData> GenerateMissingMandatoryDataStatistics(string tempDatabaseFileName)
            {
                List<MessageAndData> AllDataChecksForMandatoryData;

                using (var cn = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    cn.Open();

                    AllDataChecksForMandatoryData = CheckForMissingMandatoryData(cn);
                }

                // Entries with no rows are removed here, so an empty list means every mandatory
                // field is filled in every record.
                return AllDataChecksForMandatoryData.Where(l => l.Data.Rows.Count > 0).ToList();
            }

            /// <summary>
            /// Opens a connection and hands it to the private overload of the same name, which
            /// deletes field by field.
            /// </summary>
            protected internal static int SuppressMissingMandatoryData(string tempDatabaseFileName)
            {
                using (var cn = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    cn.Open();
                    return SuppressMissingMandatoryData(cn);
                }
            }

            /// <summary>
            /// Uses the same summary layout as the other libraries. GenerateExcelReport passes the
            /// missing-data issue list here.
            /// </summary>
            protected internal static void AddSummarySheet(ExcelPackage wb, List<MessageAndData> validityData, int currentSheetNumber)
            {
                var currentSheetName = $"{currentSheetNumber} - {Resources.MissingDataSummary}";
                ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, currentSheetName);

                int rwMain = 1;
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 1, Resources.Message, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 2, Resources.DataField, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 3, Resources.Number, true, false);

                var sortedIssues = validityData.OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                int issueCount = sortedIssues.Count();
                var cellValues = new object[issueCount, 3];

                foreach (var issue in sortedIssues)
                {
                    cellValues[rwMain - 1, 0] = issue.Message;
                    cellValues[rwMain - 1, 1] = issue.FieldName;
                    cellValues[rwMain - 1, 2] = issue.Data.Rows.Count.ToInvariant();
                    rwMain++;
                }

                if (issueCount > 0)
                {
                    sheet.Cells[2, 1, issueCount + 1, 3].Value = cellValues;
                    sheet.Cells[1, 1, issueCount + 1, 3].AutoFilter = true;
                }

                if (sheet.Dimension != null)
                {
                    sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
                }
            }

            /// <summary>
            /// Has seven columns instead of eight, because the missing-data query selects only the
            /// five identifier columns and there is no value to show.
            /// </summary>
            protected internal static void AddDetailsSheet(ExcelPackage wb, List<MessageAndData> validityData, int currentSheetNumber)
            {
                var currentSheetName = $"{currentSheetNumber} - {Resources.MissingDataDetails}";
                ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, currentSheetName);

                int rwMain = 1;
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 1, Resources.Message, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 2, Resources.DataField, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 3, Resources.Laboratory, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 4, Resources.SampleNumber, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 5, Resources.IsolateNumber, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 6, Resources.SampleNumber + " - " + Resources.LocalCode, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 7, Resources.IsolateNumber + " - " + Resources.LocalCode, true, false);

                var sortedIssues = validityData.OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                int totalRows = sortedIssues.Sum(r => r.Data.Rows.Count);
                var cellValues = new object[totalRows, 7];

                foreach (var issue in sortedIssues)
                {
                    for (int i = 0; i < issue.Data.Rows.Count; i++)
                    {
                        var row = issue.Data.Rows[i];
                        cellValues[rwMain - 1, 0] = issue.Message;
                        cellValues[rwMain - 1, 1] = issue.FieldName;
                        // Reads only row[0] to row[4], matching the five columns the missing-data
                        // query returns.
                        cellValues[rwMain - 1, 2] = row[0].ToString();
                        cellValues[rwMain - 1, 3] = "'" + row[1].ToString();
                        cellValues[rwMain - 1, 4] = "'" + row[2].ToString();
                        cellValues[rwMain - 1, 5] = "'" + row[3].ToString();
                        cellValues[rwMain - 1, 6] = "'" + row[4].ToString();
                        rwMain++;
                    }
                }

                if (totalRows > 0)
                {
                    sheet.Cells[2, 1, totalRows + 1, 7].Value = cellValues;
                    sheet.Cells[1, 1, totalRows + 1, 7].AutoFilter = true;
                }

                if (sheet.Dimension != null)
                {
                    sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
                }
            }

            /// <summary>
            /// Builds one MessageAndData per mandatory field, labelled with the field's export
            /// name, including fields with no missing values. The caller filters those out.
            /// </summary>
            private static List<MessageAndData> CheckForMissingMandatoryData(System.Data.SQLite.SQLiteConnection connection)
            {
                var missingDataIssues = new List<MessageAndData>();

                foreach (var exportFieldName in MandatoryDataFields)
                {
                    var dataTable = IdentifyMissingMandatoryValues(connection, exportFieldName);
                    missingDataIssues.Add(new MessageAndData(Resources.ARequiredFieldIsMissing, dataTable, exportFieldName));
                }

                return missingDataIssues;
            }

            /// <summary>
            /// Deletes per field in list order and sums the counts. A record missing several fields
            /// is removed, and counted, by the first field checked.
            /// </summary>
            private static int SuppressMissingMandatoryData(System.Data.SQLite.SQLiteConnection connection)
            {
                var rowsAlteredCount = 0;

                foreach (var exportFieldName in MandatoryDataFields)
                {
                    rowsAlteredCount += SuppressMissingMandatoryValueRows(connection, exportFieldName);
                }

                return rowsAlteredCount;
            }

            /// <summary>
            /// Selects distinct identifier sets of records where the field is null or the empty
            /// string; whitespace-only values do not count as missing. DISTINCT merges records that
            /// share identical identifiers, so this row count can be lower than the number of
            /// records the matching DELETE removes.
            /// </summary>
            private static DataTable IdentifyMissingMandatoryValues(System.Data.SQLite.SQLiteConnection connection, string exportFieldName)
            {
                var getMissingValuesCommand = $"SELECT DISTINCT [{DataFields.ID_LAB.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name}], [{DataFields.ID_ISOLATE.Export_Name}], " +
                    $"[{DataFields.ID_SAMPLE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{DataFields.ID_ISOLATE.Export_Name + Constants.OriginalDataFieldsSuffix}] " +
                    $"FROM [{Constants.ModelA_TempTableName}] WHERE COALESCE([{exportFieldName}], @emptyString) = @emptyString";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(getMissingValuesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);

                    return SQLite_Database.GetDataTableFromCommand(cmd);
                }
            }

            /// <summary>
            /// Applies the same condition as the query above as a DELETE and returns the number of
            /// records removed.
            /// </summary>
            private static int SuppressMissingMandatoryValueRows(System.Data.SQLite.SQLiteConnection connection, string exportFieldName)
            {
                var suppressCommand = $"DELETE FROM [{Constants.ModelA_TempTableName}] WHERE COALESCE([{exportFieldName}], @emptyString) = @emptyString";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(suppressCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    return cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Checks values against lookup tables, coordinates against numeric ranges, and free-text
        /// fields against length limits. It also checks that each record has at least one
        /// antibiotic result. Every check has a matching DELETE used by SuppressInvalidData.
        /// </summary>
        public class ValidityCheckLibrary
        {
            private static readonly string s_codesDatabaseAlias = "Codes";
            /// <summary>
            /// Fields whose non-empty values must appear in the code column of
            /// &lt;CALNEVIO_Name&gt;_Map in the attached codes database.
            /// </summary>
            private static List<ExportDataFieldMap> TableDrivenFields { get; set; } = new List<ExportDataFieldMap>
            {
                DataFields.ORIGIN,
                DataFields.SPECIES,
                DataFields.SPECIES_SCALE,
                DataFields.SPECIES_PROD,
                DataFields.MARKET_CAT,
                DataFields.REASON,
                DataFields.SPECIMEN,
                DataFields.POOLED_SAMPLE,
                DataFields.MICROORG,
                DataFields.MICROORG_SEROTYPE,
                DataFields.RES_PHENOTYPE,
                DataFields.CLONE_STRAIN,
                DataFields.SpecialFields.GUIDELINE,
                DataFields.SpecialFields.MET_AST,
                DataFields.SpecialFields.INT_CRITERIA
            };

            /// <summary>
            /// Each entry is (field, message, range). A value passes when it reads as a number from
            /// -range to range. Example: XCOORD accepts -180 to 180 and YCOORD accepts -90 to 90.
            /// </summary>
            private static List<Tuple<ExportDataFieldMap, string, int>> CoordinateFields { get; set; } = new List<Tuple<ExportDataFieldMap, string, int>>
            {
                new Tuple<ExportDataFieldMap, string, int>(DataFields.XCOORD, Resources.TheProvidedDataValueWasNotInTheExpectedRange, Convert.ToInt32(180)),
                new Tuple<ExportDataFieldMap, string, int>(DataFields.YCOORD, Resources.TheProvidedDataValueWasNotInTheExpectedRange, Convert.ToInt32(90))
            };

            /// <summary>
            /// Fields limited only by their MaxLength.
            /// </summary>
            private static List<ExportDataFieldMap> FreeTextFields { get; set; } = new List<ExportDataFieldMap>
            {
                DataFields.ID_SITE,
                DataFields.ORIGIN_NOTES,
                DataFields.SPECIES_NOTES,
                DataFields.SPECIES_SCALE_NOTES,
                DataFields.SPECIES_PROD_NOTES,
                DataFields.MARKET_CAT_NOTES,
                DataFields.REASON_NOTES,
                DataFields.ID_LAB,
                DataFields.ID_ANIMAL,
                DataFields.ID_SAMPLE,
                DataFields.ID_ISOLATE,
                DataFields.SPECIMEN_NOTES,
                DataFields.STRAIN_NOTES,
                DataFields.SpecialFields.GUIDELINE_VERSION,
                DataFields.GUIDELINE_NOTES
            };

            /// <summary>
            /// Holds both the value column and the interpretation column of every drug, two names
            /// per drug code, for use by the no-testing check.
            /// </summary>
            private static List<string> AntibioticFields { get; set; } = Constants.DrugCodeList.SelectMany(c => new[] { Model_A_Record.ValueColumnName(c), Model_A_Record.InterpretationColumnName(c) }).ToList();

            /// <summary>
            /// Runs the lookup, coordinate, free-text and no-testing checks in that order on one
            /// connection with the codes database attached, then drops entries with no rows.
            /// </summary>
            protected internal static List<MessageAndData> GenerateValidityStatistics(string tempDatabaseFileName)
            {
                List<MessageAndData> AllDataChecksForValidity;

                using (var cn = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    cn.Open();
                    TorroTec.SQLite_Database.AttachDatabase(cn, Globals.s_applicationCodePath + Constants.PrilaLia_Code_Database, s_codesDatabaseAlias);

                    AllDataChecksForValidity = TableDrivenValidations(cn);
                    AllDataChecksForValidity.AddRange(CheckCoordinateFields(cn));
                    AllDataChecksForValidity.AddRange(CheckFreeTextFieldLengths(cn));
                    // The no-testing check always returns a single entry, labelled with the
                    // all-antibiotics resource instead of a field name.
                    AllDataChecksForValidity.AddRange(CheckForLackOfTesting(cn));
                }

                return AllDataChecksForValidity.Where(l => l.Data.Rows.Count > 0).ToList();
            }

            /// <summary>
            /// Runs the four deletions in the same order as the checks and sums them. A record is
            /// counted only by the first deletion that removes it.
            /// </summary>
            protected internal static int SuppressInvalidData(string tempDatabaseFileName)
            {
                using (var cn = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(tempDatabaseFileName)))
                {
                    cn.Open();
                    TorroTec.SQLite_Database.AttachDatabase(cn, Globals.s_applicationCodePath + Constants.PrilaLia_Code_Database, s_codesDatabaseAlias);

                    return SuppressTableDrivenViolations(cn) + SuppressCoordinateViolations(cn) + SuppressFreeTextFieldLengths(cn) + SuppressForLackOfTesting(cn);
                }
            }

            /// <summary>
            /// Uses the same three-column summary layout as the other libraries, under the
            /// validation summary sheet name.
            /// </summary>
            protected internal static void AddSummarySheet(ExcelPackage wb, List<MessageAndData> validityData, int currentSheetNumber)
            {
                var currentSheetName = $"{currentSheetNumber} - {Resources.ValidationSummary}";
                ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, currentSheetName);

                int rwMain = 1;
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 1, Resources.Message, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 2, Resources.DataField, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 3, Resources.Number, true, false);

                var sortedIssues = validityData.OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                int issueCount = sortedIssues.Count();
                var cellValues = new object[issueCount, 3];

                foreach (var issue in sortedIssues)
                {
                    cellValues[rwMain - 1, 0] = issue.Message;
                    cellValues[rwMain - 1, 1] = issue.FieldName;
                    cellValues[rwMain - 1, 2] = issue.Data.Rows.Count.ToInvariant();
                    rwMain++;
                }

                if (issueCount > 0)
                {
                    sheet.Cells[2, 1, issueCount + 1, 3].Value = cellValues;
                    sheet.Cells[1, 1, issueCount + 1, 3].AutoFilter = true;
                }

                if (sheet.Dimension != null)
                {
                    sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
                }
            }

            /// <summary>
            /// Has eight columns. The last holds the rejected value, which each validity query must
            /// return as its sixth column; the no-testing check returns an empty string there.
            /// </summary>
            protected internal static void AddDetailsSheet(ExcelPackage wb, List<MessageAndData> validityData, int currentSheetNumber)
            {
                var currentSheetName = $"{currentSheetNumber} - {Resources.ValidationDetails}";
                ExcelWorksheet sheet = modExcelRoutines.ExcelAddWorksheet(wb, currentSheetName);

                int rwMain = 1;
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 1, Resources.Message, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 2, Resources.DataField, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 3, Resources.Laboratory, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 4, Resources.SampleNumber, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 5, Resources.IsolateNumber, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 6, Resources.SampleNumber + " - " + Resources.LocalCode, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 7, Resources.IsolateNumber + " - " + Resources.LocalCode, true, false);
                modExcelRoutines.ExcelSaveText(sheet, ref rwMain, 0, 8, Resources.InvalidData, true, false);

                var sortedIssues = validityData.OrderByDescending(md => md.Data.Rows.Count).ThenBy(md => md.Message).ThenBy(md => md.FieldName);
                int totalRows = sortedIssues.Sum(r => r.Data.Rows.Count);
                var cellValues = new object[totalRows, 8];

                foreach (var issue in sortedIssues)
                {
                    for (int i = 0; i < issue.Data.Rows.Count; i++)
                    {
                        var row = issue.Data.Rows[i];
                        cellValues[rwMain - 1, 0] = issue.Message;
                        cellValues[rwMain - 1, 1] = issue.FieldName;
                        cellValues[rwMain - 1, 2] = row[0].ToString();
                        cellValues[rwMain - 1, 3] = "'" + row[1].ToString();
                        cellValues[rwMain - 1, 4] = "'" + row[2].ToString();
                        cellValues[rwMain - 1, 5] = "'" + row[3].ToString();
                        cellValues[rwMain - 1, 6] = "'" + row[4].ToString();
                        // row[5] is the checked value, or the constant empty string for the
                        // no-testing check.
                        cellValues[rwMain - 1, 7] = "'" + row[5].ToString();
                        rwMain++;
                    }
                }

                if (totalRows > 0)
                {
                    sheet.Cells[2, 1, totalRows + 1, 8].Value = cellValues;
                    sheet.Cells[1, 1, totalRows + 1, 8].AutoFilter = true;
                }

                if (sheet.Dimension != null)
                {
                    sheet.Cells[sheet.Dimension.Address].AutoFitColumns();
                }
            }

            /// <summary>
            /// Produces one result per lookup field, labelled with its export name and the generic
            /// invalid-values message.
            /// </summary>
            private static List<MessageAndData> TableDrivenValidations(System.Data.SQLite.SQLiteConnection connection)
            {
                var tableValidityIssues = new List<MessageAndData>();

                foreach (var item in TableDrivenFields)
                {
                    var dataTable = IdentifyInvalidValuesFromLookupTable(connection, item);
                    tableValidityIssues.Add(new MessageAndData(Resources.InvalidValues, dataTable, item.Export_Name));
                }

                return tableValidityIssues;
            }

            /// <summary>
            /// Deletes per lookup field in list order and sums the counts.
            /// </summary>
            private static int SuppressTableDrivenViolations(System.Data.SQLite.SQLiteConnection connection)
            {
                var rowsAlteredCount = 0;

                foreach (var item in TableDrivenFields)
                {
                    rowsAlteredCount += SuppressInvalidValuesFromLookupTable(connection, item);
                }

                return rowsAlteredCount;
            }

            /// <summary>
            /// Takes each tuple's own message and range: Item1 is the field, Item2 the message, and
            /// Item3 the bound.
            /// </summary>
            private static List<MessageAndData> CheckCoordinateFields(System.Data.SQLite.SQLiteConnection connection)
            {
                var coordinateFieldIssues = new List<MessageAndData>();

                foreach (var item in CoordinateFields)
                {
                    var dataTable = IdentifyInvalidCoordinatesForField(connection, item.Item1, item.Item3);
                    coordinateFieldIssues.Add(new MessageAndData(item.Item2, dataTable, item.Item1.Export_Name));
                }

                return coordinateFieldIssues;
            }

            /// <summary>
            /// Deletes per coordinate field using the same bound as the check.
            /// </summary>
            private static int SuppressCoordinateViolations(System.Data.SQLite.SQLiteConnection connection)
            {
                var rowsAlteredCount = 0;

                foreach (var item in CoordinateFields)
                {
                    rowsAlteredCount += SuppressInvalidCoordinatesForField(connection, item.Item1, item.Item3);
                }

                return rowsAlteredCount;
            }

            /// <summary>
            /// Produces one result per free-text field, each checked against that field's
            /// MaxLength.
            /// </summary>
            private static List<MessageAndData> CheckFreeTextFieldLengths(System.Data.SQLite.SQLiteConnection connection)
            {
                var lengthValidityIssues = new List<MessageAndData>();

                foreach (var item in FreeTextFields)
                {
                    var dataTable = CheckIndividualFreeTextFieldLength(connection, item);
                    lengthValidityIssues.Add(new MessageAndData(Resources.TheDataValueExceedsTheMaximumAllowedLength, dataTable, item.Export_Name));
                }

                return lengthValidityIssues;
            }

            /// <summary>
            /// Deletes per free-text field and sums the counts.
            /// </summary>
            private static int SuppressFreeTextFieldLengths(System.Data.SQLite.SQLiteConnection connection)
            {
                var rowsAlteredCount = 0;

                foreach (var item in FreeTextFields)
                {
                    rowsAlteredCount += SuppressIndividualFreeTextFieldLength(connection, item);
                }

                return rowsAlteredCount;
            }

            /// <summary>
            /// Reports records in which every antibiotic value column and interpretation column is
            /// null or empty.
            /// </summary>
            private static List<MessageAndData> CheckForLackOfTesting(System.Data.SQLite.SQLiteConnection connection)
            {
                // nullif turns each empty string into null, so coalesce returns the first
                // non-empty antibiotic column, or the empty-string parameter when there is none.
                // Example: if every column is null or '' except one holding '8', coalesce returns
                // '8' and the record passes. A constant '' is selected as the sixth column to fit
                // the eight-column details layout.
                var getOutputWithoutTestResults = $"SELECT DISTINCT [{DataFields.ID_LAB.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name}], [{DataFields.ID_ISOLATE.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{DataFields.ID_ISOLATE.Export_Name + Constants.OriginalDataFieldsSuffix}], '' FROM [{Constants.ModelA_TempTableName}] " +
                    $"WHERE coalesce({string.Join(", ", AntibioticFields.Select(f => $"nullif([{f}], @emptyString)"))}, @emptyString) = @emptyString";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(getOutputWithoutTestResults, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);

                    return new List<MessageAndData> { new MessageAndData(Resources.NoAntimicrobialSusceptibilityTesting, SQLite_Database.GetDataTableFromCommand(cmd), Resources.AllAntibiotics) };
                }
            }

            /// <summary>
            /// Deletes the records the query above reports, using the same coalesce over all
            /// antibiotic columns.
            /// </summary>
            private static int SuppressForLackOfTesting(System.Data.SQLite.SQLiteConnection connection)
            {
                var suppressIncompleteOutputCommand = $"DELETE FROM [{Constants.ModelA_TempTableName}] WHERE coalesce({string.Join(", ", AntibioticFields.Select(f => $"nullif([{f}], @emptyString)"))}, @emptyString) = @emptyString";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(suppressIncompleteOutputCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    return cmd.ExecuteNonQuery();
                }
            }

            /// <summary>
            /// Returns records whose non-empty value has no match in the field's map table. The
            /// LEFT JOIN leaves validCodes.code null exactly when no map row matches. Null and
            /// empty values are excluded, so they are reported only by the missing-data check when
            /// the field is mandatory.
            /// </summary>
            private static DataTable IdentifyInvalidValuesFromLookupTable(System.Data.SQLite.SQLiteConnection connection, ExportDataFieldMap field)
            {
                var getInvalidValuesCommand = $"SELECT DISTINCT [{DataFields.ID_LAB.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name}], [{DataFields.ID_ISOLATE.Export_Name}], " +
                    $"[{DataFields.ID_SAMPLE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{DataFields.ID_ISOLATE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{field.Export_Name}] " +
                    $"FROM [{Constants.ModelA_TempTableName}] output LEFT JOIN [{s_codesDatabaseAlias}].[{field.CALNEVIO_Name}_Map] validCodes ON output.[{field.Export_Name}] = validCodes.[{Constants.CodeFieldName}] " +
                    $"WHERE COALESCE(output.[{field.Export_Name}], @emptyString) <> @emptyString AND validCodes.[{Constants.CodeFieldName}] IS NULL";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(getInvalidValuesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);

                    return SQLite_Database.GetDataTableFromCommand(cmd);
                }
            }

            /// <summary>
            /// Removes the records the lookup check reports. It is written as NOT IN over the map
            /// table's codes instead of a join.
            /// </summary>
            private static int SuppressInvalidValuesFromLookupTable(System.Data.SQLite.SQLiteConnection connection, ExportDataFieldMap field)
            {
                var suppressInvalidValuesCommand = $"DELETE FROM [{Constants.ModelA_TempTableName}] WHERE COALESCE([{field.Export_Name}], @emptyString) <> @emptyString " +
                    $"AND [{field.Export_Name}] NOT IN (SELECT DISTINCT [{Constants.CodeFieldName}] FROM [{s_codesDatabaseAlias}].[{field.CALNEVIO_Name}_Map])";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(suppressInvalidValuesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);

                    return cmd.ExecuteNonQuery();
                }
            }

            /// <summary>
            /// Reports records whose non-empty coordinate is non-numeric or outside -range to
            /// range. Text that does not read as a number casts to 0.0, so a value that casts to
            /// zero but equals neither zero parameter counts as non-numeric. Example with range 90:
            /// 'N/A' casts to 0.0 and is reported, '-95.5' is below -90 and is reported, and '45.2'
            /// passes.
            /// </summary>
            private static DataTable IdentifyInvalidCoordinatesForField(System.Data.SQLite.SQLiteConnection connection, ExportDataFieldMap field, int range)
            {
                var getInvalidCoordinatesCommand = $"SELECT DISTINCT [{DataFields.ID_LAB.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name}], [{DataFields.ID_ISOLATE.Export_Name}], " +
                    $"[{DataFields.ID_SAMPLE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{DataFields.ID_ISOLATE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{field.Export_Name}] " +
                    $"FROM [{Constants.ModelA_TempTableName}] WHERE coalesce([{field.Export_Name}], @emptyString) <> @emptyString AND ((CAST([{field.Export_Name}] AS REAL) = @zeroR " +
                    $"AND [{field.Export_Name}] <> @zeroR AND [{field.Export_Name}] <> @zeroI) OR CAST([{field.Export_Name}] AS REAL) < @negativeMin OR CAST([{field.Export_Name}] AS REAL) > @positiveMax)";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(getInvalidCoordinatesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    cmd.Parameters.AddWithValue("@zeroR", 0.0);
                    cmd.Parameters.AddWithValue("@zeroI", 0);
                    // The bounds are inclusive: exactly -range or range passes, since only < and >
                    // reject a value.
                    cmd.Parameters.AddWithValue("@negativeMin", -range);
                    cmd.Parameters.AddWithValue("@positiveMax", range);

                    return SQLite_Database.GetDataTableFromCommand(cmd);
                }
            }

            /// <summary>
            /// Deletes the records the coordinate check reports, using the same clause and
            /// parameters.
            /// </summary>
            private static int SuppressInvalidCoordinatesForField(System.Data.SQLite.SQLiteConnection connection, ExportDataFieldMap field, int range)
            {
                var suppressInvalidValuesCommand = $"DELETE FROM [{Constants.ModelA_TempTableName}] WHERE coalesce([{field.Export_Name}], @emptyString) <> @emptyString AND " +
                    $"((CAST([{field.Export_Name}] AS REAL) = @zeroR AND [{field.Export_Name}] <> @zeroR AND [{field.Export_Name}] <> @zeroI) " +
                    $"OR CAST([{field.Export_Name}] AS REAL) < @negativeMin OR CAST([{field.Export_Name}] AS REAL) > @positiveMax)";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(suppressInvalidValuesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    cmd.Parameters.AddWithValue("@zeroR", 0.0);
                    cmd.Parameters.AddWithValue("@zeroI", 0);
                    cmd.Parameters.AddWithValue("@negativeMin", -range);
                    cmd.Parameters.AddWithValue("@positiveMax", range);

                    return cmd.ExecuteNonQuery();
                }
            }

            /// <summary>
            /// Reports records whose value for the field is longer than field.MaxLength, as
            /// measured by SQLite length(). Example: with MaxLength 10, an 11-character value is
            /// reported and a 10-character one passes.
            /// </summary>
            private static DataTable CheckIndividualFreeTextFieldLength(System.Data.SQLite.SQLiteConnection connection, ExportDataFieldMap field)
            {
                var getInvalidValuesCommand = $"SELECT DISTINCT [{DataFields.ID_LAB.Export_Name}], [{DataFields.ID_SAMPLE.Export_Name}], [{DataFields.ID_ISOLATE.Export_Name}], " +
                    $"[{DataFields.ID_SAMPLE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{DataFields.ID_ISOLATE.Export_Name + Constants.OriginalDataFieldsSuffix}], [{field.Export_Name}] " +
                    $"FROM [{Constants.ModelA_TempTableName}] WHERE coalesce([{field.Export_Name}], @emptyString) <> @emptyString AND length([{field.Export_Name}]) > @maxLength";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(getInvalidValuesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    cmd.Parameters.AddWithValue("@maxLength", field.MaxLength);

                    return SQLite_Database.GetDataTableFromCommand(cmd);
                }
            }

            /// <summary>
            /// Deletes the records the length check reports, using the same clause and MaxLength.
            /// </summary>
            private static int SuppressIndividualFreeTextFieldLength(System.Data.SQLite.SQLiteConnection connection, ExportDataFieldMap field)
            {
                var suppressInvalidValuesCommand = $"DELETE FROM [{Constants.ModelA_TempTableName}] WHERE coalesce([{field.Export_Name}], @emptyString) <> @emptyString " +
                    $"AND length([{field.Export_Name}]) > @maxLength";

                using (var cmd = new System.Data.SQLite.SQLiteCommand(suppressInvalidValuesCommand, connection))
                {
                    cmd.Parameters.AddWithValue("@emptyString", string.Empty);
                    cmd.Parameters.AddWithValue("@maxLength", field.MaxLength);

                    return cmd.ExecuteNonQuery();
                }
            }
        }
    }
}
