/*
 * Merges the isolates tables of several Access, SQLite or dBASE files into one new Access, SQLite,
 * dBASE or comma-separated output, and can hash, delete, cap or coarsen patient fields along the
 * way. MergeMultiple works in two passes. The first reads every input's schema and builds one
 * ordered union of columns, setting aside files whose shared columns differ in type. The second
 * creates the output and copies rows file by file through InsertRowsFromReader,
 * Append_dBASERowsFromReader or AppendTextRowsFromReader, each of which calls
 * ProcessFieldModifications per value when privacy processing is on. Globals.CancelAnalysis is
 * polled between files and rows, and two static events report progress.
 */
using System; using System.Collections.Generic; using System.Data; using System.Data.OleDb; using System.Data.SQLite; using System.IO; using System.Linq; using System.Windows.Forms; using TorroTec; using TorroTec.DataManipulation; using TorroTec.TorroTec_Resources;
namespace CALNEVIO.DataManipulationExtension
{
    /// <summary>
    /// Holds only static helpers and events. All merge state lives in MergeMultiple's locals, apart
    /// from the Globals settings and cancel flag it reads.
    /// </summary>
    internal static class ManipulationLibraryExtension
    {
        /// <summary>
        /// Signature for MergeDataFileUpdate, which MergeMultiple raises before each input file,
        /// compatible or not, with text naming that file.
        /// </summary>
        public delegate void MergeDataFileUpdateEventHandler(string summaryProgressMessage);
        /// <summary>
        /// Signature for MergeProgressUpdate. The row helpers here always pass false and an empty
        /// file name, so only progressCount varies.
        /// </summary>
        public delegate void MergeProgressUpdateEventHandler(bool analyzingData, string fileName, long progressCount);

        /// <summary>
        /// Static, so handlers stay attached across merges until they are removed. It is raised
        /// only when a handler is attached, through the null-conditional invoke.
        /// </summary>
        public static event MergeDataFileUpdateEventHandler MergeDataFileUpdate;
        /// <summary>
        /// Raised by the three row helpers at 100, 200 … 900 rows and then every 1000 rows. The
        /// count covers the current input file only, because each helper starts its own count at
        /// zero.
        /// </summary>
        public static event MergeProgressUpdateEventHandler MergeProgressUpdate;
        /// <summary>
        /// Copies all compatible input files into mappedOutputFile and returns the number of rows
        /// written. It returns 0 when the Access/dBASE size limit or the field limit stops the
        /// merge, which happens before any output is created. Each label is updated only when it is
        /// given. saltString is combined with the laboratory and country codes to salt the hash.
        /// The other flags and options are passed unchanged to ProcessFieldModifications and matter
        /// only when hashPatientInfo is true. A cancel returns the rows written so far.
        /// </summary>
        public static int MergeMultiple(List<FileNameInfo> inputFiles, FileNameInfo mappedOutputFile,
            Label updateLabelControl = null, Label updateIsolateCountLabelControl = null, bool continueOnExceededFields = false,
            bool hashPatientInfo = false, string saltString = "", HashSet<string> encryptedTextFields = null, HashSet<string> deletedTextFields = null, int hashOutputLength = -1,
            bool includeUnderscores = true, bool hexOutput = false,
            string ageOption = "", string dobOption = "", string otherDateOption = "", bool addOrSubtractDays = false, bool addDays = true, int shiftByDays = -1,
            bool useCapturaRules = false)
        {
            // Ordered union of every compatible input's columns. Its order becomes the output
            // column order and the CSV header order, and it is where string lengths are looked up.
            var completeOutputSchema = new List<KeyValuePair<string, dBASE_Field>>();
            // Maps an input path to the names of its columns whose type clashes with the union
            // built so far. Any file listed here is skipped in the copy pass.
            var incompatibleFiles = new Dictionary<string, List<string>>();
            var isolateCount = 0;
            // Set once the 255-field cap has trimmed the schema. It only gates the warning box
            // below.
            var exceededFields = false;
            // Each input's own schema, keyed by full path, so the copy pass does not have to
            // reopen files to learn their columns.
            var tableSchemata = new Dictionary<string, List<KeyValuePair<string, dBASE_Field>>>();
            // Summed byte size of every input, compatible or not, checked against the 2 GB limit
            // for Access and dBASE outputs.
            long inputFilesSize = 0;
            // ReSharper disable once PossibleNullReferenceException
            if (inputFiles.Any(f => (f.FullPath ?? "") == (mappedOutputFile.FullPath ?? ""))) throw new Exception(Resources.PleaseChooseADifferentFileName); // sanity check: the output must never overwrite one of the inputs
            // One Hashing instance serves the whole merge, so the same value hashes to the same
            // text in every input file. The salt is the caller's string followed by the laboratory
            // code and the country code. The using block also disposes it on each early return
            // below.
            using (var hasher = new Hashing(saltString + Globals.Laboratory.LaboratoryCode + Globals.Laboratory.CountryCode))
            {
                // First pass: read schemas only, so the output can be created with its final
                // columns before any row is copied.
                foreach (var inputFile in inputFiles)
                {
                    List<KeyValuePair<string, dBASE_Field>> outputSchema = null;
                    // Input type is decided by the file-name helpers. Anything not recognised as
                    // Access or SQLite is read as a dBASE file.
                    if (inputFile.FileName.IsAccess())
                    {
                        using (var conn = new OleDbConnection(inputFile.FullPath.GetConnectionString()))
                        {
                            conn.Open();
                            // For database inputs only the isolates table is examined. Every query
                            // in the copy pass also reads that table alone.
                            outputSchema = AccessManipulationLibrary.GetTableSchema(conn, DatabaseHelper.IsolatesTableName);
                        }
                    }
                    else if (inputFile.FileName.IsSQLite())
                    {
                        using (var conn = new SQLiteConnection(inputFile.FullPath.GetSQLiteConnectionString()))
                        {
                            conn.Open();
                            outputSchema = SQLite_Database.GetTableSchema(conn, DatabaseHelper.IsolatesTableName, true);
                        }
                    }
                    else
                    {
                        int recordCount = 0;
                        ushort recordLength = 0;
                        // The record count and record length that GetSchema returns through ref
                        // are not used here. Only the converted field list matters.
                        outputSchema = ManipulationLibrary.ConvertDataFieldRepresentation(dBASE_Library.GetSchema(inputFile.FullPath, ref recordCount, ref recordLength));
                    }

                    // Dictionary.Add throws ArgumentException if the same full path appears twice
                    // in inputFiles, which ends the merge before any output is written.
                    tableSchemata.Add(inputFile.FullPath, outputSchema);
                    // A file is judged only against the union of the files before it. Example: if
                    // file A has Age as text and file B has Age as a number, B is listed with Age
                    // and skipped, while A's definition stays in the union. The first file can
                    // never clash.
                    var incompatibleFields = DetermineIncompatibleFields(outputSchema, completeOutputSchema);
                    if (incompatibleFields.Count > 0)
                    {
                        if (incompatibleFiles.ContainsKey(inputFile.FullPath)) incompatibleFiles[inputFile.FullPath].AddRange(incompatibleFields);
                        else incompatibleFiles.Add(inputFile.FullPath, incompatibleFields);
                    }

                    // Only clash-free files add to the union, so a skipped file contributes no
                    // columns and widens none.
                    if (incompatibleFields.Count == 0)
                    {
                        // Columns not yet in the union are appended at the end, which keeps the
                        // order in which they were first seen.
                        var newFields = ManipulationLibrary.DetermineNewFields(outputSchema, completeOutputSchema);
                        completeOutputSchema.AddRange(newFields);

                        // Where this file defines a column larger than the union does, its
                        // definition replaces the union entry in place, so the column keeps its
                        // position. The name match here is exact, with null names treated as empty
                        // strings.
                        var enlargedFields = ManipulationLibrary.DetermineEnlargedFields(outputSchema, completeOutputSchema);
                        enlargedFields.ForEach(f =>
                        {
                            var templateField = completeOutputSchema.First(@out => (@out.Key ?? "") == (f.Key ?? ""));
                            completeOutputSchema[completeOutputSchema.IndexOf(templateField)] = f;
                        });
                    }

                    // file length calculation to help evaluate file size limits when merging multiple files
                    inputFilesSize += new FileInfo(inputFile.FullPath).Length;
                }

                // Any row index definition the inputs carried is dropped and a fixed one is put
                // first. The row index is therefore always column 0 of the output and counts
                // toward the 255-field cap.
                if (completeOutputSchema.Exists(f => (f.Key ?? "") == (DatabaseHelper.RowIndexColumnName ?? "")))
                    completeOutputSchema.RemoveAt(completeOutputSchema.IndexOf(completeOutputSchema.First(f => (f.Key ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))));
                completeOutputSchema.Insert(0, new KeyValuePair<string, dBASE_Field>(DatabaseHelper.RowIndexColumnName, new dBASE_Field(typeof(int), 0, 20, 5)));
                // file size and field count limits for Access and dBASE output
                if (mappedOutputFile.FileName.IsAccess() || (!mappedOutputFile.FileName.IsSQLite() && !mappedOutputFile.FileName.IsText()))
                {
                    // Math.Pow(2, 31) is 2,147,483,648 bytes. The limit is judged from the summed
                    // input sizes, not from the size the output will have. This block runs for
                    // Access output and for any output that is neither SQLite nor text, which is
                    // the dBASE case.
                    if (inputFilesSize > Math.Pow(2, 31))
                    {
                        if (!Globals.s_batchMode) MessageBox.Show(Resources.YourFilesExceedThe2GBFileSizeLimit);
                        // Returning here, before the output is created, leaves no file behind.
                        // Batch mode suppresses the message but still returns 0.
                        return 0;
                    }

                    // Example: a union of 300 columns, row index included, keeps positions 0 to
                    // 254 and drops the last 45 when continueOnExceededFields is true; otherwise
                    // the merge returns 0 with no output. The dropped columns are then left out of
                    // every file's copy, because they no longer match the union.
                    if (completeOutputSchema.Count > 255)
                    {
                        if (!exceededFields && !Globals.s_batchMode) MessageBox.Show(Resources.CALNEVIOCannotIncludeAllOfTheRequestedFields + Environment.NewLine + Environment.NewLine + Resources.TheMaximumNumberOfDataFieldsIs255 + Environment.NewLine + Resources.CALNEVIOWillIncludeAsManyFieldsAsPossible);
                        if (continueOnExceededFields) completeOutputSchema.RemoveRange(255, completeOutputSchema.Count - 255);
                        else return 0;
                        exceededFields = true;
                    }
                }

                // Output is created here only for Access, SQLite and text. A dBASE output is
                // opened by dBASE_Library.Writer inside the copy pass, for each compatible input
                // file that shares columns with the union.
                if (mappedOutputFile.FileName.IsAccess())
                {
                    // The Access file is created from its folder and name given separately. The
                    // isolates table is then built from the full union schema.
                    LegacyDatabaseLibrary.CreateAccessFile(mappedOutputFile.FilePath, mappedOutputFile.FileName);
                    AccessManipulationLibrary.CreateAccessTable(mappedOutputFile.FullPath, DatabaseHelper.IsolatesTableName, completeOutputSchema);
                }
                else if (mappedOutputFile.FileName.IsSQLite())
                {
                    // The SQLite database file is created first, then the isolates table
                    // definition from the union schema.
                    SQLite_Database.CreateDatabase(mappedOutputFile.FullPath);
                    SQLite_Database.CreateSQLiteTableDef(mappedOutputFile.FullPath, DatabaseHelper.IsolatesTableName, completeOutputSchema);
                }
                else if (mappedOutputFile.FileName.IsText())
                {
                    // Create a comma-separated text file with a header row
                    var delimiter = ",";
                    // This writer does not append, so any earlier file at the path is replaced by
                    // just the header. Rows are added later by writers opened in append mode.
                    using (var writer = new System.IO.StreamWriter(mappedOutputFile.FullPath))
                    {
                        // Header cells are quoted with the same delimiter and escape arguments
                        // that AppendTextRowsFromReader passes to ToLine, so header and rows are
                        // formatted alike.
                        writer.WriteLine(string.Join(delimiter, completeOutputSchema.Select(h => h.Key.Quote(delimiter, false, "\"\""))));
                    }
                }

                // Running row index for text output. It is passed by ref so numbering continues
                // across input files instead of restarting at 0 for each.
                var rowIndex = 0;
                // Second pass: copy rows from each file, in the same order as the schema pass.
                foreach (var inputFile in inputFiles)
                {
                    // Checked before each file. Rows already written by earlier files stay in the
                    // output.
                    if (Globals.CancelAnalysis) return isolateCount;
                    MergeDataFileUpdate?.Invoke($"{Resources.DataFile} {inputFile.FilePath}{inputFile.FileName}");

                    // Files with a type clash are skipped here. They still raised the data-file
                    // event above but leave both labels untouched.
                    if (!incompatibleFiles.ContainsKey(inputFile.FullPath))
                    {
                        if (updateLabelControl != null) updateLabelControl.Text = $"{Resources.DataFile}  {inputFile.FileName}";

                        // Keeps the columns of this file that are in the final union, matched
                        // without regard to case and taken in the file's own order. The row index
                        // is left out. AppendTextRowsFromReader adds its own value under that
                        // name, and Dictionary.Add would reject it as a duplicate if it were also
                        // read from the input.
                        var matchedFields = tableSchemata[inputFile.FullPath].Intersect(completeOutputSchema, new KeyComparer()).Where(kvp => (kvp.Key ?? "") != (DatabaseHelper.RowIndexColumnName ?? "")).ToList();
                        // A file with no columns in the union writes nothing but still updates the
                        // count label.
                        if (matchedFields.Count > 0)
                        {
                            // Both lists hold the same bracketed names, taken from this file's
                            // schema. They serve as the SELECT list and the INSERT column list, so
                            // the two line up column for column.
                            var outputFields = matchedFields.Select(kvp => kvp.Key).Select(f => $"[{f}]").ToList();
                            var inputFields = matchedFields.Select(kvp => kvp.Key).Select(f => $"[{f}]").ToList();
                            var inputFieldsString = string.Join(", ", inputFields);

                            // Holds, per parameter index, the longest hash text the target column
                            // can take. SQLite and text outputs get the laboratory's encrypted
                            // field length as it is. Access and dBASE get the smaller of that and
                            // the column's string length in the union. Example: an encrypted
                            // length of 64 and a column of 20 gives 20.
                            var maxFieldLengths = new Dictionary<int, int>();
                            var insertParameters = new List<string>();
                            for (var i = 0; i <= inputFields.Count - 1; i++)
                            {
                                // Parameters are named @0, @1 … in inputFields order, so parameter
                                // i always carries column i.
                                insertParameters.Add($"@{i}");
                                if (mappedOutputFile.FileName.IsSQLite() || mappedOutputFile.FileName.IsText())
                                    maxFieldLengths.Add(i, Globals.Laboratory.EncryptionSettings.EncryptedFieldLength);
                                else
                                {
                                    var y = i;
                                    // The union definition is looked up by exact name with
                                    // brackets stripped. First throws if nothing matches.
                                    maxFieldLengths.Add(i, Convert.ToInt32(Math.Min(Globals.Laboratory.EncryptionSettings.EncryptedFieldLength, completeOutputSchema.First(f => (f.Key ?? "") == (inputFields[y].TrimBrackets() ?? "")).Value.MaxStringLength)));
                                }
                            }

                            var insertParameterString = string.Join(", ", insertParameters);
                            // One INSERT per row, which the helpers below reuse with new parameter
                            // values.
                            var commandText = $"INSERT INTO [{DatabaseHelper.IsolatesTableName}] ({inputFieldsString}) VALUES ({insertParameterString})";

                            // Access output: every input kind is read and inserted through this
                            // one output connection and prepared command.
                            if (mappedOutputFile.FileName.IsAccess())
                            {
                                using (var conn = new OleDbConnection(mappedOutputFile.FullPath.GetConnectionString()))
                                {
                                    conn.Open();
                                    using (var insertCommand = new OleDbCommand(commandText, conn))
                                    {
                                        // OLE DB binds parameters by position, not by the @ names,
                                        // so they must be added in the same order as the INSERT
                                        // column list. Their types come from this file's own
                                        // schema.
                                        for (var i = 0; i <= inputFields.Count - 1; i++)
                                        {
                                            if (matchedFields[i].Value.FieldType == typeof(string))
                                            {
                                                var y = i;
                                                // Text parameters are sized to the union's string
                                                // length for the column, which may be wider than
                                                // this file's own definition.
                                                insertCommand.Parameters.Add(new OleDbParameter(insertParameters[i], matchedFields[i].Value.FieldType.MapDataTypeToOleDbDataType(), Convert.ToInt32(completeOutputSchema.First(f => (f.Key ?? "") == (inputFields[y].TrimBrackets() ?? "")).Value.MaxStringLength)));
                                            }
                                            else insertCommand.Parameters.Add(new OleDbParameter(insertParameters[i], matchedFields[i].Value.FieldType.MapDataTypeToOleDbDataType()));
                                        }

                                        // Prepared once and reused for every row of this file.
                                        insertCommand.Prepare();
                                        // Access to Access can read the input table through the
                                        // output connection by naming the input file in the FROM
                                        // clause, so no second connection is opened.
                                        if (inputFile.FileName.IsAccess())
                                        {
                                            // With hashing, each value must pass through
                                            // ProcessFieldModifications, so rows are read and
                                            // inserted one at a time.
                                            if (hashPatientInfo)
                                            {
                                                using (var selectCommand = new OleDbCommand($"SELECT {inputFieldsString} FROM [;DATABASE={inputFile.FullPath}].[{DatabaseHelper.IsolatesTableName}]", conn))
                                                using (var reader = selectCommand.ExecuteReader())
                                                    isolateCount += InsertRowsFromReader(insertCommand, reader, null, inputFields, insertParameters, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                            }
                                            else
                                            {
                                                // Without hashing, Access copies the whole table in
                                                // one statement, and the count is the rows it
                                                // reports as affected. The target column list is
                                                // given here, so values go in by column name.
                                                using (var insertSelectCommand = new OleDbCommand($"INSERT INTO [{DatabaseHelper.IsolatesTableName}] ({inputFieldsString}) SELECT {inputFieldsString} FROM [;DATABASE={inputFile.FullPath};].[{DatabaseHelper.IsolatesTableName}]", conn))
                                                    isolateCount += insertSelectCommand.ExecuteNonQuery();
                                            }
                                        }
                                        else if (inputFile.FileName.IsSQLite())
                                        {
                                            // SQLite input needs its own connection. Rows go one
                                            // by one through the prepared OLE DB insert, whether
                                            // hashed or not.
                                            var queryString = $"SELECT {inputFieldsString} FROM [{DatabaseHelper.IsolatesTableName}]";
                                            using (var sqliteConn = new SQLiteConnection(inputFile.FullPath.GetSQLiteConnectionString()))
                                            {
                                                sqliteConn.Open();
                                                using (var sqliteSelectCommand = new SQLiteCommand(queryString, sqliteConn))
                                                using (var dataReader = sqliteSelectCommand.ExecuteReader())
                                                    isolateCount += InsertRowsFromReader(insertCommand, dataReader, null, inputFields, insertParameters, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                            }
                                        }
                                        else
                                        {
                                            // dBASE input is read as raw records using the Windows
                                            // OEM encoding chosen for the laboratory's country
                                            // code.
                                            using (var dBASEBinaryReader = new dBASE_Library.Reader(inputFile.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                                isolateCount += InsertRowsFromReader(insertCommand, null, dBASEBinaryReader, inputFields, insertParameters, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                        }
                                    }
                                }
                            }
                            else if (mappedOutputFile.FileName.IsSQLite())
                            {
                                // SQLite output: parameters are created without types, so SQLite
                                // stores whatever values the helpers assign.
                                using (var conn = new SQLiteConnection(mappedOutputFile.FullPath.GetSQLiteConnectionString()))
                                {
                                    conn.Open();
                                    using (var insertCommand = new SQLiteCommand(commandText, conn))
                                    {
                                        for (var i = 0; i <= insertParameters.Count - 1; i++)
                                            insertCommand.Parameters.Add(new SQLiteParameter(insertParameters[i]));

                                        insertCommand.Prepare();
                                        // All rows of one input file go in a single transaction.
                                        // If an exception escapes before Commit, disposing the
                                        // transaction rolls those rows back. A cancel inside a
                                        // helper returns normally and still reaches Commit, so the
                                        // rows written so far are kept.
                                        using (var transaction = conn.BeginTransaction())
                                        {
                                            if (inputFile.FileName.IsAccess())
                                            {
                                                using (var accessConn = new OleDbConnection(inputFile.FullPath.GetConnectionString()))
                                                {
                                                    accessConn.Open();

                                                    // Access input into SQLite output is read through a
                                                    // separate OLE DB connection, row by row, inside the
                                                    // transaction.
                                                    var queryString = $"SELECT {inputFieldsString} FROM [{DatabaseHelper.IsolatesTableName}]";
                                                    using (var accessSelectCommand = new OleDbCommand(queryString, accessConn))
                                                    using (var accessReader = accessSelectCommand.ExecuteReader())
                                                        isolateCount += InsertRowsFromReader(insertCommand, accessReader, null, inputFields, insertParameters, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                                }
                                            }
                                            else if (inputFile.FileName.IsSQLite())
                                            {
                                                // The input database is attached to the output
                                                // connection under the alias InputDB, so its table
                                                // can be read without a second connection.
                                                SQLite_Database.AttachDatabase(conn, inputFile.FullPath, "InputDB");
                                                // With hashing, the attached table is read through
                                                // the same connection that inserts, one row at a
                                                // time.
                                                if (hashPatientInfo)
                                                {
                                                    var selectCommandText = $"SELECT {inputFieldsString} FROM [InputDB].[{DatabaseHelper.IsolatesTableName}]";
                                                    using (var selectCommand = new SQLiteCommand(selectCommandText, conn))
                                                    using (var dataReader = selectCommand.ExecuteReader())
                                                        isolateCount += InsertRowsFromReader(insertCommand, dataReader, null, inputFields, insertParameters, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                                }
                                                else
                                                {
                                                    // Without hashing, the whole table is copied by one
                                                    // INSERT … SELECT inside SQLite, and the count added
                                                    // is the number of rows it reports as changed.
                                                    using (var dBASEInsertCommand = new SQLiteCommand($"INSERT INTO [{DatabaseHelper.IsolatesTableName}] ({inputFieldsString}) SELECT {inputFieldsString} FROM [{"InputDB"}].[{DatabaseHelper.IsolatesTableName}]", conn))
                                                        isolateCount += dBASEInsertCommand.ExecuteNonQuery();
                                                }
                                            }
                                            else
                                            {
                                                // dBASE input into SQLite output goes row by row
                                                // through the prepared insert, inside the same
                                                // transaction.
                                                using (var dBASEBinaryReader = new dBASE_Library.Reader(inputFile.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                                    isolateCount += InsertRowsFromReader(insertCommand, null, dBASEBinaryReader, inputFields, insertParameters, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                            }
                                            transaction.Commit();
                                        }
                                    }
                                }
                            }
                            else if (mappedOutputFile.FileName.IsText())
                            {
                                // The text file is reopened in append mode for each input file,
                                // after the header written when it was created.
                                using (var writer = new System.IO.StreamWriter(mappedOutputFile.FullPath, true))
                                {
                                    if (inputFile.FileName.IsAccess())
                                    {
                                        var queryString = $"SELECT {inputFieldsString} FROM [{DatabaseHelper.IsolatesTableName}]";
                                        using (var accessConn = new OleDbConnection(inputFile.FullPath.GetConnectionString()))
                                        {
                                            accessConn.Open();
                                            using (var accessSelectCommand = new OleDbCommand(queryString, accessConn))
                                            using (var accessReader = accessSelectCommand.ExecuteReader())
                                                isolateCount += AppendTextRowsFromReader(writer, accessReader, null, inputFields, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, ref rowIndex, useCapturaRules);
                                        }
                                    }
                                    else if (inputFile.FileName.IsSQLite())
                                    {
                                        var queryString = $"SELECT {inputFieldsString} FROM [{DatabaseHelper.IsolatesTableName}]";
                                        using (var sqliteConn = new SQLiteConnection(inputFile.FullPath.GetSQLiteConnectionString()))
                                        {
                                            sqliteConn.Open();
                                            using (var sqliteSelectCommand = new SQLiteCommand(queryString, sqliteConn))
                                            using (var dataReader = sqliteSelectCommand.ExecuteReader())
                                                isolateCount += AppendTextRowsFromReader(writer, dataReader, null, inputFields, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, ref rowIndex, useCapturaRules);
                                        }
                                    }
                                    else
                                    {
                                        using (var dBASEBinaryReader = new dBASE_Library.Reader(inputFile.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                            isolateCount += AppendTextRowsFromReader(writer, null, dBASEBinaryReader, inputFields, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, ref rowIndex, useCapturaRules);
                                    }
                                }
                            }
                            else
                            {
                                // A dBASE writer is opened with the full union schema for each
                                // compatible input file, and every input kind feeds rows into it.
                                using (var dBASEBinaryWriter = new dBASE_Library.Writer(mappedOutputFile.FullPath, completeOutputSchema, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                {
                                    if (inputFile.FileName.IsAccess())
                                    {
                                        var queryString = $"SELECT {inputFieldsString} FROM [{DatabaseHelper.IsolatesTableName}]";
                                        using (var accessConn = new OleDbConnection(inputFile.FullPath.GetConnectionString()))
                                        {
                                            accessConn.Open();
                                            using (var accessSelectCommand = new OleDbCommand(queryString, accessConn))
                                            using (var accessReader = accessSelectCommand.ExecuteReader())
                                                isolateCount += Append_dBASERowsFromReader(dBASEBinaryWriter, accessReader, null, inputFields, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                        }
                                    }
                                    else if (inputFile.FileName.IsSQLite())
                                    {
                                        // outputFields holds the same names as inputFields, so
                                        // this SELECT lists the same columns as the other
                                        // branches.
                                        var queryString = $"SELECT {string.Join(", ", outputFields)} FROM [{DatabaseHelper.IsolatesTableName}]";
                                        using (var sqliteConn = new SQLiteConnection(inputFile.FullPath.GetSQLiteConnectionString()))
                                        {
                                            sqliteConn.Open();
                                            using (var sqliteSelectCommand = new SQLiteCommand(queryString, sqliteConn))
                                            using (var dataReader = sqliteSelectCommand.ExecuteReader())
                                                isolateCount += Append_dBASERowsFromReader(dBASEBinaryWriter, dataReader, null, inputFields, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                        }
                                    }
                                    else
                                    {
                                        using (var dBASEBinaryReader = new dBASE_Library.Reader(inputFile.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                            isolateCount += Append_dBASERowsFromReader(dBASEBinaryWriter, null, dBASEBinaryReader, inputFields, completeOutputSchema, hashPatientInfo, maxFieldLengths, hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                    }
                                }
                            }
                        }
                        // Shows the running total over all files copied so far, after each
                        // compatible file.
                        if (updateIsolateCountLabelControl != null) updateIsolateCountLabelControl.Text = $"{Resources.NumberOfIsolates} = {isolateCount}";
                    }
                }
            }

            // Each skipped file is shown as its path, with its clashing field names in parentheses
            // beneath, and files are separated by blank lines. Nothing is shown in batch mode.
            if (incompatibleFiles.Count > 0 && !Globals.s_batchMode) MessageBox.Show(Resources.SomeFilesHaveIncompatibleFieldsAndWereNotMerged + Environment.NewLine + string.Join(Environment.NewLine + Environment.NewLine, incompatibleFiles.Select(k => $"{k.Key}{Environment.NewLine}({string.Join(", ", k.Value.Select(v => v))})")));
            return isolateCount;
        }

        /// <summary>
        /// Writes rows into Access or SQLite through the prepared insertCmd. Only one source is
        /// used: inputReader when it is not null, otherwise dBASEBinaryReader. Returns the sum of
        /// rows the insert reports and stops early on cancel.
        /// </summary>
        private static int InsertRowsFromReader(IDbCommand insertCmd, IDataReader inputReader, dBASE_Library.Reader dBASEBinaryReader, List<string> inputFields, List<string> insertParameters, List<KeyValuePair<string, dBASE_Field>> completeOutputSchema,
            bool encryptPatientInfo, Dictionary<int, int> maxHashedFieldLengths, Hashing hasher,
            HashSet<string> encryptedTextFields, HashSet<string> deletedTextFields, int hashOutputLength, bool includeUnderscores, bool hexOutput,
            string ageOption, string dobOption, string otherDateOption, bool addOrSubtractDays, bool addDays, int shiftByDays,
            bool useCapturaRules)
        {
            var insertCount = 0;
            Dictionary<string, object> dBASERecord = null;
            // Loops until the source runs out.
            while (true)
            {
                if (inputReader != null)
                {
                    if (!inputReader.Read()) break;
                }
                else
                {
                    // A null record from the dBASE reader marks the end of the file and ends the
                    // loop.
                    dBASERecord = dBASEBinaryReader.GetNextRecord(false, null);
                    if (dBASERecord == null) break;
                }
                // Parameters are filled in index order. ProcessFieldModifications finds each value
                // itself by field name.
                if (encryptPatientInfo)
                {
                    for (var i = 0; i <= insertParameters.Count - 1; i++)
                        ((dynamic)insertCmd.Parameters[i]).Value = ProcessFieldModifications(inputReader, dBASERecord, i, inputFields, completeOutputSchema, maxHashedFieldLengths[i], hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                }
                else
                {
                    // Without hashing, reader values are taken by position, which relies on the
                    // SELECT listing columns in inputFields order. dBASE values are taken by name
                    // with brackets stripped.
                    for (var i = 0; i <= insertParameters.Count - 1; i++)
                    {
                        // dynamic lets the same line set Value on OleDbParameter and
                        // SQLiteParameter alike, because IDbCommand.Parameters returns untyped
                        // items.
                        if (inputReader != null) ((dynamic)insertCmd.Parameters[i]).Value = inputReader[i];
                        else ((dynamic)insertCmd.Parameters[i]).Value = dBASERecord[inputFields[i].TrimBrackets()];
                    }
                }
                // Adds what ExecuteNonQuery reports rather than a fixed 1 per row.
                insertCount += insertCmd.ExecuteNonQuery();
                // Checked after each insert, so the count returned matches the rows actually
                // written.
                if (Globals.CancelAnalysis) return insertCount;
                // Example: progress fires at 100, 200 … 900, then at 1000, 2000 and so on. A
                // milestone is hit only when the running sum lands exactly on it.
                if ((insertCount < 1000 && insertCount % 100 == 0) || insertCount % 1000 == 0) MergeProgressUpdate?.Invoke(false, string.Empty, insertCount);
            }
            return insertCount;
        }


        // Find function that retrieves records from the incoming table and feeds them to the outgoing table while modifying or deleting where requested
        // Returns total number of records being appended
        private static int Append_dBASERowsFromReader(dBASE_Library.Writer outputWriter, IDataReader inputReader, dBASE_Library.Reader dBASEBinaryReader, List<string> inputFields, List<KeyValuePair<string, dBASE_Field>> completeOutputSchema,
            bool encryptPatientInfo, Dictionary<int, int> maxHashedFieldLengths, Hashing hasher,
            HashSet<string> encryptedTextFields, HashSet<string> deletedTextFields, int hashOutputLength, bool includeUnderscores, bool hexOutput,
            string ageOption, string dobOption, string otherDateOption, bool addOrSubtractDays, bool addDays, int shiftByDays,
            bool useCapturaRules)
        {
            // Feeds rows to the dBASE writer as name-to-value dictionaries instead of command
            // parameters. The count goes up by one for each record passed to the writer.
            var recordCount = 0;
            Dictionary<string, object> dBASERecord = null;
            while (true)
            {
                // A new dictionary is made for each row, because keys are added with Add and a
                // reused dictionary would throw on the second row.
                var modifiedReaderValues = new Dictionary<string, object>();
                if (inputReader != null)
                {
                    if (!inputReader.Read()) break;
                }
                else
                {
                    dBASERecord = dBASEBinaryReader.GetNextRecord(false, null);
                    if (dBASERecord == null) break;
                }

                // With hashing, keys are the bracket-free names from inputFields and the values
                // are the processed ones.
                if (encryptPatientInfo)
                {
                    for (var i = 0; i <= inputFields.Count - 1; i++)
                    {
                        var fieldValue = ProcessFieldModifications(inputReader, dBASERecord, i, inputFields, completeOutputSchema, maxHashedFieldLengths[i], hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                        modifiedReaderValues.Add(inputFields[i].TrimBrackets(), fieldValue);
                    }
                }
                else if (inputReader != null)
                {
                    // Without hashing, keys are the column names as the reader reports them, which
                    // come from the SELECT list.
                    for (var i = 0; i <= inputReader.FieldCount - 1; i++)
                        modifiedReaderValues.Add(inputReader.GetName(i), inputReader[i]);
                }
                else
                {
                    // Without hashing, the record dictionary from the dBASE reader is handed to
                    // the writer as it is.
                    modifiedReaderValues = dBASERecord;
                }

                outputWriter.UpdateOrAppendRecord(true, modifiedReaderValues);
                recordCount += 1;

                // Checked only after the record just read has been written.
                if (Globals.CancelAnalysis) return recordCount;
                if ((recordCount < 1000 && recordCount % 100 == 0) || recordCount % 1000 == 0) MergeProgressUpdate?.Invoke(false, string.Empty, recordCount);
            }
            return recordCount;
        }

        // Find function that retrieves records from the incoming table and feeds them to the outgoing text file while modifying or deleting where requested
        // Returns total number of records being appended
        private static int AppendTextRowsFromReader(System.IO.StreamWriter writer, IDataReader inputReader, dBASE_Library.Reader dBASEBinaryReader, List<string> inputFields, List<KeyValuePair<string, dBASE_Field>> completeOutputSchema,
            bool encryptPatientInfo, Dictionary<int, int> maxHashedFieldLengths, Hashing hasher,
            HashSet<string> encryptedTextFields, HashSet<string> deletedTextFields, int hashOutputLength, bool includeUnderscores, bool hexOutput,
            string ageOption, string dobOption, string otherDateOption, bool addOrSubtractDays, bool addDays, int shiftByDays, ref int rowIndex, bool useCapturaRules)
        {
            // Writes one CSV line per input record, in union column order, and advances the shared
            // rowIndex for each line.
            int recordCount = 0;
            // Reused for every row and cleared after each line is written.
            var readerValues = new Dictionary<string, string>();
            Dictionary<string, object> dBASERecord = null;
            while (true)
            {
                if (inputReader != null)
                {
                    if (!inputReader.Read()) break;
                }
                else
                {
                    dBASERecord = dBASEBinaryReader.GetNextRecord(false, null);
                    if (dBASERecord == null) break;
                }

                for (var i = 0; i <= inputFields.Count - 1; i++)
                {
                    string fieldName = inputFields[i].TrimBrackets();
                    // With hashing, a DBNull result adds no key, so the column is written as an
                    // empty cell. Other results are turned into text with the Visual Basic
                    // runtime's string conversion.
                    if (encryptPatientInfo)
                    {
                        var fieldValue = ProcessFieldModifications(inputReader, dBASERecord, i, inputFields, completeOutputSchema, maxHashedFieldLengths[i], hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                        if (fieldValue != DBNull.Value) readerValues.Add(fieldName, Microsoft.VisualBasic.CompilerServices.Conversions.ToString(fieldValue));
                    }
                    else if (inputReader!= null)
                    {
                        // Without hashing, the reader's column type decides the text: strings go
                        // through NullSafeString and dates are re-formatted. Any other column
                        // type, such as a number, throws NotImplementedException.
                        Type fieldType = inputReader.GetFieldType(i);
                        if (fieldType == typeof(string))
                        {
                            readerValues.Add(fieldName, inputReader[i].NullSafeString());
                        }
                        else if (fieldType == typeof(DateTime))
                        {
                            // CSV (actually old Dbase files) store dates in plain text making it hard for the csv reader to auto-detect dates
                            // try to reconstruct a date 
                            var parsedDate = inputReader[i].NullSafeDate();
                            // A value that does not yield a date stays out of the dictionary and
                            // becomes an empty cell. A valid date is written with
                            // DateTime.ToString, so its format follows the current culture.
                            if (parsedDate != DateTime.MinValue) readerValues.Add(fieldName, parsedDate.ToString());
                        }
                        else throw new NotImplementedException();
                    }
                    else
                    {
                        // For dBASE records, the runtime type of the stored value decides the
                        // text. Only strings, dates and DBNull are handled, and a number or any
                        // other type throws NotImplementedException.
                        var fieldType = dBASERecord[fieldName].GetType();
                        if (fieldType == typeof(string))
                        {
                            readerValues.Add(fieldName, dBASERecord[fieldName].NullSafeString());
                        }
                        else if (fieldType == typeof(DateTime))
                        {
                            // CSV (actually old Dbase files) store dates in plain text making it hard for the csv reader to auto-detect dates
                            // try to reconstruct a date 
                            var parsedDate = dBASERecord[fieldName].NullSafeDate();
                            if (parsedDate != DateTime.MinValue) readerValues.Add(fieldName, parsedDate.ToString());
                        }
                        else if (fieldType == typeof(DBNull)) // empty CSV cell
                        {
                            readerValues.Add(fieldName, String.Empty);
                        }
                        else throw new NotImplementedException();
                    }
                }
                // The row index is added after the fields. inputFields never includes it, so this
                // Add cannot meet a duplicate.
                readerValues.Add(DatabaseHelper.RowIndexColumnName, rowIndex.ToString());
                rowIndex ++;
                // Every union column is written in order, and columns this file lacks are left
                // empty. Example: a union of row index, Age and Sex, with a file holding only Age
                // at row index 7, gives the cells 7, the age, and an empty Sex.
                var rowLine = completeOutputSchema.Select(field => !readerValues.ContainsKey(field.Key) ? string.Empty : readerValues[field.Key]).ToLine(",", false, "\"\"");
                writer.WriteLine(rowLine);
                recordCount += 1;
                // If these keys were kept, Add would throw on the next row's first key.
                readerValues.Clear(); // values of one row (or table) must not carry over into the next

                // Checked only after the line has been written, so the line just read is never
                // lost.
                if (Globals.CancelAnalysis) return recordCount;
                if ((recordCount < 1000 && recordCount % 100 == 0) || recordCount % 1000 == 0) MergeProgressUpdate?.Invoke(false, string.Empty, recordCount);
            }
            return recordCount;
        }

        // Performs the operation of modifying or deleting data fields according to user settings
        private static object ProcessFieldModifications(IDataReader inputReader, Dictionary<string, object> inputValues, int fieldIndex, List<string> inputFields, 
            List<KeyValuePair<string, dBASE_Field>> completeOutputSchema, int fieldMaxLength, Hashing hasher,
            HashSet<string> encryptedTextFields, HashSet<string> deletedTextFields, int hashOutputLength, bool includeUnderscores, bool hexOutput,
            string ageOption, string dobOption, string otherDateOption, bool addOrSubtractDays, bool addDays, int shiftByDays,
            bool useCapturaRules)
        {
            // Returns the value to store for one field: a hash, DBNull, a capped age, a coarsened
            // or shifted date, or the value unchanged. Checks run in a fixed order, so a field
            // named in both encryptedTextFields and deletedTextFields is hashed, not deleted.
            // fieldName keeps its brackets for the Age and DateOfBirth sets and for the patient ID
            // test. The caller's sets are matched with brackets stripped.
            var fieldName = inputFields[fieldIndex];
            object fieldValue;
            // The value is read by name, so column order does not matter here.
            if (inputReader != null) fieldValue = inputReader[fieldName.TrimBrackets()];
            else fieldValue = inputValues[fieldName.TrimBrackets()];

            // Captura rules override only the age and birth-date options. otherDateOption stays as
            // the caller set it.
            if (useCapturaRules)
            {
                ageOption = DataProtectionConfiguration.AgeProtectionOptions.AgeCaptura;
                dobOption = DataProtectionConfiguration.DateProtectionOptions.YearOfBirthCaptura;
            }

            // Under Captura rules, a fixed list of commonly hashed fields is added to the caller's
            // set.
            if (encryptedTextFields.Contains(fieldName.TrimBrackets()) || (useCapturaRules && DataProtectionConfiguration.CommonlyEncryptedFields.Contains(fieldName.TrimBrackets())))
            {
                var hashableValue = fieldValue.NullSafeString();
                // An empty or whitespace value is never hashed. It becomes DBNull unless the field
                // is the patient ID.
                if (string.IsNullOrWhiteSpace(hashableValue))
                {
                    // An empty patient ID is rebuilt from whichever first, last and full name
                    // columns are among the copied fields. Missing columns count as empty.
                    if ((fieldName ?? "") == (CommonFields.Origin.PatientID.Bracket() ?? ""))
                    {
                        var firstName = string.Empty;
                        var lastName = string.Empty;
                        var fullName = string.Empty;
                        if (inputFields.Contains(CommonFields.Origin.FirstName.Bracket()))
                        {
                            if (inputReader != null) firstName = inputReader[CommonFields.Origin.FirstName].NullSafeString();
                            else firstName = inputValues[CommonFields.Origin.FirstName].NullSafeString();
                        }

                        if (inputFields.Contains(CommonFields.Origin.LastName.Bracket()))
                        {
                            if (inputReader != null) lastName = inputReader[CommonFields.Origin.LastName].NullSafeString();
                            else lastName = inputValues[CommonFields.Origin.LastName].NullSafeString();
                        }

                        if (inputFields.Contains(CommonFields.Origin.FullName.Bracket()))
                        {
                            if (inputReader != null) fullName = inputReader[CommonFields.Origin.FullName].NullSafeString();
                            else fullName = inputValues[CommonFields.Origin.FullName].NullSafeString();
                        }

                        // Generate a patient ID from the name fields when none was recorded
                        var pidString = modDatabaseTools.GeneratePatientIDFromName(firstName, lastName, fullName, 512).ToLowerInvariant();
                        // The generated ID is lower-cased before hashing. If it comes back blank,
                        // the field falls through to DBNull.
                        if (!string.IsNullOrWhiteSpace(pidString))
                        {
                            // The hash length is the smaller of the column limit and
                            // hashOutputLength. Example: a limit of 20 and hashOutputLength of 32
                            // gives 20.
                            return hasher.HashString(pidString, Math.Min(fieldMaxLength, hashOutputLength), '0', includeUnderscores, hexOutput);
                        }
                    }

                    return DBNull.Value;
                }

                // Same length rule as above. With MergeMultiple's default hashOutputLength of -1,
                // the minimum is -1 for any non-negative column limit.
                return hasher.HashString(hashableValue, Math.Min(fieldMaxLength, hashOutputLength), '0', includeUnderscores, hexOutput);
            }

            // Deleted fields always become DBNull. They come from the caller's set or, under
            // Captura rules, from the common list.
            if (deletedTextFields.Contains(fieldName.TrimBrackets()) || (useCapturaRules && DataProtectionConfiguration.CommonlyDeletedFields.Contains(fieldName.TrimBrackets())))
                return DBNull.Value;

            // For age, NoChange returns the value untouched. Delete, a blank age, or an option not
            // handled below all fall through to the DBNull at the end.
            if (AgeField.Contains(fieldName))
            {
                var ageSelection = ageOption ?? "";
                if (ageSelection == (DataProtectionConfiguration.AgeProtectionOptions.NoChange ?? "")) return fieldValue;
                if (ageSelection != (DataProtectionConfiguration.AgeProtectionOptions.Delete ?? ""))
                {
                    var ageString = fieldValue.NullSafeString();
                    if (!string.IsNullOrWhiteSpace(ageString))
                    {
                        // accounts for possible text entries; also gets rid of decimals (floats) and other weirdness
                        var parsedAge = 0;
                        // Any text that is not a plain integer, such as 45.5 or n/a, is replaced
                        // by the text 0. A parsed age above the HIPAA or Captura limit is replaced
                        // by that limit as text; otherwise the original value is returned
                        // unchanged.
                        if (int.TryParse(ageString, out parsedAge))
                        {
                            if (ageSelection == (DataProtectionConfiguration.AgeProtectionOptions.AgeInYears ?? ""))
                                return fieldValue;
                            if (ageSelection == (DataProtectionConfiguration.AgeProtectionOptions.AgeHipaa ?? ""))
                            {
                                if (parsedAge > DateTimeExtensions.MaxHipaaAge)
                                    return DateTimeExtensions.MaxHipaaAge.ToString();
                                else return fieldValue;
                            }
                            if (ageSelection == (DataProtectionConfiguration.AgeProtectionOptions.AgeCaptura ?? ""))
                            {
                                if (parsedAge > DateTimeExtensions.MaxCapturaAge)
                                    return DateTimeExtensions.MaxCapturaAge.ToString();
                                else return fieldValue;
                            }
                        }
                        else { return 0.ToString(); } // protects the data privacy
                    }
                }
            }
            else if (DateOfBirthField.Contains(fieldName))
            {
                // For the birth date, NoChange returns the stored value unshifted. Delete, an
                // unreadable date, or an unhandled option all end in DBNull.
                var dobSelection = dobOption ?? "";
                if (dobSelection == (DataProtectionConfiguration.DateProtectionOptions.NoChange ?? "")) return fieldValue;
                if (dobSelection != (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""))
                {
                    var originalDate = fieldValue.NullSafeDate();
                    // The day shift is applied before any coarsening, so month and year come from
                    // the shifted date.
                    var shiftedDate = originalDate.ApplyDateShift(addOrSubtractDays, addDays, shiftByDays);
                    if (shiftedDate != DateTime.MinValue)
                    {
                        // Example: a shifted date of 17 March 1980 becomes 1 March 1980 for
                        // MonthAndYear and 1 January 1980 for YearOnly.
                        if (dobSelection == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""))
                            return new DateTime(shiftedDate.Year, shiftedDate.Month, 1);
                        if (dobSelection == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""))
                            return new DateTime(shiftedDate.Year, 1, 1);
                        if (dobSelection == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? "") || dobSelection == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthCaptura ?? ""))
                        {
                            // The reference date for the year-of-birth rules is the specimen date
                            // if present and readable, else the date of data entry, else today. It
                            // gets the same shift as the birth date before the conversion.
                            var refDate = DateTime.Now.Date;
                            // default(DateTime) equals DateTime.MinValue, so an absent specimen
                            // column falls through to the entry date.
                            DateTime specimenDate = default(DateTime);
                            if (inputFields.Contains(CommonFields.Specimen.SpecimenDate.Bracket()))
                            {
                                if (inputReader != null) specimenDate = inputReader[CommonFields.Specimen.SpecimenDate].NullSafeDate();
                                else specimenDate = inputValues[CommonFields.Specimen.SpecimenDate].NullSafeDate();
                            }
                            if (specimenDate != DateTime.MinValue) refDate = specimenDate;
                            else if (inputFields.Contains(CommonFields.Hidden.DateOfDataEntry.Bracket()))
                            {
                                DateTime dateOfEntry;
                                if (inputReader != null) dateOfEntry = inputReader[CommonFields.Hidden.DateOfDataEntry].NullSafeDate();
                                else dateOfEntry = inputValues[CommonFields.Hidden.DateOfDataEntry].NullSafeDate();
                                if (dateOfEntry != DateTime.MinValue) refDate = dateOfEntry;
                            }
                            refDate = refDate.ApplyDateShift(addOrSubtractDays, addDays, shiftByDays);

                            // This choice reads dobOption, which under Captura rules has already
                            // been set to YearOfBirthCaptura, so the Captura conversion is taken.
                            if ((dobOption ?? "") == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? "")) shiftedDate = shiftedDate.ToHipaaDate(refDate); // all this intermediate process does is ensure a proper age of the client to match YOB, which itself is somewhat arbitrary
                            else shiftedDate = shiftedDate.ToCapturaDate(refDate);

                            // A MinValue result from the conversion ends in DBNull.
                            if (shiftedDate != DateTime.MinValue) { return shiftedDate; }
                        }
                    }
                }
            }
            else if (completeOutputSchema.Find(f => (f.Key ?? "") == (fieldName.TrimBrackets() ?? "")).Value.FieldType == typeof(DateTime))
            {
                // For other date-typed fields, found by the union schema's type, the shift is
                // always applied, even for NoChange. Delete, an unreadable date, or an unhandled
                // option give DBNull.
                var originalDate = fieldValue.NullSafeDate();
                var shiftedDate = originalDate.ApplyDateShift(addOrSubtractDays, addDays, shiftByDays);
                if (shiftedDate != DateTime.MinValue)
                {
                    var otherDateSelection = otherDateOption ?? "";
                    if (otherDateSelection == (DataProtectionConfiguration.DateProtectionOptions.NoChange ?? ""))
                        return shiftedDate;
                    if (otherDateSelection != (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""))
                    {
                        if (otherDateSelection == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""))
                            return new DateTime(shiftedDate.Year, shiftedDate.Month, 1);
                        if (otherDateSelection == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""))
                            return new DateTime(shiftedDate.Year, 1, 1);
                    }
                }
            }
            else return fieldValue;
            // Reached by every Delete, unreadable-value and unhandled-option path above.
            return DBNull.Value;
        }
        #region Basic parsing
        /// <summary>
        /// Wraps a name in square brackets, the form in which inputFields and the Age and
        /// DateOfBirth sets store names.
        /// </summary>
        private static string Bracket(this string fieldName) => $"[{fieldName}]";
        /// <summary>
        /// Strips any run of leading and trailing bracket characters, so both [Age] and [[Age]
        /// become Age. Brackets inside the name are kept.
        /// </summary>
        private static string TrimBrackets(this string fieldName) => fieldName.Trim(BracketChars);
        #endregion
        #region Merge validator
        // Support functions to help evaluate if table schemas are compatible for merging (if target files will be in new or existing database)
        // Returns any fields whose key strings match but Value type does not

        private static List<string> DetermineIncompatibleFields(List<KeyValuePair<string, dBASE_Field>> sourceFields, List<KeyValuePair<string, dBASE_Field>> destFields) => 
            sourceFields.Where(sf => destFields.Exists(df => (sf.Key ?? "") == (df.Key ?? "") && sf.Value.FieldType != df.Value.FieldType && !((sf.Key ?? "") == (DatabaseHelper.RowIndexColumnName ?? "")))).Select(sf => sf.Key).ToList();

        /// <summary>
        /// Matches schema entries by name alone, ignoring case through invariant upper-casing, so
        /// Intersect keeps an input column whose name differs from the union's only in case. A null
        /// key throws NullReferenceException.
        /// </summary>
        private class KeyComparer : IEqualityComparer<KeyValuePair<string, dBASE_Field>>
        {
            public bool Equals(KeyValuePair<string, dBASE_Field> x, KeyValuePair<string, dBASE_Field> y) => x.Key.ToUpperInvariant() == y.Key.ToUpperInvariant();
            /// <summary>
            /// Uses the same upper-cased key, so names that compare equal also share a hash code,
            /// as IEqualityComparer requires.
            /// </summary>
            public int GetHashCode(KeyValuePair<string, dBASE_Field> obj) => obj.Key.ToUpperInvariant().GetHashCode();
        }
        #endregion
        #region Privacy policy stuff
        /// <summary>
        /// Holds the bracketed age field name, because ProcessFieldModifications tests it against
        /// the bracketed fieldName.
        /// </summary>
        private static HashSet<string> AgeField { get; set; } = new HashSet<string> { CommonFields.Origin.Age.Bracket() };
        /// <summary>
        /// Holds the bracketed birth-date field name, matched against the bracketed fieldName in
        /// the same way.
        /// </summary>
        private static HashSet<string> DateOfBirthField { get; set; } = new HashSet<string> { CommonFields.Origin.DateOfBirth.Bracket() };
        /// <summary>
        /// The characters TrimBrackets removes from both ends of a name.
        /// </summary>
        private static char[] BracketChars { get; set; } = new char[] { '[', ']' };
        #endregion
    }
}
