/*
 * Holds the static state shared by the import routines, plus two SQLite output steps.
 * SaveIsolateSQLite is called once per isolate. It binds every export-included BacLink field and
 * 105 ABX result slots to a prepared insert command, then drives the interactive progress display
 * according to how many isolates have been saved. CopyTempFileToExportFile later reads the
 * ExportFile table of the session temporary database. It creates an output isolates table whose
 * antibiotic columns are sorted by test method, name and code, and copies every row into it with
 * one INSERT ... SELECT. Both methods read Globals.BacLinkFields and s_exportAntibioticResults
 * from index 1, leaving index 0 unused.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using TorroTec;
using Microsoft.VisualBasic;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        /// <summary>
        /// Incremented at the start of every SaveIsolateSQLite call, before the insert runs; its
        /// value selects which progress action follows that insert.
        /// </summary>
        private static long s_importedIsolateCount = 0L;
        private static string s_prilaLiaDataYearOverride = string.Empty;
        private static string s_prilaLiaDataRepresentativenessOverride = string.Empty;
        private static string s_prilaLiaSurveillanceProgramOverride = string.Empty;

        private static readonly Dictionary<string, List<DictionaryInfoEntry>> s_codeLists = new Dictionary<string, List<DictionaryInfoEntry>>();
        /// <summary>
        /// Readonly fixes only these dictionary references, so entries can still be added or
        /// removed.
        /// </summary>
        private static readonly Dictionary<string, Dictionary<string, DictionaryInfoEntry>> s_codeDictionaries = new Dictionary<string, Dictionary<string, DictionaryInfoEntry>>();

        /// <summary>
        /// These start as empty jagged arrays, so reading their Length is valid before anything has
        /// been loaded.
        /// </summary>
        private static string[][] s_unmatchedCodesAllFields = Array.Empty<string[]>();
        private static string[][] s_unmatchedCodesAllFieldsPatientNumbers = Array.Empty<string[]>();
        private static string[][] s_unmatchedCodesAllFieldsSpecimenNumbers = Array.Empty<string[]>();
        private static int[][] s_unmatchedCodesAllFieldsNumberOfIsolates = Array.Empty<int[]>();

        /// <summary>
        /// Each of these starts as a one-element array whose only slot is null, whereas
        /// s_ignoredBetaLactamaseCodes starts with zero elements.
        /// </summary>
        private static string[] s_maleCodes = new string[1];
        private static string[] s_femaleCodes = new string[1];
        private static string[] s_otherSexCodes = new string[1];
        private static string[] s_unknownSexCodes = new string[1];
        private static string[] s_ignoredSexCodes = new string[1];
        private static string[] s_ignoredTestMethods = new string[1];
        private static string[] s_ignoredInterpretationCodes = new string[1];
        private static string[] s_ignoredBetaLactamaseCodes = new string[] { };

        /// <summary>
        /// Computed once at type initialization as the current year rounded down to a multiple of
        /// 100; for a year of 2147 it gives 2147 - 47 = 2100.
        /// </summary>
        private static readonly int s_currentCentury = (DateTime.Now.Year - (DateTime.Now.Year % 100));

        /// <summary>
        /// Matches any text whose first character is a digit, so "12abc" matches and "a12" does
        /// not; IgnoreCase has no effect on \d.
        /// </summary>
        private static readonly Regex s_decimalDigitRegex = new Regex(@"^\d", RegexOptions.IgnoreCase | RegexOptions.Compiled);
        /// <summary>
        /// Matches exactly one lowercase letter; without IgnoreCase, "A" and "ab" both fail.
        /// </summary>
        private static readonly Regex s_lowercaseAtoZ = new Regex(@"^[a-z]$", RegexOptions.Compiled);
        /// <summary>
        /// Matches "INT_" followed by exactly three letters, ignoring case, so "int_Amp" matches
        /// but "INT_AMPI" does not.
        /// </summary>
        private static readonly Regex s_prilaLiaInterpretationColumnRegex = new Regex(@"^INT_[A-Z]{3}$", RegexOptions.IgnoreCase | RegexOptions.Compiled);

        /// <summary>
        /// Membership is tested with invariant-culture, case-insensitive comparison, so "microscan
        /// (kentai)" is found as well.
        /// </summary>
        private static readonly HashSet<string> s_standardProcessingFormats = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase)
        {
            BacLinkInputFileFormats.TextDelimited,
            BacLinkInputFileFormats.TextFixedColumns,
            BacLinkInputFileFormats.dBASE,
            BacLinkInputFileFormats.Access,
            BacLinkInputFileFormats.Excel,
            "CROATIA-MIKRA-MDB",
            "CROATIA-MIKRA-TXT",
            BacLinkInputFileFormats.NARMS,
            BacLinkInputFileFormats.Vitek_Observa,
            BacLinkInputFileFormats.Copernico,
            BacLinkInputFileFormats.MICLIS,
            BacLinkInputFileFormats.Cerner_Millennium,
            BacLinkInputFileFormats.Sunquest,
            BacLinkInputFileFormats.MEDITECH,
            BacLinkInputFileFormats.SIRscan,
            "MICROSCAN (KENTAI)",
            "MICROSCAN (MAE)",
            BacLinkInputFileFormats.SensititreExport,
            BacLinkInputFileFormats.MicroscanLabPro,
            "MIC 2000",
            BacLinkInputFileFormats.Vitek_Compact_Vitek2,
            BacLinkInputFileFormats.BD_Epicenter,
            BacLinkInputFileFormats.QUARIVAN_Excel,
            BacLinkInputFileFormats.HISP_India_DHIS2,
            BacLinkInputFileFormats.SILAB_Excel,
            BacLinkInputFileFormats.SILAB_Text,
            BacLinkInputFileFormats.Vitek_MAESTRIA,
            BacLinkInputFileFormats.DEPRECATED_DisaLab,
            BacLinkInputFileFormats.OpenLDR,
            BacLinkInputFileFormats.LabBook,
            BacLinkInputFileFormats.BLIS,
            BacLinkInputFileFormats.SENAITE,
            BacLinkInputFileFormats.ALIS,
            BacLinkInputFileFormats.PrilaLia_Text,
            BacLinkInputFileFormats.PrilaLia_Excel,
            BacLinkInputFileFormats.DalmeRix_CSV,
            BacLinkInputFileFormats.SEDRI_LIMS,
            BacLinkInputFileFormats.Vitek_REAL,
            BacLinkInputFileFormats.Vitek_MYLA,
            BacLinkInputFileFormats.Vitek_KERN,
        };

        /// <summary>
        /// This is the table read from the session temporary database when the final export file is
        /// built.
        /// </summary>
        public static string TempOutputTableName { get; private set; } = "ExportFile";

        /// <summary>
        /// A default HashSet&lt;string&gt;, so lookups against these two fields are case-sensitive.
        /// </summary>
        private static HashSet<string> RequiredFields { get; set; } = new HashSet<string>
        {
            CommonFields.Microbiology.LocalOrganismCode,   // Organism Code
            CommonFields.Specimen.LocalSpecimenCode,       // Specimen Type
        };

        internal static int s_gBatchModeExitCode = 0;


        /// <summary>
        /// Builds the output column layout, creates the isolates table in a new SQLite file, and
        /// fills it from the temp table in a single statement. The temp columns are addressed by
        /// position through the schema, because their names differ from the final names.
        /// </summary>
        private static void CopyTempFileToExportFile(string theOutputFilePath, string theOutputFileName)
        {
            string tempFileSql;

            DataField[] columnDefinitions;

            int iOutputColumn = 1;

            var threeCharacterColumns = new HashSet<string>();

            // main columns - add to table
            columnDefinitions = new DataField[1 + Globals.BacLinkFields.GetUpperBound(0) + s_exportAntibioticResults.GetUpperBound(0) + 1];
            // Both arrays are first sized for slot 0 (unused), the row-index column, every BacLink
            // field and every antibiotic; they are trimmed below once the number of included
            // fields is known.
            var outputColumnIndex = new int[1 + Globals.BacLinkFields.GetUpperBound(0) + s_exportAntibioticResults.GetUpperBound(0) + 1];

            // The row-index column always takes slot 1 and maps to itself.
            var cd = new DataField
            {
                dbName = DatabaseHelper.RowIndexColumnName,
                dbType = "INTEGER",
                dbLength = 20,
                dbScale = 5
            };
            columnDefinitions[iOutputColumn] = cd;
            outputColumnIndex[iOutputColumn] = iOutputColumn;

            // Only fields with IncludeInExport get a slot, so after this loop iOutputColumn equals
            // 1 plus the number of included fields.
            for (int baclinkColumn = 1; baclinkColumn <= Globals.BacLinkFields.GetUpperBound(0); baclinkColumn++)
            {
                ref var exImField = ref Globals.BacLinkFields[baclinkColumn];

                if (!exImField.ImportField.IncludeInExport)
                {
                    continue;
                }

                iOutputColumn++;
                columnDefinitions[iOutputColumn] = exImField.ExportField;
                outputColumnIndex[iOutputColumn] = iOutputColumn;
            }
            // Example: with 40 included fields, iOutputColumn is 41; with 60 antibiotics (upper
            // bound 60), the new length is 41 + 60 + 1 = 102, so the last antibiotic slot is index
            // 101.
            Array.Resize(ref columnDefinitions, iOutputColumn + s_exportAntibioticResults.GetUpperBound(0) + 1);
            Array.Resize(ref outputColumnIndex, iOutputColumn + s_exportAntibioticResults.GetUpperBound(0) + 1);

            using (var table = new System.Data.DataTable())
            {
                table.Columns.AddRange(new System.Data.DataColumn[] {
        new System.Data.DataColumn("Number", typeof(int)),
        new System.Data.DataColumn("Method", typeof(string)),
        new System.Data.DataColumn("Code", typeof(string)),
        new System.Data.DataColumn("Name", typeof(string))
    });

                // Rows are numbered 1 to the upper bound, and Number keeps each antibiotic's
                // original position, which is also its position in the temp table.
                for (int i = 1; i <= s_exportAntibioticResults.Count() - 1; i++)
                {
                    System.Data.DataRow row = table.NewRow();
                    row["Number"] = i;
                    row["Method"] = s_exportAntibioticResults[i].ResultTestMethod.NullSafeString();
                    row["Code"] = s_exportAntibioticResults[i].ResultDrugCode.NullSafeString();
                    row["Name"] = s_exportAntibioticResults[i].ResultDrugName.NullSafeString();

                    table.Rows.Add(row);
                }

                table.AcceptChanges();

                // This sort fixes the order of the antibiotic columns in the output table; the
                // original order survives only through Number.
                var drugView = new System.Data.DataView(table)
                {
                    Sort = $"[{"Method"}] ASC, [{"Name"}] ASC, [{"Code"}] ASC"
                };
                try
                {
                    for (int i = 0, loopTo = drugView.Count - 1; i <= loopTo; i++)
                    {
                        var drug = drugView[i];
                        // Example: with iOutputColumn 41, if antibiotic number 3 sorts first (i =
                        // 0), its definition goes to slot 42 and outputColumnIndex[44] = 42. Temp
                        // column 44 is then written to output column 42.
                        int dataColumn = iOutputColumn + i + 1;
                        int resultColumn = iOutputColumn + drug["Number"].NullSafeInt(-1);
                        outputColumnIndex[resultColumn] = dataColumn;
                        ref var df = ref columnDefinitions[dataColumn];
                        df.dbName = drug["Code"].NullSafeString();
                        df.dbType = "TEXT";
                        df.Description = drug["Name"].NullSafeString();

                        // Method "0" columns get width 3 and are also truncated in the SELECT; "1"
                        // and "2" get width 6. Any other method leaves dbLength as it was.
                        switch (drug["Method"].NullSafeString())
                        {
                            case "0":
                                df.dbLength = 3;
                                threeCharacterColumns.Add(df.dbName);
                                break;

                            case "1":
                                df.dbLength = 6;
                                break;

                            case "2":
                                df.dbLength = 6;
                                break;
                        }
                    }
                }
                finally
                {
                    drugView.Dispose();
                }
            }

            // Indexed by output slot, so the select list comes out in output order; slot 0 stays
            // null and is skipped when the query is joined.
            string[] tempFileSelects = new string[columnDefinitions.Count()];
            //
            // Get field names from schema. This allows SQLite to crosscheck the names when
            // we run the insert statement. This is important because BacLink changes the field
            // names during conversion and does not normally record what the changes are.
            //
            System.Data.DataTable schemaTable = null;
            using (var tempConn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.BacLinkSqlSessionTempFile)))
            {
                tempConn.Open();
                // Column 3 of each schema row is read as that temp column's name, and schema row k
                // describes temp column k + 1.
                schemaTable = SQLite_Database.Get_SQLiteSchemaDataTable(tempConn, TempOutputTableName);
            }

            // The loop walks temp-table positions. outputColumnIndex turns each position into an
            // output slot; for the row-index column and BacLink fields this mapping is the
            // identity.
            for (int columnCounter = 1, loopTo11 = columnDefinitions.Count() - 1; columnCounter <= loopTo11; columnCounter++)
            {
                // The *importedFieldSchema* passed to SQL begins at 0 so subtract 1 from column number
                int importedColumn = outputColumnIndex[columnCounter];
                // This requires the temp table to have at least as many columns as the output
                // layout, in the same original order; otherwise the row lookup throws or picks the
                // wrong source column.
                string importedFieldSchema = schemaTable.Rows[columnCounter - 1][3].NullSafeString();
                string columnName = columnDefinitions[importedColumn].dbName;

                switch (columnName)
                {
                    // A column found in threeCharacterColumns is cut to its first three characters,
                    // the same width given to method "0" columns above.
                    case var @case when threeCharacterColumns.Contains(@case):
                        {
                            tempFileSelects[importedColumn] = string.Format(@"SUBSTR([{0}].[{1}], 1, 3) AS [{2}]", TempOutputTableName, importedFieldSchema, columnName);
                            break;
                        }

                    default:
                        {
                            tempFileSelects[importedColumn] = string.Format(@"[{0}].[{1}] AS [{2}]", TempOutputTableName, importedFieldSchema, columnName);
                            break;
                        }
                }
            }

            // Produces a list like "SELECT [ExportFile].[a] AS [x], ..." in output-column order.
            string selectQuery = "SELECT " + string.Join(", ", tempFileSelects.Skip(1));

            // The field definitions are converted before they are used to create the table.
            TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(columnDefinitions);
            SQLite_Database.CreateDatabase(theOutputFilePath + theOutputFileName);
            // If the table cannot be created, the method returns without copying any rows or
            // reporting a count.
            if (SQLite_Database.CreateSQLiteTableDef(theOutputFilePath + theOutputFileName, DatabaseHelper.IsolatesTableName, columnDefinitions) == false)
            {
                return;
            }

            // The output file is attached to the temp database connection as OutputDB, so a single
            // INSERT ... SELECT moves all rows without reading them into memory.
            using (var cn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.BacLinkSqlSessionTempFile)))
            {
                cn.Open();
                SQLite_Database.AttachDatabase(cn, theOutputFilePath + theOutputFileName, "OutputDB");
                tempFileSql = string.Format(@"INSERT INTO [{0}].[{1}] {2} FROM [{3}]", "OutputDB", DatabaseHelper.IsolatesTableName, selectQuery, TempOutputTableName);
                using (var insertCmd = new SQLiteCommand(tempFileSql, cn))
                {
                    // ExecuteNonQuery returns the number of rows inserted, and that count is
                    // reported only outside batch mode.
                    int recordsInOutputFile = insertCmd.ExecuteNonQuery();
                    if (!Globals.BatchMode)
                    {
                        ConversionRowCountUpdate?.Invoke(recordsInOutputFile);
                    }
                }
            }
        }

        /// <summary>
        /// Writes one isolate through insertCmd. The values are bound by name, so the command text
        /// must use the placeholder names built here: each field's dbName.ToParameterName() and
        /// ABX1 to ABX105.
        /// </summary>
        private static void SaveIsolateSQLite(SQLiteCommand insertCmd)
        {
            s_importedIsolateCount += 1L;

            // Sized for every export-included field plus 105 antibiotic slots (105 - 1 + 1). The
            // two loops below fill it in that same order.
            var parameterList = new SQLiteParameter[Globals.BacLinkFields.Skip(1).Where(x => x.ImportField.IncludeInExport).Count() + 105 - 1 + 1];
            int parameterPtr = 0;

            foreach (var field in Globals.BacLinkFields.Skip(1).Where(x => x.ImportField.IncludeInExport))
            {
                switch (field.ExportField.dbType ?? "")
                {
                    case "DATE":
                        {
                            // A date left at DateTime.MinValue is stored as NULL rather than as a
                            // real date.
                            if (field.ImportField.CurrentCalnevioDate != DateTime.MinValue)
                            {
                                parameterList[parameterPtr] = new SQLiteParameter(field.ExportField.dbName.ToParameterName(), field.ImportField.CurrentCalnevioDate);
                            }
                            else
                            {
                                parameterList[parameterPtr] = new SQLiteParameter(field.ExportField.dbName.ToParameterName(), DBNull.Value);
                            }

                            break;
                        }

                    // Booleans are always bound as a value, so false is stored as false, not NULL.
                    case "BOOLEAN":
                        {
                            parameterList[parameterPtr] = new SQLiteParameter(field.ExportField.dbName.ToParameterName(), field.ImportField.CurrentCalnevioBoolean);
                            break;
                        }

                    default:
                        {
                            // Null or empty text becomes NULL, while whitespace-only text is kept
                            // as it is.
                            if (!string.IsNullOrEmpty(field.ImportField.CurrentCalnevioText))
                            {
                                parameterList[parameterPtr] = new SQLiteParameter(field.ExportField.dbName.ToParameterName(), field.ImportField.CurrentCalnevioText);
                            }
                            else
                            {
                                parameterList[parameterPtr] = new SQLiteParameter(field.ExportField.dbName.ToParameterName(), DBNull.Value);
                            }

                            break;
                        }
                }
                parameterPtr++;
            }

            // All 105 slots are always bound. Example: if s_exportAntibioticResults.Count() is 31,
            // ABX1 to ABX30 may carry results, and ABX31 to ABX105 are NULL, as is any slot with a
            // blank result.
            for (int abxNumber = 1; abxNumber <= 105; abxNumber++)
            {
                if (abxNumber < s_exportAntibioticResults.Count() && !string.IsNullOrWhiteSpace(s_exportAntibioticResults[abxNumber].ResultTestResult))
                {
                    parameterList[parameterPtr] = new SQLiteParameter($"ABX{abxNumber}".ToParameterName(), s_exportAntibioticResults[abxNumber].ResultTestResult);
                }
                else
                {
                    parameterList[parameterPtr] = new SQLiteParameter($"ABX{abxNumber}".ToParameterName(), System.DBNull.Value);
                }
                parameterPtr++;
            }

            // Clearing first stops the previous isolate's parameters from staying on the reused
            // command.
            insertCmd.Parameters.Clear();
            insertCmd.Parameters.AddRange(parameterList);
            _ = insertCmd.ExecuteNonQuery();

            if (!Globals.BatchMode)
            {
                // Progress handling runs after the row has been inserted, so a cancellation
                // detected here does not undo the current isolate.
                switch (s_importedIsolateCount)
                {
                    // For each of the first three isolates, the running count and a sample of the
                    // record are shown, and the conversion timer is paused while the display
                    // loads.
                    case 1L:
                    case 2L:
                    case 3L:
                        {
                            ConversionRowCountUpdate?.Invoke(s_importedIsolateCount);
                            ImportScreenRecord();
                            Globals.ConversionTimer.Stop();

                            var handler = ConversionInitialIsolateDisplay;
                            handler?.Invoke(s_importedIsolateCount, s_conversionSampleDataTable, s_conversionSampleAntibioticDataTable);

                            // This blocks the import thread, polling every 50 ms, until
                            // Globals.ConversionProgressLoadCompleted becomes true; this method
                            // never sets that flag itself.
                            while (!Globals.ConversionProgressLoadCompleted)
                            {
                                System.Threading.Thread.Sleep(50);
                            }

                            // The flag is reset so that the next isolate's wait blocks again until
                            // the display reports completion.
                            Globals.ConversionProgressLoadCompleted = false;
                            Globals.ConversionTimer.Start();
                            // Returning here or breaking has the same effect, since nothing
                            // follows the switch; the cancellation flags themselves are handled by
                            // the caller.
                            if (Globals.SystemCancelConversion || Globals.UserCancelConversion)
                                return;

                            break;
                        }

                    // The fourth isolate opens the progress form and waits on the same completion
                    // flag before it reports the count.
                    case 4L:
                        {
                            ShowConversionProgressFormEvent?.Invoke();
                            while (!Globals.ConversionProgressLoadCompleted)
                            {
                                System.Threading.Thread.Sleep(50);
                            }

                            ConversionRowCountUpdate?.Invoke(s_importedIsolateCount);
                            break;
                        }

                    default:
                        {
                            // The count is reported for every isolate below 10, at every 10th from
                            // 10 to 99, every 100th from 100 to 999, and every 1000th after that.
                            // For example, 300 and 5000 are reported, but 250 and 4500 are not.
                            if (s_importedIsolateCount < 10L || s_importedIsolateCount >= 10L && s_importedIsolateCount < 100L && s_importedIsolateCount % 10L == 0L || s_importedIsolateCount >= 100L && s_importedIsolateCount < 1000L && s_importedIsolateCount % 100L == 0L || s_importedIsolateCount >= 1000L && s_importedIsolateCount % 1000L == 0L)
                            {
                                ConversionRowCountUpdate?.Invoke(s_importedIsolateCount);
                            }

                            break;
                        }
                }
            }
        }
    }
}
