/*
 * Merges isolate tables from dBASE, Access and SQLite files into one Access, SQLite, dBASE or
 * comma-separated output, in two passes. MergeMultiple first reads every input schema, builds a
 * shared field list with a row index column first, rejects files whose field types clash, and
 * creates the output. It then streams each compatible file's rows through one of three row
 * writers, chosen by output type. Those writers share ProcessFieldModifications, which hashes,
 * deletes, caps or truncates values when de-identification is on. The static progress events, the
 * global cancel flag and the laboratory settings are shared state read throughout.
 */
using TorroTec;
using System;
using System.Data;
using System.Collections.Generic;
using System.Linq;
using System.Data.OleDb;
using System.Windows.Forms;
using System.IO;
using System.Data.SQLite;
using TorroTec.DataManipulation;

namespace CALNEVIO.DataManipulationExtension
{
    /// <summary>
    /// Functions for merging data files
    /// </summary>
    static partial class ManipulationLibraryExtension
    {
        #region Events
        /// <summary>
        /// Fires each time the progress count increments
        /// </summary>
        /// <param name="analyzingData">False = writing progress updates; true = analyzing progress updates</param>
        /// <param name="fileName">File name to update on the status bar</param>
        /// <param name="progressCount">Current number of rows processed</param>
        public delegate void MergeProgressUpdateEventHandler(bool analyzingData, string fileName, long progressCount);

        /// <summary>
        /// Fires on each iteration as the data files are being merged
        /// to update a summary label
        /// </summary>
        /// <param name="summaryProgressMessage">Message string to update on the status bar</param>
        public delegate void MergeDataFileUpdateEventHandler(string summaryProgressMessage);

        /// <summary>
        /// Fires on each iteration as the data files are being merged
        /// to update a summary label
        /// </summary>
        public static event MergeDataFileUpdateEventHandler MergeDataFileUpdate;

        /// <summary>
        /// Fires each time the progress count increments
        /// </summary>
        public static event MergeProgressUpdateEventHandler MergeProgressUpdate;

        #endregion Events

        #region Functions

        /// <summary>
        /// Given a list of dBASE database file names, create a new dBASE database file
        /// which is the combination of all files provided. Includes a field for patient ID.
        /// </summary>
        /// <param name="inputFiles">Paths and filenames of input files to merge</param>
        /// <param name="mappedOutputFile">Path and filename for output file</param>
        /// <param name="updateLabelControl">Label control to update progress on UI</param>
        /// <param name="updateIsolateCountLabelControl">Label control to update isolate count on UI</param>
        /// <param name="continueOnExceededFields">True = merge the first 255 fields if the total number of fields exceeds 255</param>
        /// <param name="hashPatientInfo">True = hash the patient info</param>
        /// <param name="saltString">String to salt the hash before encryption, if patient info needs to be hashed; otherwise this parameter will not be used.</param>
        /// <param name="encryptedTextFields">Text fields which should be hashed/encrypted if hashPatientInfo=true</param>
        /// <param name="deletedTextFields">Paitent info fields which should be deleted instead of encrypted</param>
        /// <param name="hashOutputLength">Length of the output string, if patient info needs to be hashed/encrypted or truncated; otherwise this parameter will not be used.</param>
        /// <param name="includeUnderscores">True to include the characters '-' and '_' as output values, false to replace with the character '0'</param>
        /// <param name="hexOutput">Return encoded output as lowercase hex</param>
        /// <param name="ageOption">String representing the way age should be protected (None, Truncate)</param>
        /// <param name="dobOption">String representing the way date of birth should be protected (None, Truncate, DeleteFields)</param>
        /// <param name="otherDateOption">String representing the way other date fields should be protected (None, MonthAndYear, YearOnly)</param>
        /// <param name="addOrSubtractDays">True to shift dates by a certain number of days</param>
        /// <param name="addDays">True if the date shifting should be by adding days; false if the date shifting should be by subtracting days</param>
        /// <param name="shiftByDays">An integer representing the desired shift, in days</param>
        /// <param name="useCapturaRules">True to encrypt fields using the CALNEVIO-CAPTURA convention, False to encrypt fields
        /// using ISO 27799 convention</param>
        /// <returns>Number of rows merged (or 0 when there was a problem)</returns>
        public static int MergeMultiple(List<FileNameInfo> inputFiles, FileNameInfo mappedOutputFile, Label updateLabelControl = null, Label updateIsolateCountLabelControl = null,
                                        Boolean continueOnExceededFields = false, Boolean hashPatientInfo = false, String saltString = "",
                                        HashSet<string> encryptedTextFields = null, HashSet<string> deletedTextFields = null, int hashOutputLength = -1, bool includeUnderscores = true,
                                        bool hexOutput = false, String ageOption = "", String dobOption = "", String otherDateOption = "", bool addOrSubtractDays = false, bool addDays = true,
                                        int shiftByDays = -1, bool useCapturaRules = false)
        {
            // Shared output field list, built in the first pass in order of first appearance.
            // Every writer later uses it for field widths, field types and column order, so its
            // order is the output's column order.
            List<KeyValuePair<string, dBASE_Field>> completeOutputSchema = new List<KeyValuePair<string, dBASE_Field>>();
            // Any file recorded here is skipped entirely in the second pass and named, with its
            // offending fields, in one message at the end.
            Dictionary<string, List<string>> incompatibleFields = new Dictionary<string, List<string>>();        // file name; offending field(s)
            int totalProcessedRows = 0;
            // Starts false and is only set after the check below, so outside batch mode the
            // field-count warning appears whenever the 255-field limit is exceeded.
            bool alreadyWarnedAboutField = false;
            // Keyed by full path so the second pass can intersect each file's own schema with the
            // final output schema without reading headers again. Input paths must be distinct,
            // because Dictionary.Add throws on a repeated key.
            Dictionary<string, List<KeyValuePair<string, dBASE_Field>>> eachFileSchema = new Dictionary<string, List<KeyValuePair<string, dBASE_Field>>>();
            // Sum of input file sizes in bytes. It is compared with 2^31 only when the output is
            // Access or dBASE.
            long totalInputLength = 0;

            //First make sure inputFile paths do not equal outputFile path
            if (inputFiles.Any(f => (f.FullPath ?? "") == (mappedOutputFile.FullPath ?? "")))
            {
                // Thrown before any file is opened or created when an input's FullPath string
                // equals the output's FullPath exactly. Null paths compare as empty strings.
                throw new Exception(TorroTec.TorroTec_Resources.Resources.PleaseChooseADifferentFileName);
            }

            // One hasher is built from the salt text followed by the laboratory code and the
            // country code. It is shared by every file and every row of this merge and disposed
            // when the merge finishes or returns early.
            using (Hashing hasher = new Hashing(saltString + Globals.Laboratory.LaboratoryCode + Globals.Laboratory.CountryCode))
            {
                //Determine total input file length
                foreach (FileNameInfo inputFile in inputFiles)
                {
                    //Get rid of unusable fields
                    List<KeyValuePair<string, dBASE_Field>> thisFileSchema = null;

                    // First pass: each file's schema is read according to its extension. Any name
                    // that is neither Access nor SQLite is treated as dBASE.
                    if (inputFile.FileName.IsAccess())
                    {
                        using (OleDbConnection entryConnection = new OleDbConnection(DatabaseHelper.GetConnectionString(inputFile.FullPath)))
                        {
                            entryConnection.Open();
                            // Returns name and dBASE_Field pairs for the isolates table. These
                            // have the same shape as the SQLite and dBASE branches produce, so
                            // every format is compared the same way below.
                            thisFileSchema = AccessManipulationLibrary.GetTableSchema(entryConnection, DatabaseHelper.IsolatesTableName);
                        }
                    }
                    else if (inputFile.FileName.IsSQLite())
                    {
                        using (SQLiteConnection entryConnection = new SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(inputFile.FullPath)))
                        {
                            entryConnection.Open();
                            thisFileSchema = SQLite_Database.GetTableSchema(entryConnection, DatabaseHelper.IsolatesTableName, true);
                        }
                    }
                    else
                    {
                        // The dBASE header reader fills these two out values. They are required by
                        // the call and not used again in this method.
                        int oversEntries = 0;
                        ushort oversBinaryOffset = 0;
                        // Raw dBASE field descriptors are converted into name and dBASE_Field
                        // pairs so they match the schemas read from Access and SQLite.
                        thisFileSchema = ManipulationLibrary.ConvertDataFieldRepresentation(dBASE_Library.GetSchema(
                            inputFile.FullPath, ref oversEntries, ref oversBinaryOffset
                        ));
                    }

                    // Stored for every file, including files rejected below. Rejected files are
                    // filtered out in the second pass by their entry in incompatibleFields.
                    eachFileSchema.Add(inputFile.FullPath, thisFileSchema);

                    //Look for schemes that would result in an OleDbException
                    List<string> thisFileIncompatibleFields = DetermineIncompatibleFields(thisFileSchema, completeOutputSchema);
                    // A field is incompatible when an earlier compatible file already put the same
                    // name with a different type into the output schema. The first file can never
                    // be incompatible, because the schema starts empty. A rejected file
                    // contributes nothing to the output schema, so a later file is checked only
                    // against the compatible files before it.
                    if (thisFileIncompatibleFields.Count > 0)
                    {
                        if (incompatibleFields.ContainsKey(inputFile.FullPath))
                        {
                            incompatibleFields[inputFile.FullPath].AddRange(thisFileIncompatibleFields);
                        }
                        else
                        {
                            incompatibleFields.Add(inputFile.FullPath, thisFileIncompatibleFields);
                        }
                    }

                    // Only fully compatible files add or widen fields. A file with even one
                    // conflicting field leaves the schema unchanged, so its other new fields do
                    // not appear in the output either.
                    if (thisFileIncompatibleFields.Count == 0)
                    {
                        //Add new fields to the list, carefully preserving original order
                        //Search for magically enlarged fields
                        List<KeyValuePair<string, dBASE_Field>> thisFileNewFields =
                            ManipulationLibrary.DetermineNewFields(thisFileSchema, completeOutputSchema);
                        // New names are appended at the end, so fields keep the order in which
                        // files first introduce them. For example, file A with [X, Y] and then
                        // file B with [Y, Z] give [X, Y, Z].
                        completeOutputSchema.AddRange(thisFileNewFields);

                        // Runs after the append, against the schema that already includes this
                        // file's new fields. Each field the helper reports as enlarged replaces
                        // the existing entry of the same name, so the output keeps the larger
                        // definition.
                        List<KeyValuePair<string, dBASE_Field>> thisFileEnlargedFields =
                            ManipulationLibrary.DetermineEnlargedFields(thisFileSchema, completeOutputSchema);
                        //Various permutations of Venn Diagrams are possible here
                        thisFileEnlargedFields.ForEach(f =>
                        {
                            //Find the field that needs to be replaced, then replace it
                            KeyValuePair<string, dBASE_Field> outField = completeOutputSchema.First(@out => (@out.Key ?? "") == (f.Key ?? ""));
                            // Replacing at the found index keeps the field's column position while
                            // taking this file's definition. Only its width or size changes, never
                            // its place in the output.
                            completeOutputSchema[completeOutputSchema.IndexOf(outField)] = f;
                        });
                    }

                    // Sizes of all inputs count toward the limit, including files rejected for
                    // incompatible fields.
                    totalInputLength += new FileInfo(inputFile.FullPath).Length;
                }

                //Remove any existing record index field and place it at the first position.
                if (completeOutputSchema.Exists(f => (f.Key ?? "") == (DatabaseHelper.RowIndexColumnName ?? "")))
                {
                    // Any row index field taken from the inputs is dropped so the output holds
                    // exactly one. Its input type does not matter, because
                    // DetermineIncompatibleFields also exempts this name.
                    completeOutputSchema.RemoveAt(completeOutputSchema.IndexOf(completeOutputSchema.First(f => (f.Key ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))));
                }
                // Inserted at position 0 as an Int32 field. This makes it the first column of
                // every output format, and it survives the 255-field trim below.
                completeOutputSchema.Insert(0, new KeyValuePair<string, dBASE_Field>(DatabaseHelper.RowIndexColumnName, new dBASE_Field(typeof(Int32), 0, 20, 5)));

                //Determine output type and create it
                //Check file restraints for max file size and max fields columns
                if (mappedOutputFile.FileName.IsAccess() ||
                    (!(mappedOutputFile.FileName.IsSQLite() || mappedOutputFile.FileName.IsText())))
                {
                    // Checked only for Access output and the dBASE default, meaning any output
                    // name that is neither SQLite nor text. The limit is 2^31 bytes of combined
                    // input. No output file has been created yet, so returning 0 here writes
                    // nothing.
                    if (totalInputLength > Math.Pow(2, 31))    //2147483648 2GB
                    {
                        //Show message box and exit the function
                        if (!Globals.s_batchMode)
                        {
                            // Batch mode suppresses the dialog, but the merge is still abandoned
                            // with 0.
                            MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YourFilesExceedThe2GBFileSizeLimit);
                        }
                        return 0;
                    }

                    //Returning false due to too many input fields should take precedence in the order of operations over the file
                    //write flag check.
                    if (completeOutputSchema.Count > 255)
                    {
                        //The dBASE and Access databases can only have 255 fields, and CALNEVIO requires a record index column
                        //So remove all fields outside of 255 max
                        if (!alreadyWarnedAboutField)
                        {
                            // The warning is shown before continueOnExceededFields is consulted,
                            // so outside batch mode the user sees it whether the merge is trimmed
                            // or abandoned.
                            if (!Globals.s_batchMode)
                            {
                                string warningMessage = TorroTec.TorroTec_Resources.Resources.CALNEVIOCannotIncludeAllOfTheRequestedFields + Environment.NewLine + Environment.NewLine;
                                warningMessage += TorroTec.TorroTec_Resources.Resources.TheMaximumNumberOfDataFieldsIs255 + Environment.NewLine;
                                warningMessage += TorroTec.TorroTec_Resources.Resources.CALNEVIOWillIncludeAsManyFieldsAsPossible;
                                MessageBox.Show(warningMessage);
                            }
                        }
                        if (continueOnExceededFields)
                        {
                            // Keeps the first 255 entries: the row index at position 0 plus the
                            // 254 earliest-introduced fields. For example, 300 entries lose the
                            // last 45. Each file's field list in the second pass is intersected
                            // with this trimmed schema, so dropped columns are simply not read.
                            completeOutputSchema.RemoveRange(255, completeOutputSchema.Count - 255);
                        }
                        else
                        {
                            // Abandons before the output is created. The caller gets 0, the same
                            // value as the size-limit exit.
                            return 0;
                        }
                        alreadyWarnedAboutField = true;
                    }
                }

                // Creates the empty output and its isolates table from the final schema, and every
                // insert below assumes the table exists. For dBASE output there is no creation
                // step here: a Writer is opened with the full schema for each input file.
                if (mappedOutputFile.FileName.IsAccess())
                {
                    LegacyDatabaseLibrary.CreateAccessFile(mappedOutputFile.FilePath, mappedOutputFile.FileName);
                    AccessManipulationLibrary.CreateAccessTable(mappedOutputFile.FullPath, DatabaseHelper.IsolatesTableName, completeOutputSchema);
                }
                else if (mappedOutputFile.FileName.IsSQLite())
                {
                    TorroTec.SQLite_Database.CreateDatabase(mappedOutputFile.FullPath);
                    TorroTec.SQLite_Database.CreateSQLiteTableDef(mappedOutputFile.FullPath, DatabaseHelper.IsolatesTableName, completeOutputSchema);
                }
                else if (mappedOutputFile.FileName.IsText())
                {
                    // Text output starts with one header line of field names passed through Quote
                    // with the comma delimiter. This StreamWriter is opened without append, so an
                    // existing file is replaced. Each input file later reopens the file in append
                    // mode.
                    string delimiter = ",";
                    using (StreamWriter sw = new StreamWriter(mappedOutputFile.FullPath))
                    {
                        sw.WriteLine(string.Join(delimiter, completeOutputSchema.Select(h => h.Key.Quote(delimiter, false, "\"\""))));
                    }
                }

                //Iterate over each file and merge
                int writeRowIndex = 0;
                // Second pass over the inputs in the order given. writeRowIndex is passed by
                // reference so text rows get one continuous index across files. For example, a
                // first file of 3 rows writes 0, 1 and 2, and the next file starts at 3. The
                // database and dBASE writers do not use it.
                foreach (FileNameInfo inputFile in inputFiles)
                {
                    // Cancellation is checked between files here and after each row inside the
                    // writers. Rows already written stay in the output. The partial count is
                    // returned without showing the incompatible-files message.
                    if (Globals.CancelAnalysis)
                    {
                        return totalProcessedRows;
                    }
                    // Fires for every input, including files skipped below for conflicting types,
                    // and before any rows are read.
                    MergeDataFileUpdate?.Invoke(string.Format("{0} {1}{2}", TorroTec.TorroTec_Resources.Resources.DataFile, inputFile.FilePath, inputFile.FileName));

                    // Files with type conflicts are skipped here without their own message. They
                    // are listed together after the loop.
                    if (!incompatibleFields.ContainsKey(inputFile.FullPath))
                    {
                        if (updateLabelControl != null)
                        {
                            updateLabelControl.Text = string.Format("{0}  {1}", TorroTec.TorroTec_Resources.Resources.DataFile, inputFile.FileName);
                        }
                        //Intersects this file's input fields with the complete output fields
                        //and removes the record index field
                        List<KeyValuePair<string, dBASE_Field>> thisFileEnlargedFields =
                            eachFileSchema[inputFile.FullPath]
                            .Intersect(completeOutputSchema, new KeyComparer())
                            .Where(kvp => (kvp.Key ?? "") != (DatabaseHelper.RowIndexColumnName ?? ""))
                            .ToList();

                        // The field list is this file's schema entries that match the final output
                        // schema under KeyComparer, minus the row index, so fields cut by the 255
                        // limit drop out. Entries keep this file's own definitions and order. That
                        // order fixes both the SELECT column order and the INSERT parameter order.
                        string insertCommand;
                        // A file sharing no fields with the output writes no rows, but the isolate
                        // count label below is still refreshed.
                        if (thisFileEnlargedFields.Count > 0)
                        {
                            //Take remaining output fields (including any new fields) and conform them to this input file
                            List<string> usableOutputFields = thisFileEnlargedFields.Select(kvp => kvp.Key).Select(f => string.Format("[{0}]", f)).ToList();
                            // Names are wrapped in brackets so names with spaces or reserved words
                            // work in Access and SQLite SQL. The same list is used in both SELECT
                            // and INSERT, so column positions line up.
                            List<string> inputFields = thisFileEnlargedFields.Select(kvp => kvp.Key).Select(f => string.Format("[{0}]", f)).ToList();
                            string inputFieldsString = string.Join(", ", inputFields);
                            // Per-position cap on hashed output length. It is looked up by the
                            // same index y or f in the row writers.
                            Dictionary<int, int> maxHashedFieldLengths = new Dictionary<int, int>();
                            List<string> insertParameters = new List<string>();
                            for (int y = 0, insertParametersLen = inputFields.Count - 1; y <= insertParametersLen; y++)
                            {
                                // Parameters are named @0, @1 and so on in field order, so
                                // parameter y always carries input column y.
                                insertParameters.Add(string.Format("@{0}", y));
                                if (mappedOutputFile.FileName.IsSQLite() || mappedOutputFile.FileName.IsText())
                                {
                                    // SQLite and text outputs have no fixed text width, so the
                                    // laboratory's configured encrypted field length is used
                                    // unchanged.
                                    maxHashedFieldLengths.Add(y, Globals.Laboratory.EncryptionSettings.EncryptedFieldLength);
                                }
                                else
                                {

                                    // Access and dBASE also cap the length at the output field's
                                    // width, so the hash fits the column. For example, a
                                    // configured length of 32 for a 20-character field gives 20.
                                    // The field is found by its trimmed name in the output schema.
                                    maxHashedFieldLengths.Add(y, Convert.ToInt32(Math.Min(
                                                Globals.Laboratory.EncryptionSettings.EncryptedFieldLength,
                                                completeOutputSchema.First(f => (f.Key ?? "") == (inputFields[y].TrimBrackets() ?? "")).Value.MaxStringLength
                                            )));
                                }
                            }
                            string insertParametersString = string.Join(", ", insertParameters);
                            // For example, fields [A] and [B] give INSERT INTO [isolates table]
                            // ([A], [B]) VALUES (@0, @1). The row index column is not listed.
                            insertCommand = string.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", DatabaseHelper.IsolatesTableName, inputFieldsString, insertParametersString);

                            //Create the connection string and data adapter
                            if (mappedOutputFile.FileName.IsAccess())
                            {
                                // Access output opens one OLE DB connection per input file. It
                                // builds one prepared parameterized insert, then chooses how to
                                // read rows by input type.
                                using (OleDbConnection destinataionConnection = new OleDbConnection(DatabaseHelper.GetConnectionString(mappedOutputFile.FullPath)))
                                {
                                    destinataionConnection.Open();
                                    using (OleDbCommand insertCmd = new OleDbCommand(insertCommand, destinataionConnection))
                                    {
                                        for (int i = 0, thisFileEnlargedFieldsLen = thisFileEnlargedFields.Count - 1; i <= thisFileEnlargedFieldsLen; i++)
                                        {
                                            // Text parameters are sized to the output field's
                                            // width so the prepared statement matches the column.
                                            // Other types carry only the OLE DB type mapped from
                                            // the input field's .NET type.
                                            if (thisFileEnlargedFields[i].Value.FieldType == typeof(String))
                                            {
                                                int y = i;
                                                insertCmd.Parameters.Add(
                                                    new OleDbParameter(
                                                        insertParameters[i],
                                                        ManipulationLibrary.MapDataTypeToOleDbDataType(thisFileEnlargedFields[i].Value.FieldType),
                                                        Convert.ToInt32(
                                                            completeOutputSchema.First(f => (f.Key ?? "") == (inputFields[y].TrimBrackets() ?? "")).Value.MaxStringLength
                                                        )
                                                    )
                                                );
                                            }
                                            else
                                            {
                                                insertCmd.Parameters.Add(
                                                    new OleDbParameter(
                                                        insertParameters[i],
                                                        ManipulationLibrary.MapDataTypeToOleDbDataType(thisFileEnlargedFields[i].Value.FieldType)
                                                    )
                                                );
                                            }
                                        }
                                        // Prepare runs once, after all parameter types and sizes
                                        // are set. Each row then only changes the parameter
                                        // values.
                                        insertCmd.Prepare();
                                        if (inputFile.FileName.IsAccess())
                                        {
                                            // Hashing needs each value in .NET, so rows are read
                                            // and inserted one by one. Without hashing, a single
                                            // INSERT ... SELECT copies everything inside the
                                            // database engine. Note that this check is
                                            // hashPatientInfo alone, so dates and ages are also
                                            // left unmodified on the bulk path.
                                            if (hashPatientInfo)
                                            {
                                                //Read the data into a data reader
                                                string selectCommand = string.Format("SELECT {0} FROM [;DATABASE={1}].[{2}]",
                                                        inputFieldsString, inputFile.FullPath, DatabaseHelper.IsolatesTableName);
                                                // The input table is read through the destination
                                                // connection by naming the input database inside the
                                                // query, so no second OLE DB connection is opened.
                                                using (OleDbCommand selectCmd = new OleDbCommand(selectCommand, destinataionConnection))
                                                using (OleDbDataReader entryReader = selectCmd.ExecuteReader())
                                                {
                                                    totalProcessedRows += InsertRowsFromReader(insertCmd, entryReader, null, inputFields, insertParameters, completeOutputSchema,
                                                            hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                            hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                            addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                                }
                                            }
                                            else
                                            {
                                                // All rows are copied in one statement. The
                                                // affected-row count that ExecuteNonQuery reports is
                                                // added to the running total.
                                                string insertDatabaseName = string.Format("INSERT INTO [{0}] ({1}) SELECT {1} FROM [;DATABASE={2};].[{0}]",
                                                    DatabaseHelper.IsolatesTableName, inputFieldsString, inputFile.FullPath);
                                                using (OleDbCommand databaseCmd = new OleDbCommand(insertDatabaseName, destinataionConnection))
                                                {
                                                    totalProcessedRows += databaseCmd.ExecuteNonQuery();
                                                }
                                            }
                                        }
                                        else if (inputFile.FileName.IsSQLite())
                                        {
                                            //Read the data into a data reader
                                            string selectCommand = string.Format("SELECT {0} FROM [{1}]", inputFieldsString, DatabaseHelper.IsolatesTableName);
                                            // SQLite input into Access output is always read row
                                            // by row through a separate SQLite connection, whether
                                            // hashing is on or off.
                                            using (SQLiteConnection entryConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(inputFile.FullPath)))
                                            {
                                                entryConnection.Open();
                                                using (SQLiteCommand selectCmd = new SQLiteCommand(selectCommand, entryConnection))
                                                using (SQLiteDataReader entryReader = selectCmd.ExecuteReader())
                                                {
                                                    totalProcessedRows += InsertRowsFromReader(insertCmd, entryReader, null, inputFields, insertParameters, completeOutputSchema,
                                                            hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                            hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                            addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                                }
                                            }
                                        }
                                        else
                                        {
                                            //Read the data from dBASE
                                            using (dBASE_Library.Reader entryReader = new dBASE_Library.Reader(inputFile.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                            {
                                                // dBASE input passes a null data reader and the
                                                // record reader instead. Every row writer tests
                                                // which of the two is set.
                                                totalProcessedRows += InsertRowsFromReader(insertCmd, null, entryReader, inputFields, insertParameters, completeOutputSchema,
                                                        hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                        hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                        addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                            }
                                        }
                                    }
                                }
                            }
                            else if (mappedOutputFile.FileName.IsSQLite())
                            {
                                //The destination table has already been created
                                using (SQLiteConnection destinationConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(mappedOutputFile.FullPath)))
                                {
                                    destinationConnection.Open();
                                    // SQLite parameters carry no declared type. Each value is
                                    // bound as it comes from the reader or from
                                    // ProcessFieldModifications.
                                    using (SQLiteCommand insertCmd = new SQLiteCommand(insertCommand, destinationConnection))
                                    {
                                        for (int i = 0, insertParametersLen = insertParameters.Count - 1; i <= insertParametersLen; i++)
                                        {
                                            insertCmd.Parameters.Add(new SQLiteParameter(insertParameters[i]));
                                        }

                                        insertCmd.Prepare();
                                        // One transaction per input file, so rows are committed
                                        // together. If cancellation ends a row loop early, the
                                        // commit below still runs and the rows written so far are
                                        // kept. An exception leaves the transaction uncommitted,
                                        // and disposing it rolls the transaction back.
                                        using (SQLiteTransaction blockTransaction = destinationConnection.BeginTransaction())
                                        {
                                            if (inputFile.FileName.IsAccess())
                                            {
                                                // Access input is read through its own OLE DB
                                                // connection and inserted row by row inside the
                                                // transaction.
                                                string entryConnString = DatabaseHelper.GetConnectionString(inputFile.FullPath);
                                                using (OleDbConnection entryConnection = new OleDbConnection(entryConnString))
                                                {
                                                    entryConnection.Open();
                                                    string selectCommand = string.Format("SELECT {0} FROM [{1}]", inputFieldsString, DatabaseHelper.IsolatesTableName);
                                                    using (OleDbCommand selectCmd = new OleDbCommand(selectCommand, entryConnection))
                                                    using (OleDbDataReader entryReader = selectCmd.ExecuteReader())
                                                    {
                                                        totalProcessedRows += InsertRowsFromReader(insertCmd, entryReader, null, inputFields, insertParameters, completeOutputSchema,
                                                                hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                                hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                                addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                                    }
                                                }
                                            }
                                            else if (inputFile.FileName.IsSQLite())
                                            {
                                                // Attaching the input database to the destination
                                                // connection under the alias InputDB lets a single
                                                // statement on one connection read from it.
                                                SQLite_Database.AttachDatabase(destinationConnection, inputFile.FullPath, "InputDB");

                                                // As with Access, only the hashing flag forces
                                                // row-by-row copying. The bulk path below copies
                                                // values without any date or age changes.
                                                if (hashPatientInfo)
                                                {
                                                    //Read the data into a data reader
                                                    string selectCommand = string.Format("SELECT {0} FROM [{1}].[{2}]",
                                                            inputFieldsString, "InputDB", DatabaseHelper.IsolatesTableName);
                                                    using (SQLiteCommand selectCmd = new SQLiteCommand(selectCommand, destinationConnection))
                                                    using (SQLiteDataReader entryReader = selectCmd.ExecuteReader())
                                                    {
                                                        totalProcessedRows += InsertRowsFromReader(insertCmd, entryReader, null, inputFields, insertParameters, completeOutputSchema,
                                                                hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                                hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                                addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                                    }
                                                }
                                                else
                                                {
                                                    // The column list is given on both sides, so values
                                                    // land in columns of the same name whatever the
                                                    // table's column order. The row index column is not
                                                    // listed, so the copy supplies no value for it.
                                                    string insertDatabaseName = string.Format("INSERT INTO [{0}] ({1}) SELECT {2} FROM [{3}].[{0}]",
                                                                DatabaseHelper.IsolatesTableName,
                                                                inputFieldsString,
                                                                inputFieldsString,
                                                                "InputDB");
                                                    using (SQLiteCommand databaseCmd = new SQLiteCommand(insertDatabaseName, destinationConnection))
                                                    {
                                                        totalProcessedRows += databaseCmd.ExecuteNonQuery();
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                //Read the data from dBASE
                                                using (dBASE_Library.Reader entryReader = new dBASE_Library.Reader(inputFile.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                                {
                                                    totalProcessedRows += InsertRowsFromReader(insertCmd, null, entryReader, inputFields, insertParameters, completeOutputSchema,
                                                            hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                            hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                            addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                                }
                                            }

                                            // Reached after normal completion or after a cancelled
                                            // row loop returns. It is skipped only when an
                                            // exception is thrown.
                                            blockTransaction.Commit();
                                        }
                                    }
                                }
                            }
                            else if (mappedOutputFile.FileName.IsText())
                            {
                                // Append mode adds rows after the header and after the rows of
                                // earlier files.
                                using (StreamWriter writer = new StreamWriter(mappedOutputFile.FullPath, true))
                                {
                                    if (inputFile.FileName.IsAccess())
                                    {
                                        string entryConnString = DatabaseHelper.GetConnectionString(inputFile.FullPath);
                                        using (OleDbConnection entryConnection = new OleDbConnection(entryConnString))
                                        {
                                            entryConnection.Open();
                                            string selectCommand = string.Format("SELECT {0} FROM [{1}]", inputFieldsString, DatabaseHelper.IsolatesTableName);
                                            using (OleDbCommand selectCmd = new OleDbCommand(selectCommand, entryConnection))
                                            using (OleDbDataReader entryReader = selectCmd.ExecuteReader())
                                            {
                                                // writeRowIndex is passed by reference, so the index
                                                // keeps counting across files and the method's own
                                                // count starts at zero.
                                                totalProcessedRows += AppendTextRowsFromReader(writer, entryReader, null, inputFields, completeOutputSchema,
                                                        hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                        hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                        addOrSubtractDays, addDays, shiftByDays, ref writeRowIndex, useCapturaRules);
                                            }
                                        }
                                    }
                                    else if (inputFile.FileName.IsSQLite())
                                    {
                                        using (SQLiteConnection entryConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(inputFile.FullPath)))
                                        {
                                            entryConnection.Open();
                                            string selectCommand = string.Format("SELECT {0} FROM [{1}]", inputFieldsString, DatabaseHelper.IsolatesTableName);
                                            using (SQLiteCommand selectCmd = new SQLiteCommand(selectCommand, entryConnection))
                                            using (SQLiteDataReader entryReader = selectCmd.ExecuteReader())
                                            {
                                                totalProcessedRows += AppendTextRowsFromReader(writer, entryReader, null, inputFields, completeOutputSchema,
                                                        hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                        hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                        addOrSubtractDays, addDays, shiftByDays, ref writeRowIndex, useCapturaRules);
                                            }
                                        }
                                    }
                                    else
                                    {
                                        //Read the data from dBASE
                                        using (dBASE_Library.Reader entryReader = new dBASE_Library.Reader(inputFile.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                        {
                                            totalProcessedRows += AppendTextRowsFromReader(writer, null, entryReader, inputFields, completeOutputSchema,
                                                    hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                    hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                    addOrSubtractDays, addDays, shiftByDays, ref writeRowIndex, useCapturaRules);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // A dBASE Writer is opened for each input file with the full
                                // output schema, and rows are appended through it. It is disposed
                                // before the next file opens a new one.
                                using (dBASE_Library.Writer dBASEWriter = new dBASE_Library.Writer(mappedOutputFile.FullPath, completeOutputSchema, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                {
                                    if (inputFile.FileName.IsAccess())
                                    {
                                        string selectCommand = string.Format("SELECT {0} FROM [{1}]", inputFieldsString, DatabaseHelper.IsolatesTableName);
                                        using (OleDbConnection entryConnection = new OleDbConnection(DatabaseHelper.GetConnectionString(inputFile.FullPath)))
                                        {
                                            entryConnection.Open();
                                            using (OleDbCommand selectCmd = new OleDbCommand(selectCommand, entryConnection))
                                            using (OleDbDataReader entryReader = selectCmd.ExecuteReader())
                                            {
                                                totalProcessedRows += Append_dBASERowsFromReader(dBASEWriter, entryReader, null, inputFields, completeOutputSchema,
                                                        hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                        hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                        addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                            }
                                        }
                                    }
                                    else if (inputFile.FileName.IsSQLite())
                                    {
                                        // Uses usableOutputFields, which holds the same bracketed
                                        // names in the same order as inputFields.
                                        string selectCommand = string.Format("SELECT {0} FROM [{1}]", string.Join(", ", usableOutputFields), DatabaseHelper.IsolatesTableName);
                                        using (SQLiteConnection entryConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(inputFile.FullPath)))
                                        {
                                            entryConnection.Open();
                                            using (SQLiteCommand selectCmd = new SQLiteCommand(selectCommand, entryConnection))
                                            using (SQLiteDataReader entryReader = selectCmd.ExecuteReader())
                                            {
                                                totalProcessedRows += Append_dBASERowsFromReader(dBASEWriter, entryReader, null, inputFields, completeOutputSchema,
                                                        hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                        hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                        addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                            }
                                        }
                                    }
                                    else
                                    {
                                        //Read the data from dBASE
                                        using (dBASE_Library.Reader entryReader = new dBASE_Library.Reader(inputFile.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                        {
                                            totalProcessedRows += Append_dBASERowsFromReader(dBASEWriter, null, entryReader, inputFields, completeOutputSchema,
                                                    hashPatientInfo, maxHashedFieldLengths, hasher, encryptedTextFields, deletedTextFields,
                                                    hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                                                    addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                                        }
                                    }
                                }
                            }
                        }

                        if (updateIsolateCountLabelControl != null)
                        {
                            // Shows the running total over all files processed so far, not only
                            // the current file.
                            updateIsolateCountLabelControl.Text = string.Format("{0} = {1}", TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, totalProcessedRows);
                        }
                    }
                }
            }

            if (incompatibleFields.Count > 0 && !Globals.s_batchMode)
            {
                // All rejected files are reported together, each path followed by its conflicting
                // field names in parentheses and separated by blank lines. Batch mode shows no
                // message, as with the size and field-count warnings above.
                string warning = TorroTec.TorroTec_Resources.Resources.SomeFilesHaveIncompatibleFieldsAndWereNotMerged + Environment.NewLine;
                warning += string.Join(Environment.NewLine + Environment.NewLine,
                        incompatibleFields.Select(k => k.Key + Environment.NewLine +
                            string.Format("({0})", string.Join(", ", k.Value.Select(v => v))))
                    );
                MessageBox.Show(warning);
            }

            // Rows counted across all merged files. It is the engine's affected-row count for bulk
            // copies and the number of rows written otherwise. 0 also comes from the size and
            // field-count exits.
            return totalProcessedRows;
        }

        /// <summary>
        /// Copies rows from exactly one source into the prepared insert command. The source is
        /// either an IDataReader or a dBASE record reader, and the other is null. Each value can
        /// pass through ProcessFieldModifications. Returns the affected-row count for this file
        /// only.
        /// </summary>
        private static int InsertRowsFromReader(IDbCommand insertCmd, IDataReader inputReader, dBASE_Library.Reader dBASEBinaryReader, List<string> inputFields, List<string> insertParameters, List<KeyValuePair<string, dBASE_Field>> completeOutputSchema,
                                                Boolean encryptPatientInfo, Dictionary<int, int> maxHashedFieldLengths, Hashing hasher, HashSet<string> encryptedTextFields, HashSet<string> deletedTextFields,
                                                int hashOutputLength, bool includeUnderscores, bool hexOutput, string ageOption, string dobOption, string otherDateOption, bool addOrSubtractDays, bool addDays,
                                                int shiftByDays, bool useCapturaRules)
        {
            int localProcessedRows = 0;

            // For dBASE input this holds the current record, keyed by unbracketed field name.
            Dictionary<string, object> binaryReaderValues = null;

            // Ends when the source runs out of rows. It also returns early when cancellation is
            // set after a row.
            while (true)
            {
                if (inputReader != null)
                {
                    if (!inputReader.Read())
                    {
                        break;
                    }
                }
                else
                {
                    //dBASE - get next record
                    binaryReaderValues = dBASEBinaryReader.GetNextRecord();
                    if (binaryReaderValues == null)
                    {
                        break;
                    }
                }

                // With de-identification on, ProcessFieldModifications fetches values by field
                // name, so the reader's column order does not matter on this path.
                if (encryptPatientInfo)
                {
                    for (int y = 0, insertParametersLen = insertParameters.Count - 1; y <= insertParametersLen; y++)
                    {
                        ((dynamic)insertCmd.Parameters[y]).Value = ProcessFieldModifications(inputReader, binaryReaderValues, y, inputFields, completeOutputSchema, maxHashedFieldLengths[y],
                            hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                    }
                }
                else
                {
                    // Without de-identification, reader values are taken by ordinal. This relies
                    // on the SELECT listing fields in the same order as the parameters. dBASE
                    // values are looked up by unbracketed name.
                    for (int y = 0, insertParametersLen = insertParameters.Count - 1; y <= insertParametersLen; y++)
                    {
                        if (inputReader != null)
                        {
                            ((dynamic)insertCmd.Parameters[y]).Value = inputReader[y];
                        }
                        else
                        {
                            ((dynamic)insertCmd.Parameters[y]).Value = binaryReaderValues[TrimBrackets(inputFields[y])];
                        }
                    }
                }
                // Adds the engine's affected-row count, normally 1 per insert.
                localProcessedRows += insertCmd.ExecuteNonQuery();

                if (Globals.CancelAnalysis)
                {
                    return localProcessedRows;
                }

                // Progress fires every 100 rows up to 1000, then every 1000: 100, 200 … 900, 1000,
                // 2000 and so on. The count restarts at zero for each input file. Because && binds
                // tighter than ||, the two halves are the two ranges.
                if (localProcessedRows < 1000 && localProcessedRows % 100 == 0 ||
                        localProcessedRows >= 1000 && localProcessedRows % 1000 == 0)
                {
                    MergeProgressUpdate?.Invoke(false, string.Empty, localProcessedRows);
                }
            }

            return localProcessedRows;
        }

        /// <summary>
        /// Streams rows from one source into the dBASE writer as name-to-value dictionaries.
        /// Returns the number of rows handed to the writer for this file.
        /// </summary>
        private static int Append_dBASERowsFromReader(dBASE_Library.Writer outputWriter, IDataReader inputReader, dBASE_Library.Reader dBASEBinaryReader,
                                                      List<string> inputFields, List<KeyValuePair<string, dBASE_Field>> completeOutputSchema,
                                                      Boolean encryptPatientInfo, Dictionary<int, int> maxHashedFieldLengths, Hashing hasher,
                                                      HashSet<string> encryptedTextFields, HashSet<string> deletedTextFields, int hashOutputLength,
                                                      bool includeUnderscores, bool hexOutput, string ageOption, string dobOption, string otherDateOption,
                                                      bool addOrSubtractDays, bool addDays, int shiftByDays, bool useCapturaRules)
        {
            int localProcessedRows = 0;

            while (true)
            {
                // A new dictionary is created for each row. For dBASE input it is replaced by the
                // record the reader returns.
                Dictionary<string, object> readerValues = new Dictionary<string, object>();

                if (inputReader != null)
                {
                    if (!inputReader.Read())
                    {
                        break;
                    }
                }
                else
                {
                    //dBASE - get next record
                    readerValues = dBASEBinaryReader.GetNextRecord();
                    if (readerValues == null)
                    {
                        break;
                    }
                }

                Dictionary<string, object> outputValues = new Dictionary<string, object>();

                // De-identified rows contain exactly the selected input fields, keyed by
                // unbracketed name. Deleted or empty values are stored as DBNull.
                if (encryptPatientInfo)
                {
                    for (int f = 0, inputFieldsLen = inputFields.Count - 1; f <= inputFieldsLen; f++)
                    {
                        object outValue = ProcessFieldModifications(inputReader, readerValues, f, inputFields, completeOutputSchema, maxHashedFieldLengths[f],
                            hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption,
                            addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                        outputValues.Add(TrimBrackets(inputFields[f]), outValue);
                    }
                }
                else if (inputReader != null)
                {
                    // Without de-identification, every column of the result set is passed under
                    // the reader's own column name.
                    for (int f = 0, inputReaderLen = inputReader.FieldCount - 1; f <= inputReaderLen; f++)
                    {
                        outputValues.Add(inputReader.GetName(f), inputReader[f]);
                    }
                }
                else
                {
                    // dBASE input without de-identification passes the whole record unchanged,
                    // with every field the reader returned.
                    outputValues = readerValues;
                }

                // Every row is appended. The count rises by one for each row passed, since no
                // count comes back from the writer.
                outputWriter.UpdateOrAppendRecord(appendIfNotExists: true, fieldValues: outputValues);
                localProcessedRows += 1;

                if (Globals.CancelAnalysis)
                {
                    return localProcessedRows;
                }

                if (localProcessedRows < 1000 && localProcessedRows % 100 == 0 ||
                        localProcessedRows >= 1000 && localProcessedRows % 1000 == 0)
                {
                    MergeProgressUpdate?.Invoke(false, string.Empty, localProcessedRows);
                }
            }

            return localProcessedRows;
        }

        /// <summary>
        /// Writes one comma-separated line per source row, ordered by the full output schema, with
        /// empty cells for fields this file lacks. Returns the number of lines written.
        /// </summary>
        private static int AppendTextRowsFromReader(StreamWriter writer, IDataReader inputReader, dBASE_Library.Reader dBASEBinaryReader, 
                                                    List<string> inputFields, List<KeyValuePair<string, dBASE_Field>> completeOutputSchema,
                                                    Boolean encryptPatientInfo, Dictionary<int, int> maxHashedFieldLengths, Hashing hasher, 
                                                    HashSet<string> encryptedTextFields, HashSet<string> deletedTextFields, int hashOutputLength,
                                                    bool includeUnderscores, bool hexOutput, string ageOption, string dobOption, string otherDateOption, bool addOrSubtractDays, 
                                                    bool addDays, int shiftByDays, ref int rowIndex, bool useCapturaRules)
        {
            int localProcessedRows = 0;

            // Reused for every row and cleared after each line is written.
            Dictionary<string, string> readerValues = new Dictionary<string, string>();
            Dictionary<string, object> binaryReaderValues = null;

            while (true)
            {
                if (inputReader != null)
                {
                    if (!inputReader.Read())
                    {
                        break;
                    }
                }
                else
                {
                    //dBASE - get next record
                    binaryReaderValues = dBASEBinaryReader.GetNextRecord();
                    if (binaryReaderValues == null)
                    {
                        break;
                    }
                }

                for (int f = 0, inputFieldsLen = inputFields.Count - 1; f <= inputFieldsLen; f++)
                {
                    string fieldName = TrimBrackets(inputFields[f]);

                    // A DBNull result from ProcessFieldModifications leaves the key out, so that
                    // cell ends up empty. This covers deleted fields, empty values and options
                    // that map to removal.
                    if (encryptPatientInfo)
                    {
                        object outValue = ProcessFieldModifications(inputReader, binaryReaderValues, f, inputFields, completeOutputSchema, maxHashedFieldLengths[f],
                            hasher, encryptedTextFields, deletedTextFields, hashOutputLength, includeUnderscores, hexOutput, ageOption, dobOption, otherDateOption, addOrSubtractDays, addDays, shiftByDays, useCapturaRules);
                        if (outValue != DBNull.Value)
                        {
                            // Non-null results are turned into text with the Visual Basic string
                            // conversion.
                            readerValues.Add(fieldName, Microsoft.VisualBasic.CompilerServices.Conversions.ToString(outValue));
                        }
                    }
                    else if (inputReader != null)
                    {
                        // Without de-identification only string and DateTime columns are handled.
                        // Any other column type throws NotImplementedException, which propagates
                        // out of the merge.
                        Type inputFieldDataType = inputReader.GetFieldType(f);
                        if (inputFieldDataType == typeof(string))
                        {
                            readerValues.Add(fieldName, inputReader[f].NullSafeString());
                        }
                        else if (inputFieldDataType == typeof(DateTime))
                        {
                            DateTime outDateTime = inputReader[f].NullSafeDate();
                            // DateTime.MinValue is treated as no date and left out, giving an
                            // empty cell. Other dates use DateTime.ToString with the current
                            // culture.
                            if (outDateTime != DateTime.MinValue)
                            {
                                readerValues.Add(fieldName, outDateTime.ToString());
                            }
                        }
                        else
                        {
                            throw new NotImplementedException();
                        }
                    }
                    else
                    {
                        // For dBASE records the type comes from the value itself. DBNull gives an
                        // empty string, and other types throw as in the reader branch.
                        Type inputFieldDataType = binaryReaderValues[fieldName].GetType();
                        if (inputFieldDataType == typeof(string))
                        {
                            readerValues.Add(fieldName, binaryReaderValues[fieldName].NullSafeString());
                        }
                        else if (inputFieldDataType == typeof(DateTime))
                        {
                            DateTime outDateTime = binaryReaderValues[fieldName].NullSafeDate();
                            if (outDateTime != DateTime.MinValue)
                            {
                                readerValues.Add(fieldName, outDateTime.ToString());
                            }
                        }
                        else if (inputFieldDataType == typeof(DBNull))
                        {
                            readerValues.Add(fieldName, string.Empty);
                        }
                        else
                        {
                            throw new NotImplementedException();
                        }
                    }
                }
                // The row index was filtered out of the field list, so this key cannot collide
                // with a field. Its column position comes from the schema, which puts it first.
                readerValues.Add(DatabaseHelper.RowIndexColumnName, rowIndex.ToString());
                rowIndex++;

                // For example, schema [index, A, B, C] with values for the index and B only yields
                // the index, an empty cell, B's value and an empty cell, in that order, before
                // ToLine joins them.
                string outLine = completeOutputSchema.Select(field => !readerValues.ContainsKey(field.Key) ? string.Empty : readerValues[field.Key])
                    .ToLine(delimiter: ",");
                writer.WriteLine(outLine);
                localProcessedRows += 1;
                readerValues.Clear();

                if (Globals.CancelAnalysis)
                {
                    return localProcessedRows;
                }

                if (localProcessedRows < 1000 && localProcessedRows % 100 == 0 ||
                        localProcessedRows >= 1000 && localProcessedRows % 1000 == 0)
                {
                    MergeProgressUpdate?.Invoke(false, string.Empty, localProcessedRows);
                }
            }

            return localProcessedRows;
        }

        /// <summary>
        /// Returns the de-identified value of one field in the current row: a hash, the raw value,
        /// a capped age, a shifted or truncated date, or DBNull, meaning the value is removed.
        /// fieldName keeps its brackets. Reader, dictionary and set lookups use the trimmed form,
        /// while AgeField, DateOfBirthField and the patient ID check compare bracketed names.
        /// </summary>
        private static object ProcessFieldModifications(IDataReader inputReader, Dictionary<string, object> inputValues, int fieldIndex, List<string> inputFields,
                                                List<KeyValuePair<string, dBASE_Field>> completeOutputSchema, int fieldMaxLength, Hashing hasher, HashSet<string> encryptedTextFields,
                                                HashSet<string> deletedTextFields, int hashOutputLength, bool includeUnderscores, bool hexOutput, string ageOption, string dobOption,
                                                string otherDateOption, bool addOrSubtractDays, bool addDays, int shiftByDays, bool useCapturaRules)
        {
            string fieldName = inputFields[fieldIndex];
            object readerValue;
            if (inputReader != null)
            {
                readerValue = inputReader[TrimBrackets(fieldName)];
            }
            else
            {
                readerValue = inputValues[TrimBrackets(fieldName)];
            }

            // CAPTURA rules override whatever age and birth-date options were passed. They also
            // add the common encrypted and deleted field lists to the checks below.
            if (useCapturaRules)
            {
                ageOption = DataProtectionConfiguration.AgeProtectionOptions.AgeCaptura;
                dobOption = DataProtectionConfiguration.DateProtectionOptions.YearOfBirthCaptura;
            }

            // Hashing is tested first, so a field that is in both the encrypted and the deleted
            // set is hashed, not deleted.
            if (encryptedTextFields.Contains(TrimBrackets(fieldName)) ||
                (useCapturaRules && DataProtectionConfiguration.CommonlyEncryptedFields.Contains(TrimBrackets(fieldName))))
            {
                string value = readerValue.NullSafeString();
                // An empty hashed value returns DBNull, except for the patient ID, which is
                // rebuilt from the name fields when possible.
                if (string.IsNullOrWhiteSpace(value))
                {
                    if ((fieldName ?? "") == (CommonFields.Origin.PatientID.Bracket() ?? ""))
                    {
                        string firstName = string.Empty;
                        string lastName = string.Empty;
                        string fullName = string.Empty;

                        // Each name part is read only if that field was selected for this file.
                        // Missing parts stay empty strings.
                        if (inputFields.Contains(CommonFields.Origin.FirstName.Bracket()))
                        {
                            if (inputReader != null)
                            {
                                firstName = inputReader[CommonFields.Origin.FirstName].NullSafeString();
                            }
                            else
                            {
                                firstName = inputValues[CommonFields.Origin.FirstName].NullSafeString();
                            }
                        }
                        if (inputFields.Contains(CommonFields.Origin.LastName.Bracket()))
                        {
                            if (inputReader != null)
                            {
                                lastName = inputReader[CommonFields.Origin.LastName].NullSafeString();
                            }
                            else
                            {
                                lastName = inputValues[CommonFields.Origin.LastName].NullSafeString();
                            }
                        }
                        if (inputFields.Contains(CommonFields.Origin.FullName.Bracket()))
                        {
                            if (inputReader != null)
                            {
                                fullName = inputReader[CommonFields.Origin.FullName].NullSafeString();
                            }
                            else
                            {
                                fullName = inputValues[CommonFields.Origin.FullName].NullSafeString();
                            }
                        }

                        // The generated ID is lowercased before hashing, so letter-case
                        // differences in it do not change the hash. If no ID can be generated, the
                        // method falls through to DBNull.
                        string generatedID = modDatabaseTools.GeneratePatientIDFromName(firstName, lastName, fullName, 512).ToLowerInvariant();
                        if (!string.IsNullOrWhiteSpace(generatedID))
                        {
                            // Output length is the smaller of this field's cap and the requested
                            // length. For example, a cap of 20 and a requested length of 12 give
                            // 12. '0' is passed as the character argument alongside the underscore
                            // and hex flags.
                            return hasher.HashString(generatedID, Math.Min(fieldMaxLength, hashOutputLength), '0', includeUnderscores, hexOutput);
                        }
                    }
                }
                else
                {
                    // Non-empty values are hashed as read, without lowercasing, so the same
                    // identifier in a different letter case hashes differently.
                    return hasher.HashString(value, Math.Min(fieldMaxLength, hashOutputLength), '0', includeUnderscores, hexOutput);
                }
            }
            else if (!deletedTextFields.Contains(TrimBrackets(fieldName)) &&
                (!useCapturaRules ||
                    (useCapturaRules && !(DataProtectionConfiguration.CommonlyDeletedFields.Contains(TrimBrackets(fieldName))))))
            {
                // Reached only for fields that are neither hashed nor deleted. Deleted fields skip
                // every branch and return DBNull at the end.
                if (AgeField.Contains(fieldName))
                {
                    string selectedValue = ageOption ?? "";
                    if (selectedValue == (DataProtectionConfiguration.AgeProtectionOptions.NoChange ?? ""))
                    {
                        return readerValue;
                    }
                    else if (selectedValue != (DataProtectionConfiguration.AgeProtectionOptions.Delete ?? ""))
                    {
                        // Delete, and any option not matched below, ends in DBNull. An empty age
                        // also gives DBNull, while a non-integer age becomes "0".
                        string value = readerValue.NullSafeString();
                        if (!string.IsNullOrWhiteSpace(value))
                        {
                            if (int.TryParse(value, out int intAge))
                            {
                                selectedValue = ageOption ?? "";
                                if (selectedValue == (DataProtectionConfiguration.AgeProtectionOptions.AgeInYears ?? ""))
                                {
                                    return readerValue;
                                }
                                else if (selectedValue == (DataProtectionConfiguration.AgeProtectionOptions.AgeHipaa ?? ""))
                                {
                                    // Ages above the cap return the cap as text, and smaller ages
                                    // return the original value. The returned type can therefore
                                    // differ between rows.
                                    return intAge > DateTimeExtensions.MaxHipaaAge ? DateTimeExtensions.MaxHipaaAge.ToString() : readerValue;
                                }
                                else if (selectedValue == (DataProtectionConfiguration.AgeProtectionOptions.AgeCaptura ?? ""))
                                {
                                    return intAge > DateTimeExtensions.MaxCapturaAge ? DateTimeExtensions.MaxCapturaAge.ToString() : readerValue;
                                }
                            }
                            else
                            {
                                return "0";
                            }
                        }
                    }
                }
                else if (DateOfBirthField.Contains(fieldName))
                {
                    string selectedValue = dobOption ?? "";
                    if (selectedValue == (DataProtectionConfiguration.DateProtectionOptions.NoChange ?? ""))
                    {
                        return readerValue;
                    }
                    else if (selectedValue != (DataProtectionConfiguration.DateProtectionOptions.Delete ?? ""))
                    {
                        // The shift is applied before truncation, so truncation works on the
                        // shifted date. MonthAndYear keeps the shifted year and month with day 1,
                        // and YearOnly keeps the shifted year with January 1.
                        DateTime readerValueDateTime = readerValue.NullSafeDate().ApplyDateShift(addOrSubtractDays, addDays, shiftByDays);
                        // A missing birth date gives DBNull under every option except NoChange,
                        // which returned the raw value above.
                        if (readerValueDateTime != DateTime.MinValue)
                        {
                            selectedValue = dobOption ?? "";
                            if (selectedValue == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""))
                            {
                                return new DateTime(readerValueDateTime.Year, readerValueDateTime.Month, 1);
                            }
                            else if (selectedValue == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""))
                            {
                                return new DateTime(readerValueDateTime.Year, 1, 1);
                            }
                            else if (selectedValue == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? "") ||
                                selectedValue == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthCaptura ?? ""))
                            {
                                //Lastly, for YearOfBirth, look for the specimen collection date to determine how to truncate
                                //Default to current date
                                DateTime dateTimeNowDateConstruct = DateTime.Now.Date;

                                //Use the specimen collection date if present, otherwise the date of data entry
                                DateTime specimenDateTimeConstruct = default(DateTime);
                                // Reference date for year-of-birth rules: the specimen date if
                                // that field is selected and present, otherwise the date of data
                                // entry if selected and present, otherwise today.
                                if (inputFields.Contains(CommonFields.Specimen.SpecimenDate.Bracket()))
                                {
                                    if (inputReader != null)
                                    {
                                        specimenDateTimeConstruct = inputReader[CommonFields.Specimen.SpecimenDate].NullSafeDate();
                                    }
                                    else
                                    {
                                        specimenDateTimeConstruct = inputValues[CommonFields.Specimen.SpecimenDate].NullSafeDate();
                                    }
                                }

                                if (specimenDateTimeConstruct != DateTime.MinValue)
                                {
                                    dateTimeNowDateConstruct = specimenDateTimeConstruct;
                                }
                                else if (inputFields.Contains(CommonFields.Hidden.DateOfDataEntry.Bracket()))
                                {
                                    DateTime doeDateTimeConstruct;
                                    if (inputReader != null)
                                    {
                                        doeDateTimeConstruct = inputReader[CommonFields.Hidden.DateOfDataEntry].NullSafeDate();
                                    }
                                    else
                                    {
                                        doeDateTimeConstruct = inputValues[CommonFields.Hidden.DateOfDataEntry].NullSafeDate();
                                    }
                                    if (doeDateTimeConstruct != DateTime.MinValue)
                                    {
                                        dateTimeNowDateConstruct = doeDateTimeConstruct;
                                    }
                                }

                                //Now apply the date shift to the basis of the YOB de-identification method
                                //(DoE or collection date)
                                dateTimeNowDateConstruct = dateTimeNowDateConstruct.ApplyDateShift(addOrSubtractDays, addDays, shiftByDays);

                                // The reference date is shifted with the same settings as the
                                // birth date before the HIPAA or CAPTURA conversion uses it.
                                if ((dobOption ?? "") == (DataProtectionConfiguration.DateProtectionOptions.YearOfBirthHipaa ?? ""))
                                {
                                    readerValueDateTime = readerValueDateTime.ToHipaaDate(dateTimeNowDateConstruct);
                                }
                                else
                                {
                                    // Any year-of-birth option reaching this branch other than
                                    // HIPAA is the CAPTURA one.
                                    readerValueDateTime = readerValueDateTime.ToCapturaDate(dateTimeNowDateConstruct);
                                }

                                // A MinValue result from the conversion falls through to DBNull.
                                if (readerValueDateTime != DateTime.MinValue)
                                {
                                    return readerValueDateTime;
                                }
                            }
                        }
                    }
                }
                else if (completeOutputSchema.Find(f => (f.Key ?? "") == (fieldName.TrimBrackets() ?? "")).Value.FieldType == typeof(DateTime))
                {
                    // Applies to other fields whose output type is DateTime. The shift applies
                    // first, and NoChange returns the shifted date, so every date kept here is
                    // shifted. Delete, unknown options and missing dates give DBNull.
                    DateTime readerValueDateTime = readerValue.NullSafeDate().ApplyDateShift(addOrSubtractDays, addDays, shiftByDays);
                    if (readerValueDateTime != DateTime.MinValue)
                    {
                        string selectedValue = otherDateOption ?? "";
                        if (selectedValue == (DataProtectionConfiguration.DateProtectionOptions.NoChange ?? ""))
                        {
                            return readerValueDateTime;
                        }
                        else if (selectedValue != (DataProtectionConfiguration.DateProtectionOptions.Delete ?? "") &&
                                readerValueDateTime != DateTime.MinValue)
                        {
                            selectedValue = otherDateOption ?? "";
                            if (selectedValue == (DataProtectionConfiguration.DateProtectionOptions.MonthAndYear ?? ""))
                            {
                                return new DateTime(readerValueDateTime.Year, readerValueDateTime.Month, 1);
                            }
                            else if (selectedValue == (DataProtectionConfiguration.DateProtectionOptions.YearOnly ?? ""))
                            {
                                return new DateTime(readerValueDateTime.Year, 1, 1);
                            }
                        }
                    }
                }
                else
                {
                    // Any field that is not hashed, deleted, an age, a birth date or a DateTime
                    // passes through unchanged.
                    return readerValue;
                }
            }
            // DBNull marks a removed value. The insert writers store it as null, the dBASE writer
            // receives it as the field's value, and the text writer leaves the cell empty.
            return DBNull.Value;
        }

        /// <summary>
        /// Given a field name, check ensure proper bracket notation by adding brackets around the name
        /// </summary>
        /// <param name="fieldName">Name of the field in the output schema</param>
        /// <returns>Field name with leading and trailing bracket</returns>
        private static string Bracket(this string fieldName)
        {
            // For example, AGE becomes [AGE]. A name that already has brackets gets a second pair.
            return string.Format("[{0}]", fieldName);
        }

        /// <summary>
        /// Given a field name, check if it has brackets, and if so remove them
        /// </summary>
        /// <param name="fieldName">Name of the field in the output schema</param>
        /// <returns>Field name with leading and trailing bracket trimmed from the string</returns>
        private static string TrimBrackets(this string fieldName)
        {
            // Trims any number of leading and trailing '[' and ']', so [[AGE]] becomes AGE.
            // Brackets inside the name are kept.
            return fieldName.Trim(BracketChars);
        }

        /// <summary>
        /// Determine a list of fields whose types conflict with fields of the same name in the target fields
        /// </summary>
        /// <param name="sourceFields">Source fields to search</param>
        /// <param name="destFields">Target fields to search</param>
        /// <returns></returns>
        private static List<string> DetermineIncompatibleFields(List<KeyValuePair<string, dBASE_Field>> sourceFields, List<KeyValuePair<string, dBASE_Field>> destFields)
        {
            // A conflict needs exactly the same key, compared case-sensitively, and a different
            // FieldType. The row index is exempt because it is replaced by an Int32 field anyway.
            // For example, AGE stored as String in the schema and as Int32 in this file lists AGE.
            return sourceFields.Where(sf => destFields.Exists(
                    df => (sf.Key ?? "") == (df.Key ?? "") && sf.Value.FieldType != df.Value.FieldType &&
                        !((sf.Key ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))
                )).Select(sf => sf.Key).ToList();
        }


        #endregion Functions

        #region Private Classes
        /// <summary>
        /// Matches fields by name through invariant upper-casing. It is used by the Intersect that
        /// picks each file's fields from the output schema.
        /// </summary>
        private class KeyComparer : IEqualityComparer<KeyValuePair<string, dBASE_Field>>
        {
            public bool Equals(KeyValuePair<string, dBASE_Field> x, KeyValuePair<string, dBASE_Field> y)
            {
                return (x.Key.ToUpperInvariant() ?? "") == (y.Key.ToUpperInvariant() ?? "");
            }

            public int GetHashCode(KeyValuePair<string, dBASE_Field> obj)
            {
                // the hash of what Equals compares: the upper-cased name (the pair's own hash
                // takes in the field object, so equal names of two files did not meet)
                return obj.Key.ToUpperInvariant().GetHashCode();
            }
        }
        #endregion Private Classes

        #region Variables

        /// <summary>
        /// Holds bracketed names because ProcessFieldModifications compares them with bracketed
        /// field names.
        /// </summary>
        private static HashSet<string> AgeField { get; set; } = new HashSet<string>() { CommonFields.Origin.Age.Bracket() };
        /// <summary>
        /// Bracketed for the same reason as AgeField. Only this one birth-date field gets the
        /// dobOption rules.
        /// </summary>
        private static HashSet<string> DateOfBirthField { get; set; } = new HashSet<string>() { CommonFields.Origin.DateOfBirth.Bracket() };
        /// <summary>
        /// Characters that TrimBrackets removes from both ends of a field name.
        /// </summary>
        private static char[] BracketChars { get; set; } = new char[] { '[', ']' };

        #endregion Variables
    }
}
