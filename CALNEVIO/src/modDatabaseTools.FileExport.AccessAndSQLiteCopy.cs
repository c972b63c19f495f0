/*
 * Copies the filtered records of an analysis into an output database, either an Access file
 * through OLE DB or a SQLite file. Both routines follow the same path: get the table name base for
 * the analysis part, create the output file if it is missing, and build a 1-based list of the
 * fields to keep from each field's export status. They then look for an existing table whose name
 * contains the base and whose columns match that list in the same order, and otherwise create a
 * new table numbered from the current table count. The Access routine inserts row by row with a
 * prepared positional command fed from an open SQLite reader. The SQLite routine attaches the
 * output file to the caller's connection and copies everything with one INSERT ... SELECT inside a
 * transaction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using TorroTec;
using Microsoft.Win32;
using System.Data;
using System.Collections.Concurrent;
using CALNEVIO.Collections;
using CALNEVIO.Controls;
using CALNEVIO.Dialogs;
using CALNEVIO.Localization;
using static CALNEVIO.Localization.UserInteraction;
using DocumentFormat;
using static CALNEVIO.modGlobal;
using static TorroTec.LegacyDatabaseLibrary;
using static TorroTec.SQLite_Database;
using static TorroTec.DataManipulation.AccessManipulationLibrary;
using static TorroTec.DataManipulation.ExcelManipulationLibrary;
using static TorroTec.DataManipulation.ManipulationLibrary;
using static TorroTec.DataManipulation.dBASE_FileManipulationLibrary;
using static TorroTec.DataManipulation.AccessManipulationLibrary_base;
using static CALNEVIO.Localization.MainMenu;
using static CALNEVIO.Localization.Utilities;
using static CALNEVIO.Localization.Analysis;
using Microsoft.VisualBasic;
using AMRIE;
using EpiInfo.Plugin;
using CSV_Import_Library;
using TorroTec.DataManipulation;
using TorroTec.TestTypes;
using EpiInfo.Plugin.Core;
using System.Data.SQLite;
using System.Data.OleDb;

namespace CALNEVIO
{
    static partial class modDatabaseTools
    {

        /// <summary>
        /// Saves records to a table in an Access file, selecting the fields by their export status.
        /// </summary>
        /// <param name="TheOutputFilePath"> Output file (temporary file, if all analyses are going into a single file). </param>
        /// <param name="inputReader"> Input recordset reader that is being filtered. </param>
        /// <param name="TheDatabaseFields"> Database fields used during SIR/MIC computation. </param>
        /// <param name="TheDatabaseFieldsOtherInfo"> Database fields export information from the database. </param>
        /// <param name="TheColumnHasData"> Columns that contain data for each record. </param>
        /// <param name="TheAnalysisPart"> Which part of the analysis. </param>
        /// <returns>True if successful.</returns>
        /// <remarks>
        /// This function handles column structure matching and schema creation.
        /// When multiple accessExport analyses are processed, all analyses are going into a single file, but with multiple tables.
        /// We expect only the columns from the same study to be added to each table (a user can always combine their own tables)).
        /// </remarks>
        public static bool AccessSaveRecordsetToFile(ref string TheOutputFilePath, ref string TheOutputFileName, SQLiteDataReader inputReader, ref DataField[] TheDatabaseFields, ref DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo, ref bool[] TheColumnHasData, ref int TheAnalysisPart)
        {
            bool ColumnOnly_TheNosocomialRegimenColumn = false;
            bool ColumnOnly_TheNosocomialRegimenResultsColumn = false;
            bool ColumnOnly_TheAMEndColumn = false;
            bool ColumnOnly_TheMICEndColumn = false;
            // Only the returned name base is used below; the four flags passed by reference are
            // not read again in this method.
            string TheAnalysisTableNameBase = modAnalysisRoutines.GetAnalysisInfo(ref TheAnalysisPart, ref TheDatabaseFields, ref TheColumnHasData, ref ColumnOnly_TheNosocomialRegimenColumn, ref ColumnOnly_TheNosocomialRegimenResultsColumn, ref ColumnOnly_TheAMEndColumn, ref ColumnOnly_TheMICEndColumn);
            bool foundMatch = false;
            string matchingTableName = string.Empty;

            int tableNameSuffix;
            bool CheckForCaseInsensitiveFileExists = false;
            // A missing Access file is created empty so the connection opened below has a file to
            // open; an existing file is reused and its tables are kept.
            bool fileExists = FileExists(TheOutputFilePath, TheOutputFileName, false, ref CheckForCaseInsensitiveFileExists);

            if (!fileExists)
            {
                CreateAccessFile(TheOutputFilePath, TheOutputFileName);
            }

            // The field arrays are 1-based here: slot 0 of TheDatabaseFields is never read, and
            // slot 0 of sourceFields stays empty, which is why later code skips one element. The
            // array is sized for the case where every field is kept.
            DataField[] sourceFields = new DataField[TheDatabaseFields.Count() + 1];
            int totalFields = 0;
            for (int fieldIndex = 1, loopTo = TheDatabaseFields.Count() - 1; fieldIndex <= loopTo; fieldIndex++)
            {
                bool includeColumn = false;

                // A nosocomial listing keeps every field whatever its export status.
                if (Globals.Analysis.Study is AnalysisStudyTypes.NosocomialListing)
                {
                    // All columns were selected
                    includeColumn = true;
                }
                else
                {
                    string ColumnExportStatus = TheDatabaseFieldsOtherInfo[fieldIndex].ColumnExportStatus ?? "";

                    // NO_EXPORT drops the field and EXPORT keeps it. EXPORTABLE keeps it only when
                    // TheColumnHasData marks that column as holding data. Any other value,
                    // including an empty or null status, keeps it.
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
                                includeColumn = TheColumnHasData[fieldIndex];
                                break;
                            }

                        default:
                            {
                                includeColumn = true;
                                break;
                            }
                    }

                    // A field whose name matches s_columnFieldsRegex is always kept, overriding
                    // even NO_EXPORT.
                    if (s_columnFieldsRegex.IsMatch(TheDatabaseFields[fieldIndex].dbName))
                    {
                        includeColumn = true;
                    }
                }

                if (includeColumn)
                {
                    // Kept fields are packed from slot 1 upward in their original order; this
                    // order becomes the column order of a new table and the order compared against
                    // existing tables.
                    totalFields += 1;
                    sourceFields[totalFields] = TheDatabaseFields[fieldIndex];
                }
            }

            // Trims the array to slot 0 plus the kept fields, so with 5 kept fields the length
            // becomes 6.
            System.Array.Resize(ref sourceFields, totalFields + 1);
            using (var connection = new OleDbConnection(DatabaseHelper.GetConnectionString(TheOutputFilePath + TheOutputFileName, false)))
            {
                connection.Open();
                using (var schemaTable = connection.GetSchema(OleDbMetaDataCollectionNames.Tables))
                {
                    var view = new DataView(schemaTable);
                    // Only user tables are counted and searched; system tables and views are left
                    // out of both the numbering and the search.
                    view.RowFilter = "[TABLE_TYPE] = 'TABLE'";
                    using (var dataView = view)
                    {
                        // The number of user tables is the base for numbering a new table: with 3
                        // existing tables the next one is named "4 - " followed by the name base.
                        tableNameSuffix = dataView.Count;

                        // Only cluster alerts and the GLASS export reuse an existing table; every
                        // other study always gets a new numbered table in the file.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts || Globals.s_glassExportRunning)
                        {
                            // Now cycle through the access database checking if the table fields match.
                            for (int tableIndex = 0, loopTo1 = dataView.Count - 1; tableIndex <= loopTo1; tableIndex++)
                            {
                                string tableName = (string)DatabaseHelper.NullSafeString(dataView[tableIndex]["TABLE_NAME"]);
                                // Candidates are picked by a substring test on the table name, so
                                // any table whose name contains the base is examined, whatever its
                                // number prefix.
                                if (tableName.Contains(TheAnalysisTableNameBase))
                                {
                                    using (var tableSchema = Get_AccessSchemaDataTable(connection, tableName))
                                    {
                                        // Tables with a different column count are skipped before
                                        // any names are compared.
                                        if (sourceFields.Skip(1).Count() != tableSchema.Rows.Count)
                                        {
                                            continue;
                                        }

                                        bool allFieldsTheSame = true;
                                        // Compares names position by position: schema row i-1 must
                                        // name the same column as sourceFields[i]. The comparison
                                        // is ordinal and case-sensitive, so the same columns in
                                        // another order or casing do not match. The first matching
                                        // table wins.
                                        for (int fieldIndex = 1, loopTo4 = Information.UBound(sourceFields, 1); fieldIndex <= loopTo4; fieldIndex++)
                                        {
                                            string name = (string)DatabaseHelper.NullSafeString(tableSchema.Rows[fieldIndex - 1]["COLUMN_NAME"]);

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
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // The code reads strongFields from index 0, so entry i-1 describes
                // sourceFields[i]; it supplies the column types for a new table and the parameter
                // types for the insert.
                var strongFields = ConvertDataFieldRepresentation(sourceFields);

                string tableDef;

                if (foundMatch)
                {
                    tableDef = matchingTableName;
                }
                else
                {
                    tableNameSuffix += 1;
                    tableDef = string.Format("{0} - {1}", tableNameSuffix, TheAnalysisTableNameBase);
                    // The new table is created through the file path rather than the open
                    // connection, with its columns in sourceFields order.
                    CreateAccessTable(TheOutputFilePath + TheOutputFileName, tableDef, strongFields);
                    // Waits five seconds after creating the table before the insert command is
                    // built and prepared on the open connection.
                    Thread.Sleep(5000);
                }

                // Each column name is bracketed, so names with spaces or reserved words are
                // accepted, and one positional "?" placeholder is written per column.
                string outputFields = string.Join(", ", sourceFields.Skip(1).Select(f => string.Format("[{0}]", f.dbName)));
                string parameters = string.Join(", ", sourceFields.Skip(1).Select(f => "?"));
                string insertCommand = string.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", tableDef, outputFields, parameters);

                using (var command = new OleDbCommand(insertCommand, connection))
                {
                    // OLE DB parameters are positional, so parameters must be added in the same
                    // order as the column list; fieldValues maps each column name to its parameter
                    // position. A repeated dbName makes Dictionary.Add throw.
                    var fieldValues = new Dictionary<string, int>();
                    for (int fieldIndex = 1, loopTo2 = sourceFields.Count() - 1; fieldIndex <= loopTo2; fieldIndex++)
                    {
                        fieldValues.Add(sourceFields[fieldIndex].dbName, fieldIndex - 1);

                        // String parameters carry the column's maximum string length as their
                        // size; other types are given only their mapped OLE DB type.
                        if (strongFields[fieldIndex - 1].Value.FieldType == typeof(string))
                        {
                            command.Parameters.Add(new OleDbParameter("?", MapDataTypeToOleDbDataType(strongFields[fieldIndex - 1].Value.FieldType), (int)strongFields[fieldIndex - 1].Value.MaxStringLength));
                        }
                        else
                        {
                            command.Parameters.Add(new OleDbParameter("?", MapDataTypeToOleDbDataType(strongFields[fieldIndex - 1].Value.FieldType)));
                        }
                    }

                    // Prepared once, so each record only replaces parameter values before
                    // executing.
                    command.Prepare();

                    while (inputReader.Read())
                    {
                        for (int fieldIndex = 1, loopTo3 = sourceFields.Count() - 1; fieldIndex <= loopTo3; fieldIndex++)
                        {
                            string columnName = sourceFields[fieldIndex].dbName;

                            int valueIndex = fieldValues[columnName];
                            // Values are read from the input reader by column name, so every kept
                            // field must exist as a column in the reader's result. Each value,
                            // including DBNull, is passed through unchanged.
                            command.Parameters[valueIndex].Value = inputReader[columnName];
                        }

                        // One INSERT runs per record with no transaction around it, so rows
                        // written before a failure stay in the table.
                        command.ExecuteNonQuery();
                    }
                    // Returns true once the reader is exhausted, including when it yields no rows;
                    // failures surface as exceptions rather than as false.
                    return true;
                }
            }
        }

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
            string TheAnalysisTableNameBase = modAnalysisRoutines.GetAnalysisInfo(ref TheAnalysisPart, ref TheDatabaseFields, ref TheColumnHasData, ref ColumnOnly_TheNosocomialRegimenColumn, ref ColumnOnly_TheNosocomialRegimenResultsColumn, ref ColumnOnly_TheAMEndColumn, ref ColumnOnly_TheMICEndColumn);

            // For CALNEVIO structure output the base becomes the isolates table name, so both
            // matching and creation target that table.
            if (outputToCALNEVIOStructure)
            {
                TheAnalysisTableNameBase = DatabaseHelper.IsolatesTableName;
            }

            bool foundMatch = false;
            string matchingTableName = string.Empty;

            int tableNameSuffix;

            bool CheckForCaseInsensitiveFileExists = false;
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
                                includeColumn = TheColumnHasData[fieldIndex];
                                break;
                            }

                        default:
                            {
                                includeColumn = true;
                                break;
                            }
                    }

                    if (s_columnFieldsRegex.IsMatch(TheDatabaseFields[fieldIndex].dbName))
                    {
                        includeColumn = true;
                    }
                }

                if (includeColumn)
                {
                    totalFields += 1;
                    sourceFields[totalFields] = TheDatabaseFields[fieldIndex];
                }
            }

            // With 5 kept fields the length becomes 7: the empty slot 0, the row index column and
            // the five fields.
            System.Array.Resize(ref sourceFields, totalFields + 1);

            string tableDef;
            using (var outputConnection = new SQLiteConnection(GetSQLiteConnectionString(TheOutputFilePath + TheOutputFileName, false)))
            {
                outputConnection.Open();
                using (var schemaTable = outputConnection.GetSchema(OleDbMetaDataCollectionNames.Tables))
                {
                    var view = new DataView(schemaTable);
                    view.RowFilter = "[TABLE_TYPE] = 'TABLE'";
                    using (var dataView = view)
                    {
                        // Starts one below the user table count, so after the increment a new
                        // table takes the current count: with 2 existing tables it is named "2 - "
                        // followed by the base.
                        tableNameSuffix = dataView.Count - 1;

                        if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts || Globals.s_glassExportRunning)
                        {
                            // Now cycle through the database checking if the table fields match.
                            for (int tableIndex = 0, loopTo1 = dataView.Count - 1; tableIndex <= loopTo1; tableIndex++)
                            {
                                string tableName = (string)DatabaseHelper.NullSafeString(dataView[tableIndex]["TABLE_NAME"]);
                                if (tableName.Contains(TheAnalysisTableNameBase))
                                {
                                    using (var tableSchema = Get_SQLiteSchemaDataTable(outputConnection, tableName))
                                    {
                                        // The count and the names compared include the row index
                                        // column, so an existing table matches only if that column
                                        // comes first.
                                        if (sourceFields.Skip(1).Count() != tableSchema.Rows.Count)
                                        {
                                            continue;
                                        }

                                        bool allFieldsTheSame = true;
                                        for (int fieldIndex = 1, loopTo4 = Information.UBound(sourceFields, 1); fieldIndex <= loopTo4; fieldIndex++)
                                        {
                                            string name = (string)DatabaseHelper.NullSafeString(tableSchema.Rows[fieldIndex - 1]["COLUMN_NAME"]);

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
