/*
 * Wraps System.Data.SQLite for the program's table files. It builds connection strings, reads a
 * table's columns into DataField arrays or dBASE_Field lists, creates, drops, indexes and reshapes
 * tables, and counts rows or collects distinct values and longest text lengths. It also converts
 * Access or dBase files into SQLite. Most operations come in pairs: an overload taking a file path
 * opens its own connection and delegates to an overload taking an already open SQLiteConnection,
 * so several steps can share one connection. DataField arrays keep a default placeholder at index
 * 0 with real fields from index 1; the schema readers add that slot and the DataField-based table
 * builders skip it. Table creation always drops any existing table of the same name first, so its
 * rows are lost.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Linq;
using System.Text;
using TorroTec.DataManipulation;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public class SQLite_Database
    {
        /// <summary>
        /// Written as the VersionNumber row by CreateSchemaTable when CreateDatabase makes a new
        /// file; the private setter leaves it read-only outside this class.
        /// </summary>
        public static int CALNEVIO_SchemaVersion { get; private set; } = 0; // Incremented whenever CALNEVIO schema must be updated
        /// <summary>
        /// Used only when GetSQLiteConnectionString is asked for pooling; {0} receives the already
        /// escaped file path.
        /// </summary>
        public static string SQLiteConnectionStringTemplate { get; private set; } = @"Data Source={0};Version=3;Pooling=True;Max Pool Size=100;";
        /// <summary>
        /// The default of GetSQLiteConnectionString, so every file-path overload in this class that
        /// calls it without a flag opens an unpooled connection.
        /// </summary>
        public static string SQLiteConnectionStringTemplate_NonPooling { get; private set; } = @"Data Source={0};Version=3;Pooling=False;";
        /// <summary>
        /// Has no {0} slot to format; with SQLite each connection opened on :memory: gets its own
        /// separate database.
        /// </summary>
        public static string SQLiteConnectionString_MemoryDB { get; private set; } = @"Data Source=:memory:;Version=3;New=True;";
        public static long MaximumInsertTransactionRows { get; private set; } = 5000;
        public static int MaximumVariableLimit { get; private set; } = 999;

        /// <summary>
        /// SQLite LIKE wildcard for exactly one character; it must be escaped when a search term
        /// contains it literally.
        /// </summary>
        private const string UnderscoreChar = "_";
        /// <summary>
        /// SQLite LIKE wildcard for any run of characters, including none; FormatLikeFilter also
        /// wraps terms in it for substring search.
        /// </summary>
        private const string PercentChar = "%";

        /// <summary>
        /// Only the table-name slot of the restriction array is filled, so the Columns collection
        /// returns just that table's columns. The result is a sorted copy, which the caller owns,
        /// while the raw schema table is disposed.
        /// </summary>
        public static DataTable Get_SQLiteSchemaDataTable(SQLiteConnection connection, string tableName)
        {
            using (DataTable schema = connection.GetSchema(SQLiteMetaDataCollectionNames.Columns, new string[] { null, null, tableName, null, null }))
            {
                schema.DefaultView.Sort = "ORDINAL_POSITION ASC"; // Sort so fields are returned in the same order as the database, not alphabetically
                // ToTable materialises the view in its sorted order, so the returned copy keeps
                // database column order after schema is disposed.
                return schema.DefaultView.ToTable();
            }
        }

        /// <summary>
        /// Delegates to the DataField reader and converts its output through ManipulationLibrary.
        /// The default loadMaxFieldLengths of true costs one extra query across all text columns.
        /// </summary>
        public static List<KeyValuePair<string, dBASE_Field>> GetTableSchema(SQLiteConnection connection, string tableName, bool loadMaxFieldLengths = true)
        {
            return ManipulationLibrary.ConvertDataFieldRepresentation(GetTableSchema_DataField(connection, tableName, loadMaxFieldLengths));
        }

        /// <summary>
        /// Maps each schema row to a DataField, gives antibiotic fields a fixed length, then sizes
        /// text fields either from the data or with a flat default. The returned array starts with
        /// a placeholder, so real fields begin at index 1, as GenerateFieldSql and
        /// CreateInsertCommand expect.
        /// </summary>
        public static DataField[] GetTableSchema_DataField(SQLiteConnection connection, string tableName, bool loadMaxFieldLengths)
        {
            // Code to convert data types copied from original CALNEVIO .NET version
            using (DataTable schemaTable = Get_SQLiteSchemaDataTable(connection, tableName))
            {
                // Index 0 is a default placeholder; the builders in this class skip it with
                // Skip(1), so it must stay first.
                List<DataField> fields = new List<DataField>() { default };
                foreach (DataRow schemaRow in schemaTable.Rows)
                {
                    // Recommended minimum field length is 16 for text fields and antibiotic fields; load actual maximum length below
                    DataField field = GetDataFieldFromSQLiteSchemaRow(schemaRow);
                    // Antibiotic lengths depend only on the column name, not on stored data: names
                    // matching DiskAntibioticFieldNameRegex get 3, others get 6.
                    if ((field.dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
                    {
                        if (Misc.DiskAntibioticFieldNameRegex.IsMatch(field.dbName))
                        {
                            field.dbLength = 3;
                        }
                        else // Inhibition readings
                        {
                            field.dbLength = 6;
                        }
                    }
                    fields.Add(field);
                }
                if (loadMaxFieldLengths)
                {
                    // One UNION ALL query returns the longest stored length of every text column,
                    // instead of one round trip per column.
                    Dictionary<string, long> longestValues = GetLongestValues(connection, tableName, fields
                        .Where(f => (f.dbType ?? "") == (FieldTypes.Text ?? ""))
                        .Select(f => f.dbName)
                        .ToArray());
                    for (int i = 0, loopTo = fields.Count - 1; i <= loopTo; i++)
                    {
                        var field = fields[i];
                        if ((field.dbType ?? "") == (FieldTypes.Text ?? ""))
                        {
                            // Clamps the measured length to 10..255. For example, longest value 4
                            // becomes 10, 37 stays 37 here, and 300 becomes 255.
                            field.dbLength = Convert.ToInt32(Math.Min(255L, Math.Max(10L, longestValues[field.dbName])));
                            // Rounds a length that is not a multiple of ten up to the next
                            // multiple, capped at 255. For example, 37 gives 3.7 > 3, so it
                            // becomes (3 + 1) * 10 = 40; 255 would give 260 and is capped back to
                            // 255; 40 is left as is.
                            if (field.dbLength > 10 && Math.Floor((double)field.dbLength / 10d) < field.dbLength / 10d)
                                field.dbLength = (int)Math.Min(255, (field.dbLength / 10 + 1) * 10);
                            // The element is read into a local, changed, and written back so the
                            // list holds the updated length.
                            fields[i] = field;
                        }
                    }
                }
                else // Don't need to load exact max lengths for all text fields (this would be appropriate for the Sample Entry form, for example)
                {
                    for (int i = 0, loopTo = fields.Count - 1; i <= loopTo; i++)
                    {
                        var field = fields[i];
                        if ((field.dbType ?? "") == (FieldTypes.Text ?? ""))
                        {
                            // Every text field gets the same length of 15, whatever the data
                            // holds, so no query against the table is run.
                            field.dbLength = 15;
                            fields[i] = field;
                        }
                    }
                }
                return fields.ToArray();
            }
        }

        /// <summary>
        /// SQLite LENGTH counts characters for text values. MAX over an empty table or an all-null
        /// column yields NULL, which is then passed through NullSafeLong.
        /// </summary>
        public static long GetLongestValueLength(SQLiteConnection connection, string tableName, string fieldName)
        {
            using (var cmd = new SQLiteCommand($"SELECT MAX(LENGTH([{fieldName}])) FROM [{tableName}]", connection))
            {
                return DatabaseHelper.NullSafeLong(cmd.ExecuteScalar());
            }
        }

        /// <summary>
        /// Opens its own unpooled connection for the single lookup and closes it on return.
        /// </summary>
        public static Dictionary<string, long> GetLongestValues(string databaseFile, string tableName, string[] fieldNames)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(databaseFile)))
            {
                connection.Open();
                return GetLongestValues(connection, tableName, fieldNames);
            }
        }

        /// <summary>
        /// Builds one SELECT per field, each labelled with the field name, joined by UNION ALL. For
        /// example, fields A and B give "SELECT 'A' AS [FieldName], MAX(LENGTH([A])) ... UNION ALL
        /// SELECT 'B' ...". The result is one row per field, keyed by name.
        /// </summary>
        public static Dictionary<string, long> GetLongestValues(SQLiteConnection connection, string tableName, string[] fieldNames)
        {
            string sqlString = string.Join(" UNION ALL ", fieldNames.Select(f => $"SELECT '{f}' AS [FieldName], MAX(LENGTH([{f}])) AS [LongestValue] FROM [{tableName}]"));
            var result = new Dictionary<string, long>();
            using (var cmd = new SQLiteCommand(sqlString, connection))
            using (var adapter = new SQLiteDataAdapter(cmd))
            using (var results = new DataTable())
            {
                adapter.Fill(results);
                foreach (DataRow row in results.Rows)
                {
                    // Dictionary.Add throws if the same field name was passed twice, since UNION
                    // ALL keeps both labelled rows.
                    result.Add(DatabaseHelper.NullSafeString(row["FieldName"]), DatabaseHelper.NullSafeLong(row["LongestValue"]));
                }
            }
            return result;
        }

        /// <summary>
        /// Returns every distinct value of one column in ascending order. SQLite sorts NULL first
        /// in ascending order, and each value goes through NullSafeString before being added.
        /// </summary>
        public static List<string> GetDistinctValues(SQLiteConnection connection, string tableName, string columnName)
        {
            var entryValueList = new List<string>();
            using (var cmd = new SQLiteCommand($"SELECT DISTINCT [{columnName}] FROM [{tableName}] ORDER BY [{columnName}] ASC", connection))
            using (var reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    entryValueList.Add(DatabaseHelper.NullSafeString(reader[columnName]));
                }
            }
            return entryValueList;
        }

        /// <summary>
        /// Collects distinct values for several text columns in one query. Each SELECT tags its
        /// rows with the column name, and UNION removes repeated (name, value) pairs. The trailing
        /// ORDER BY sorts the whole compound result, so rows arrive grouped by field and each list
        /// fills in ascending value order. A column with no rows gets no dictionary key.
        /// </summary>
        public static Dictionary<string, List<string>> GetAllDistinctValues(SQLiteConnection connection, string tableName, List<string> textColumnNames)
        {
            var result = new Dictionary<string, List<string>>();
            using (var cmd = new SQLiteCommand(string.Join(" UNION ", textColumnNames.Select(c => $"SELECT DISTINCT '{c}' AS [FieldName], [{c}] AS [FieldValue] FROM [{tableName}]")) + " ORDER BY [FieldName] ASC, [FieldValue] ASC", connection))
            using (var reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    string fieldName = DatabaseHelper.NullSafeString(reader["FieldName"]);
                    string fieldValue = DatabaseHelper.NullSafeString(reader["FieldValue"]);
                    // The first row seen for a field creates its list; later rows for that field
                    // append to it.
                    if (result.ContainsKey(fieldName))
                    {
                        result[fieldName].Add(fieldValue);
                    }
                    else
                    {
                        var list = new List<string>() { fieldValue };
                        result.Add(fieldName, list);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Makes another database file reachable on this connection under the alias, as
        /// [alias].[table], until DetachDatabase is called. Single quotes in the path are doubled
        /// so the path survives as an SQL string literal.
        /// </summary>
        public static void AttachDatabase(SQLiteConnection connection, string databaseFile, string databaseAlias)
        {
            using (var cmd = new SQLiteCommand($"ATTACH '{databaseFile.Replace("'", "''")}' AS [{databaseAlias}]", connection))
            {
                cmd.ExecuteNonQuery();
            }
        }

        public static void DetachDatabase(SQLiteConnection connection, string databaseAlias)
        {
            // Here the alias is passed as a quoted string rather than in brackets; SQLite accepts
            // either form for DETACH.
            using (var cmd = new SQLiteCommand($"DETACH DATABASE '{databaseAlias}'", connection))
            {
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Adapts a file path for the provider's connection-string parser, then fills the pooled or
        /// unpooled template. For example, the network path \\host\share\data.db becomes
        /// \\\\host\share\data.db, and a;b.db becomes a\;b.db.
        /// </summary>
        public static string GetSQLiteConnectionString(string databaseFile, bool poolingEnabled = false)
        {
            if (databaseFile.StartsWith(@"\\"))
            {
                databaseFile = @"\\" + databaseFile; // I don't know why, but the SQLite provider requires 4 backslashes to indicate a network database file!
            }
            if (databaseFile.Contains(";"))
            {
                databaseFile = databaseFile.Replace(";", "\\;"); // Filename contains a semicolon; must escape with backslash, otherwise SQLite provider thinks this is a new parameter and throws an exception!
            }
            if (poolingEnabled)
            {
                return string.Format(SQLiteConnectionStringTemplate, databaseFile);
            }
            else
            {
                return string.Format(SQLiteConnectionStringTemplate_NonPooling, databaseFile);
            }
        }

        /// <summary>
        /// Opening the connection creates the file if it does not exist, so no separate file
        /// creation step is needed.
        /// </summary>
        public static void CreateDatabase(string fileName)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(fileName)))
            {
                connection.Open();
                // A new file always gets a SchemaVersion table with one row holding the current
                // CALNEVIO_SchemaVersion.
                CreateSchemaTable(connection);
            }
        }

        /// <summary>
        /// Opens its own connection for the drop-and-create and closes it afterwards.
        /// </summary>
        public static bool CreateSQLiteTableDef(string databaseFile, string tableName, DataField[] fields)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(databaseFile)))
            {
                connection.Open();
                return CreateSQLiteTableDef(connection, tableName, fields);
            }
        }

        /// <summary>
        /// Drops any existing table of this name, so its rows are lost, then creates it from
        /// fields, skipping the placeholder at index 0. It returns true whenever no step throws.
        /// </summary>
        public static bool CreateSQLiteTableDef(SQLiteConnection connection, string tableName, DataField[] fields)
        {
            DropTableIfExists(connection, tableName);
            string fieldSql = GenerateFieldSql(fields);
            InternalCreateTable(connection, tableName, fieldSql);
            return true;
        }

        public static bool CreateSQLiteTableDef(string databaseFile, string tableName, List<KeyValuePair<string, dBASE_Field>> fields)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(databaseFile)))
            {
                connection.Open();
                return CreateSQLiteTableDef(connection, tableName, fields);
            }
        }

        /// <summary>
        /// Same drop-and-create as the DataField overload, but every list entry becomes a column,
        /// since this list carries no placeholder slot.
        /// </summary>
        public static bool CreateSQLiteTableDef(SQLiteConnection connection, string tableName, List<KeyValuePair<string, dBASE_Field>> fields)
        {
            DropTableIfExists(connection, tableName);
            string fieldSql = GenerateFieldSql(fields);
            InternalCreateTable(connection, tableName, fieldSql);
            return true;
        }

        public static void DropTableIfExists(string databaseFile, string tableName)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(databaseFile, false)))
            {
                connection.Open();
                DropTableIfExists(connection, tableName);
            }
        }

        /// <summary>
        /// IF EXISTS makes this a no-op for a missing table, so callers can use it on files that
        /// never had the table.
        /// </summary>
        public static void DropTableIfExists(SQLiteConnection connection, string tableName)
        {
            using (var dropCommand = new SQLiteCommand($"DROP TABLE IF EXISTS [{tableName}]", connection))
            {
                dropCommand.ExecuteNonQuery();
            }
        }

        public static void CreateFieldIndices(string databaseFile, string tableName, string indexName, List<string> fields)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(databaseFile)))
            {
                connection.Open();
                CreateFieldIndices(connection, tableName, indexName, fields);
            }
        }

        /// <summary>
        /// Drops any index of the same name before creating it, so calling again replaces the index
        /// rather than failing. The columns form one composite index in list order.
        /// </summary>
        public static void CreateFieldIndices(SQLiteConnection connection, string tableName, string indexName, List<string> fields)
        {
            using (var deleteIndexCmd = new SQLiteCommand($"DROP INDEX IF EXISTS [{indexName}]", connection))
            {
                deleteIndexCmd.ExecuteNonQuery();
            }
            string fieldSql = string.Join(", ", fields.Select(f => $"[{f}]"));
            using (var createIndexCmd = new SQLiteCommand($"CREATE INDEX [{indexName}] ON [{tableName}] ({fieldSql})", connection))
            {
                createIndexCmd.ExecuteNonQuery();
            }
        }

        public static void AddFieldsToTable(string databaseFile, string tableName, List<DataField> newFields)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(databaseFile)))
            {
                connection.Open();
                AddFieldsToTable(connection, tableName, newFields);
            }
        }

        /// <summary>
        /// Issues one ALTER TABLE per field on a shared command object, with no transaction. If a
        /// later field fails, the columns already added stay. Each type goes through
        /// GetSQLiteDataType, which throws for any type outside its list. The closing VACUUM fails
        /// if the caller has a transaction open on this connection.
        /// </summary>
        public static void AddFieldsToTable(SQLiteConnection connection, string tableName, List<DataField> newFields)
        {
            using (var cmd = new SQLiteCommand())
            {
                cmd.Connection = connection;
                foreach (DataField field in newFields)
                {
                    cmd.CommandText = $"ALTER TABLE [{tableName}] ADD COLUMN [{field.dbName}] {GetSQLiteDataType(field)} NULL";
                    cmd.ExecuteNonQuery();
                }
            }
            VacuumDatabase(connection);
        }

        /// <summary>
        /// SQLite here can't drop columns in place, so the table is rebuilt. The schema is read,
        /// then the removed fields and RowIndex are filtered out and a temp table is made with
        /// RowIndex first. Surviving columns are copied, the old table is dropped and the temp
        /// table renamed. The connection string comes from DatabaseHelper.GetConnectionString
        /// rather than GetSQLiteConnectionString. Names in fieldsToRemove that don't exist are
        /// ignored, and matching ignores case.
        /// </summary>
        public static void RemoveFieldsFromTable(string databaseFile, string tableName, List<string> fieldsToRemove)
        {
            // Load schema of existing table
            using var connection = new SQLiteConnection(DatabaseHelper.GetConnectionString(databaseFile));
            connection.Open();
            // Loaded with the default loadMaxFieldLengths of true, though the list version of
            // GenerateFieldSql reads only each entry's FieldType.
            List<KeyValuePair<string, dBASE_Field>> schema = GetTableSchema(connection, tableName);

            // Build a new schema with the removed fields omitted, preserving the original field order
            schema = schema
                .Where(f => !fieldsToRemove.Any(removed => removed.Equals(f.Key, StringComparison.InvariantCultureIgnoreCase))
                && !f.Key.Equals(DatabaseHelper.RowIndexColumnName, StringComparison.InvariantCultureIgnoreCase))
                .ToList();

            // Comma-separated, bracket-encased, list of remaining field names
            string fieldNamesSql = string.Join(", ", schema.Select(f => $"[{f.Key}]"));

            // Create temporary table for saving
            string tempTableName = "_Temp_" + tableName;
            // GenerateFieldSql recognises RowIndex by name before looking at its type, so this
            // entry becomes the autoincrement primary key in the first column.
            schema.Insert(0, new KeyValuePair<string, dBASE_Field>(DatabaseHelper.RowIndexColumnName, new dBASE_Field(typeof(int), 0L, 20L, 5L)));
            // Any leftover table with the temp name is dropped here, and this happens before the
            // transaction opens.
            CreateSQLiteTableDef(connection, tempTableName, schema);

            // Save data from existing table, then drop it and rename the temp table to take its place
            using (var transaction = connection.BeginTransaction())
            {
                // The INSERT has no column list, so it relies on the temp table's column order
                // being RowIndex followed by fieldNamesSql in the same order. Selecting NULL for
                // RowIndex makes SQLite assign fresh ids, so rows are renumbered.
                using (var copyCmd = new SQLiteCommand($"INSERT INTO [{tempTableName}] SELECT NULL AS [{DatabaseHelper.RowIndexColumnName}], {fieldNamesSql} FROM [{tableName}]", connection))
                {
                    copyCmd.ExecuteNonQuery();
                }

                using (var dropCmd = new SQLiteCommand($"DROP TABLE [{tableName}]", connection))
                {
                    dropCmd.ExecuteNonQuery();
                }

                // If any step before Commit throws, disposing the transaction rolls back, leaving
                // the original table intact beside the temp table.
                using (var renameCmd = new SQLiteCommand($"ALTER TABLE [{tempTableName}] RENAME TO [{tableName}]", connection))
                {
                    renameCmd.ExecuteNonQuery();
                }

                transaction.Commit();
            }

            // Minimize the file size for the new database
            VacuumDatabase(connection);
        }

        public static void VacuumDatabase(string databaseFile)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(databaseFile)))
            {
                connection.Open();
                VacuumDatabase(connection);
            }
        }

        /// <summary>
        /// VACUUM rebuilds the whole file and cannot run inside an open transaction, so callers
        /// here call it only after committing.
        /// </summary>
        public static void VacuumDatabase(SQLiteConnection connection)
        {
            // VACUUM is needed to reduce the size of the file if data has been deleted by INSERT OR UPDATE statements (it won't remove deleted data automatically)
            using (var cmd = new SQLiteCommand("VACUUM", connection))
            {
                cmd.ExecuteNonQuery();
            }
        }

        public static long GetRowCount(string databaseFile, string tableName)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(databaseFile)))
            {
                connection.Open();
                return GetRowCount(connection, tableName);
            }
        }

        /// <summary>
        /// COUNT(1) returns 0 for an empty table rather than NULL.
        /// </summary>
        public static long GetRowCount(SQLiteConnection connection, string tableName)
        {
            using (var cmd = new SQLiteCommand($"SELECT COUNT(1) FROM [{tableName}]", connection))
            {
                return DatabaseHelper.NullSafeLong(cmd.ExecuteScalar());
            }
        }

        /// <summary>
        /// LAST_INSERT_ROWID is tracked per connection, so this must be the connection that did the
        /// insert; it yields 0 if that connection has inserted nothing. Any exception during the
        /// query returns defaultID instead, -1 by default.
        /// </summary>
        public static long GetLastInsertID(SQLiteConnection connection, int defaultID = -1)
        {
            using (var cmd = new SQLiteCommand("SELECT LAST_INSERT_ROWID()", connection))
            {
                try
                {
                    return DatabaseHelper.NullSafeLong(cmd.ExecuteScalar());
                }
                catch
                {
                    return defaultID;
                }
            }
        }

        public static DataTable GetTables(string sqliteFile)
        {
            using (var connection = new SQLiteConnection(GetSQLiteConnectionString(sqliteFile)))
            {
                connection.Open();
                return GetTables(connection);
            }
        }

        /// <summary>
        /// The Tables metadata collection comes back as a disconnected DataTable, so the file-path
        /// overload can return it after closing its connection.
        /// </summary>
        public static DataTable GetTables(SQLiteConnection connection)
        {
            return connection.GetSchema(SQLiteMetaDataCollectionNames.Tables);
        }

        /// <summary>
        /// Chooses the route by input kind. A file already recognised as SQLite throws
        /// ArgumentException. An Access file has its structure read, RowIndex ensured, a fresh
        /// isolates table created, and its rows copied. Anything else is handed to
        /// dBASE_Library.ConvertToSQLite with the threading flag and encoding.
        /// </summary>
        public static void ConvertFileToSQLite(FileNameInfo inputFile, string outputFile, bool multithreadingEnabled, Encoding dBaseEncoding)
        {
            if (inputFile.FileName.IsSQLite())
            {
                throw new ArgumentException(); // Input file is already SQLite database
            }
            else if (inputFile.FileName.IsAccess())
            {
                DataField[] fileFields = Array.Empty<DataField>();
                int isolateCount = 0;
                // Fills fileFields, whose index 0 is the placeholder, and isolateCount through the
                // ref arguments.
                ManipulationLibrary.GetFileStructure(inputFile.FilePath, inputFile.FileName, ref fileFields, ref isolateCount, null);

                // CALNEVIO 5 worksheets don't contain a "RowIndex" column, and/or may not have it in the first column (after adjusting for duplicate tables)
                if (!fileFields.Skip(1).Any(f => (f.dbName ?? "") == (DatabaseHelper.RowIndexColumnName ?? "")))
                {
                    var newFields = new List<DataField>();
                    newFields.Add(default);
                    // Inserted at index 1, right after the new placeholder, so the created table
                    // has RowIndex as its first column.
                    newFields.Add(new DataField() { dbName = DatabaseHelper.RowIndexColumnName, dbType = "INTEGER" });
                    newFields.AddRange(fileFields.Skip(1));
                    fileFields = newFields.ToArray();
                }
                if (CreateSQLiteTableDef(outputFile, DatabaseHelper.IsolatesTableName, fileFields))
                {
                    TransferDataFromAccessToSQLite(inputFile, fileFields, outputFile);
                }
                else
                {
                    throw new Exception();
                }
            }
            else // dBase table
            {
                dBASE_Library.ConvertToSQLite(inputFile.FullPath, outputFile, multithreadingEnabled, dBaseEncoding);
            }
        }

        public static void TransferDataFromAccessToSQLite(FileNameInfo inputFile, DataField[] inputFileFields, string outputFile)
        {
            // Drops the placeholder slot and RowIndex, keeping only the data columns to copy.
            var fields = inputFileFields.Skip(1).Where(f => (f.dbName ?? "") != (DatabaseHelper.RowIndexColumnName ?? "")).Select(f => f.dbName).ToList(); // First field is always blank; RowIndex will be created automatically
            var paramNames = new List<string>();
            for (int i = 0, loopTo = fields.Count - 1; i <= loopTo; i++)
            {
                paramNames.Add($"@{i}");
            }
            string fieldList = string.Join(", ", fields.Select(f => $"[{f}]"));
            string selectSql = $"SELECT {fieldList} FROM [{DatabaseHelper.IsolatesTableName}]";
            string insertFields = string.Join(", ", fields.Select(f => $"[{f}]"));
            string insertParams = string.Join(", ", paramNames);
            string insertSql = $"INSERT INTO [{DatabaseHelper.IsolatesTableName}] ({insertFields}) VALUES ({insertParams})";
            using (var inputFileConnection = new System.Data.OleDb.OleDbConnection(DatabaseHelper.GetConnectionString(inputFile.FullPath)))
            {
                inputFileConnection.Open();
                using (var readCmd = new System.Data.OleDb.OleDbCommand(selectSql, inputFileConnection))
                using (var reader = readCmd.ExecuteReader())
                {
                    if (reader.HasRows)
                    {
                        using (var outputFileConnection = new SQLiteConnection(GetSQLiteConnectionString(outputFile)))
                        {
                            outputFileConnection.Open();
                            using (var transaction = outputFileConnection.BeginTransaction())
                            {
                                using (var insertCmd = new SQLiteCommand(insertSql, outputFileConnection))
                                {
                                    for (int i = 0, loopTo1 = paramNames.Count - 1; i <= loopTo1; i++)
                                        insertCmd.Parameters.Add(new SQLiteParameter(paramNames[i]));
                                    // Prepared once and reused for every row; only the parameter
                                    // values change inside the loop.
                                    insertCmd.Prepare();
                                    while (reader.Read())
                                    {
                                        for (int i = 0, loopTo2 = paramNames.Count - 1; i <= loopTo2; i++)
                                            insertCmd.Parameters[i].Value = reader[i];
                                        insertCmd.ExecuteNonQuery();
                                    }
                                }
                                transaction.Commit();
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds and prepares an INSERT over every field after the placeholder. It replaces
        /// paramDictionary with a map from parameter name to index, so callers can set values by
        /// name without searching Parameters. The caller owns and disposes the returned command.
        /// Parameter names come from ToParameterName, and two fields producing the same name make
        /// Dictionary.Add throw.
        /// </summary>
        public static SQLiteCommand CreateInsertCommand(SQLiteConnection connection, string tableName, DataField[] fields, ref Dictionary<string, int> paramDictionary)
        {
            // Return a prepared SQLite "INSERT" command for a given table schema
            string fieldNames = string.Join(", ", fields.Skip(1).Select(f => $"[{f.dbName}]"));
            var paramNames = fields.Skip(1).Select(f => f.dbName.ToParameterName()).ToList();
            string paramString = string.Join(", ", paramNames);
            var insertCmd = new SQLiteCommand($"INSERT INTO [{tableName}] ({fieldNames}) VALUES ({paramString})", connection);
            paramDictionary = new Dictionary<string, int>();
            for (int i = 0, loopTo = paramNames.Count - 1; i <= loopTo; i++)
                {
                paramDictionary.Add(paramNames[i], i);
                insertCmd.Parameters.Add(new SQLiteParameter(paramNames[i]));
                }
            insertCmd.Prepare();
            return insertCmd;
        }

        /// <summary>
        /// Sets every parameter to DBNull, so a row that leaves a field unset stores NULL instead
        /// of the previous row's value.
        /// </summary>
        public static void ResetAllParameters(SQLiteCommand insertCmd)
        {
            for (int i = 0, loopTo = insertCmd.Parameters.Count - 1; i <= loopTo; i++)
                insertCmd.Parameters[i].Value = DBNull.Value;
        }

        /// <summary>
        /// Only the lower-case DATA_TYPE values integer, text, date, boolean and real are accepted,
        /// and anything else throws. Integer, date, boolean and real return at once with fixed
        /// lengths. Only text falls through to take its length from the schema row, becoming
        /// Antibiotic when Misc.IsAntibioticField matches the name and Text otherwise.
        /// </summary>
        public static DataField GetDataFieldFromSQLiteSchemaRow(DataRow schemaRow)
        {
            // https://www.sqlite.org/datatype3.html (section 3.0)
            // Valid types are: text, numeric, integer, real, blob
            // In Access and dBase tables, NVARCHAR translates to TEXT, NUMERIC translates to DOUBLE, and INT translates to INTEGER;
            // There are no NVARCHAR, NUMERIC, INT or BOOL types in SQLite; other CALNEVIO (dBase) types are handled elsewhere
            var result = new DataField() { dbName = DatabaseHelper.NullSafeString(schemaRow["COLUMN_NAME"]) };
            string dataType = DatabaseHelper.NullSafeString(schemaRow["DATA_TYPE"]) ?? "";
            switch ((dataType ?? ""))
            {
                case "integer":
                    {
                        result.dbType = FieldTypes.Integer_;
                        return result;
                    }

                case "text":
                    {
                        if (Misc.IsAntibioticField(result.dbName))
                        {
                            result.dbType = FieldTypes.Antibiotic;
                        }
                        else
                        {
                            result.dbType = FieldTypes.Text;
                        }

                        break;
                    }

                case "date":
                    {
                        result.dbType = FieldTypes.Date_;
                        result.dbLength = 8;
                        return result;
                    }

                case "boolean":
                    {
                        result.dbType = FieldTypes.Boolean_;
                        result.dbLength = 1;
                        return result;
                    }

                case "real":
                    {
                        result.dbType = FieldTypes.Double_;
                        result.dbLength = 64;
                        return result;
                    }

                default:
                    {
                        throw new Exception(); // Unknown data type
                    }
            }
            // Applies only to text and antibiotic columns. A declared length of 300 becomes 255; a
            // missing length gives -1, since Math.Min(255, -1) is -1. The real length is set later
            // by GetTableSchema_DataField.
            result.dbLength = Math.Min(255, DatabaseHelper.NullSafeInt(schemaRow["CHARACTER_MAXIMUM_LENGTH"], -1)); // Min length is 10 for text fields; for numeric fields we don't care, we use the defaults from dBASE; 255 is the max allowed because first length byte is reserved for storing actual length, so never let actual length be > 255
            return result;
        }

        /// <summary>
        /// Candidates are tried in this order, and the first one absent from the search term is
        /// used. If the term contains all 19, First throws InvalidOperationException.
        /// </summary>
        private static string[] PotentialEscapeChars { get; set; } = new[] { @"\", "/", "$", "#", "@", "!", "`", "~", "=", "+", "-", ";", ":", "{", "}", "[", "]", "<", ">" };

        /// <summary>
        /// When the term has neither wildcard, escapeChar is left at its incoming value and false
        /// is returned.
        /// </summary>
        public static bool LikeEscapeRequired(string searchTerm, ref string escapeChar)
        {
            // Returns True if escape char has been found; passes back the first escape char not found in the search term
            bool escRequired = searchTerm.Contains(UnderscoreChar) || searchTerm.Contains(PercentChar);
            if (escRequired)
            {
                escapeChar = GetEscapeChar(searchTerm);
            }
            return escRequired;
        }

        /// <summary>
        /// For example, "a_b" gets a backslash; "c:\x_1" contains the backslash, so the slash is
        /// used instead.
        /// </summary>
        private static string GetEscapeChar(string searchTerm)
        {
            return PotentialEscapeChars.First(esc => !searchTerm.Contains(esc));
        }

        /// <summary>
        /// Escapes literal wildcards and wraps the term in % for a substring match. For example,
        /// "10%_x" picks a backslash and becomes "%10\%\_x%". For the escapes to take effect, the
        /// query must add an ESCAPE clause with the returned escapeChar. A null or empty term
        /// throws ArgumentException with Resources.NoValue.
        /// </summary>
        public static string FormatLikeFilter(string searchTerm, ref string escapeChar)
        {
            if (string.IsNullOrEmpty(searchTerm))
            {
                throw new ArgumentException(Resources.NoValue);
            }
            if (LikeEscapeRequired(searchTerm, ref escapeChar))
            {
                searchTerm = searchTerm.Replace(UnderscoreChar, escapeChar + UnderscoreChar).Replace(PercentChar, escapeChar + PercentChar);
            }
            return $"{PercentChar}{searchTerm}{PercentChar}"; // Search anywhere in the field (same as LIKE operator)
        }

        /// <summary>
        /// The adapter opens and closes the command's connection itself if it is closed. The
        /// command stays owned by the caller and is not disposed here.
        /// </summary>
        public static DataTable GetDataTableFromCommand(SQLiteCommand cmd)
        {
            var resultTable = new DataTable();
            using (var adapter = new SQLiteDataAdapter(cmd))
            {
                adapter.Fill(resultTable);
                return resultTable;
            }
        }

        /// <summary>
        /// Used by AddFieldsToTable. Antibiotic fields are stored as plain text; any dbType not
        /// listed here throws.
        /// </summary>
        private static string GetSQLiteDataType(DataField field)
        {
            switch ((field.dbType ?? ""))
            {
                case var @case when @case == (FieldTypes.Integer_ ?? ""):
                    {
                        return "integer";
                    }

                case var case1 when case1 == (FieldTypes.Text ?? ""):
                    {
                        return "text";
                    }

                case var case2 when case2 == (FieldTypes.Date_ ?? ""):
                    {
                        return "date";
                    }

                case var case3 when case3 == (FieldTypes.Antibiotic ?? ""):
                    {
                        return "text";
                    }

                case var case4 when case4 == (FieldTypes.Boolean_ ?? ""):
                    {
                        return "boolean";
                    }

                default:
                    {
                        throw new Exception(); // Unknown data type
                    }
            }
        }

        /// <summary>
        /// CREATE TABLE IF NOT EXISTS tolerates an existing table, but the INSERT always runs, so
        /// calling this twice on one file leaves two version rows.
        /// </summary>
        private static void CreateSchemaTable(SQLiteConnection connection)
        {
            using (var schemaTableCmd = new SQLiteCommand("CREATE TABLE IF NOT EXISTS [SchemaVersion] (VersionNumber INTEGER)", connection))
            {
                schemaTableCmd.ExecuteNonQuery();
            }
            using (var versionCmd = new SQLiteCommand("INSERT INTO [SchemaVersion] ([VersionNumber]) VALUES (@verNum)", connection))
            {
                versionCmd.Parameters.AddWithValue("@verNum", CALNEVIO_SchemaVersion);
                versionCmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Plain CREATE TABLE fails if the name exists, which is why both CreateSQLiteTableDef
        /// overloads drop first.
        /// </summary>
        private static void InternalCreateTable(SQLiteConnection connection, string tableName, string fieldSql)
        {
            using (var createCommand = new SQLiteCommand($"CREATE TABLE [{tableName}] ({fieldSql})", connection))
            {
                createCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Turns fields after the placeholder into a column list. A dbType that parses as an
        /// integer throws NotSupportedException, and RowIndex becomes the autoincrement primary
        /// key. DATE, NUMERIC or DOUBLE, INTEGER and BOOLEAN map by exact upper-case match, and
        /// everything else is TEXT. For example, {placeholder, RowIndex, Name "X", Dt "DATE"} gives
        /// "[RowIndex] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT UNIQUE, [Name] TEXT NULL, [Dt]
        /// DATE NULL".
        /// </summary>
        private static string GenerateFieldSql(DataField[] fields)
        {
            return string.Join(", ", fields
                .Skip(1)
                .Select(f =>
                {
                    if (int.TryParse(f.dbType, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, out _))
                    {
                        throw new NotSupportedException("Numeric field type must be converted to text.");
                    }
                    else if ((f.dbName ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))
                    {
                        return $"[{DatabaseHelper.RowIndexColumnName}] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT UNIQUE";
                    }
                    else
                    {
                        string dataType = "TEXT";
                        switch ((f.dbType ?? ""))
                        {
                            case "DATE":
                                {
                                    dataType = "DATE";
                                    break;
                                }

                            case "NUMERIC":
                            case "DOUBLE":
                                {
                                    dataType = "REAL";
                                    break;
                                }

                            case "INTEGER":
                                {
                                    dataType = "INTEGER";
                                    break;
                                }

                            case "BOOLEAN":
                                {
                                    dataType = "BOOLEAN";
                                    break;
                                }
                        }
                        return $"[{f.dbName}] {dataType} NULL";
                    }
                }));
        }

        /// <summary>
        /// Same output shape as the DataField version, but there is no placeholder to skip and
        /// types come from each entry's CLR FieldType. DateTime maps to DATE, float, double and
        /// decimal to REAL, int and long to INTEGER, bool to BOOLEAN, and any other type to TEXT.
        /// </summary>
        private static string GenerateFieldSql(List<KeyValuePair<string, dBASE_Field>> fields)
        {
            return string.Join(", ", fields
                .Select(f =>
                {
                    if ((f.Key ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))
                    {
                        return $"[{DatabaseHelper.RowIndexColumnName}] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT UNIQUE";
                    }
                    else
                    {
                        string dataType = "TEXT";
                        var type = f.Value.FieldType;
                        if (type == typeof(DateTime))
                        {
                            dataType = "DATE";
                        }
                        else if (type == typeof(float) || type == typeof(double) || type == typeof(decimal))
                        {
                            dataType = "REAL";
                        }
                        else if (type == typeof(int) || type == typeof(long))
                        {
                            dataType = "INTEGER";
                        }
                        else if (type == typeof(bool))
                        {
                            dataType = "BOOLEAN";
                        }
                        return $"[{f.Key}] {dataType} NULL";
                    }
                }));
        }
    }
}
