/*
 * Moves isolate-table rows between SQLite databases and dBASE files, and keeps their table layouts
 * in step. MakeTableModifications handles layout: it clones the source layout when the output file
 * is absent, and otherwise compares source and destination fields and calls UpgradeTable, after an
 * optional archive callback. CopyTableData then moves rows, by attaching the output database and
 * running INSERT…SELECT for SQLite, or by reading and writing record by record for dBASE. For
 * dBASE it reads the target layout from the output file, so that layout must already be in place.
 * Layouts are carried either as KeyValuePair<string, dBASE_Field> lists or as DataField arrays,
 * and both converters between them drop the first element. The other helpers read OleDb and SQLite
 * schema tables and map type codes and CLR types between the representations.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec.DataManipulation
{
    public static class ManipulationLibrary
    {
        /// <summary>
        /// Sentinel split value that CopyTableData treats the same as a blank one. In SQLite both
        /// select rows whose split column is NULL or empty, and for dBASE both put an empty string
        /// into the replacement map. Only this class can change it.
        /// </summary>
        public static string BlankInstitutionCodeReplacement { get; private set; } = "_BLANKS_";

        /// <summary>
        /// Copies isolate rows from the input into outputFile and returns how many were copied. For
        /// SQLite with splitOnValue, only rows whose splitColumnHeader column matches splitVal are
        /// inserted. For dBASE, splitVal goes into a replacement map keyed by the column name and
        /// passed to Reader.GetNextRecord, which decides what that map does.
        /// </summary>
        public static int CopyTableData(SQLiteConnection inputConnection, string inputFile, string outputFile, Encoding dBaseEncoding, bool splitOnValue = false, string splitVal = "", string splitColumnHeader = "", List<string> selectedFields = null)
        {
            int recordsCopied = 0;
            string actualCopyCommand;
            if (outputFile.IsSQLite())
            {
                // A null or empty list means every column that the input connection reports for
                // the isolates table.
                if (selectedFields == null || selectedFields.Count == 0)
                {
                    selectedFields = SQLite_Database.GetTableSchema(inputConnection, DatabaseHelper.IsolatesTableName, true).Select(f => f.Key).ToList();
                }

                // Except returns a new list, so the caller's list is left unchanged. It also drops
                // duplicate names, so a field listed twice is copied once. The row index column is
                // never copied.
                selectedFields = selectedFields.Except(new[] { DatabaseHelper.RowIndexColumnName }).ToList();
                // Each name is bracketed with any ] doubled, and a null name becomes []. For
                // example, ["ID", "a]b"] gives "[ID], [a]]b]".
                string selectedFieldsList = string.Join(", ", (from f in selectedFields select string.Format("[{0}]", (f ?? string.Empty).Replace("]", "]]"))).ToList());
                string splitColumnName = (splitColumnHeader ?? string.Empty).Replace("]", "]]");

                if (splitOnValue)
                {
                    // A blank or sentinel split value selects rows whose column IS NULL or equals
                    // @splitVal, which is bound to an empty string below. Both kinds of empty
                    // value are therefore caught.
                    if (string.IsNullOrWhiteSpace(splitVal) || splitVal == BlankInstitutionCodeReplacement)
                    {
                        // The placeholders are ordered differently from the next format: {2} is
                        // the field list and {1} is the split column.
                        actualCopyCommand = string.Format("INSERT INTO [OutputDB].[{0}] ({2}) SELECT {2} FROM [{0}] WHERE [{1}] IS NULL OR [{1}] = @splitVal", DatabaseHelper.IsolatesTableName, splitColumnName, selectedFieldsList);
                    }
                    else
                    {
                        actualCopyCommand = string.Format("INSERT INTO [OutputDB].[{0}] ({1}) SELECT {1} FROM [{0}] WHERE [{2}] = @splitVal", DatabaseHelper.IsolatesTableName, selectedFieldsList, splitColumnName);
                    }
                }
                else
                {
                    actualCopyCommand = string.Format("INSERT INTO [OutputDB].[{0}] ({1}) SELECT {1} FROM [{0}]", DatabaseHelper.IsolatesTableName, selectedFieldsList);
                }

                // The command runs on the input connection, so the unqualified [table] is the
                // input database and [OutputDB] is the attached output file. The 3600-second
                // timeout allows for long copies.
                using (SQLiteCommand cmd = new SQLiteCommand(actualCopyCommand, inputConnection) { CommandTimeout = 3600 })
                {
                    // The attach must come before ExecuteNonQuery because the statement names
                    // OutputDB. The detach afterwards frees the alias; SQLite refuses to attach a
                    // second database under a name already in use.
                    SQLite_Database.AttachDatabase(inputConnection, outputFile, "OutputDB");
                    if (splitOnValue)
                    {
                        if (string.IsNullOrWhiteSpace(splitVal) || splitVal == BlankInstitutionCodeReplacement)
                        {
                            cmd.Parameters.AddWithValue("@splitVal", string.Empty);
                        }
                        else
                        {
                            cmd.Parameters.AddWithValue("@splitVal", splitVal);
                        }
                    }
                    // For an INSERT…SELECT, ExecuteNonQuery returns the number of rows inserted,
                    // which is the copied count.
                    recordsCopied = cmd.ExecuteNonQuery();
                    if (outputFile.IsSQLite())
                    {
                        SQLite_Database.DetachDatabase(inputConnection, "OutputDB");
                    }
                }
            }
            else
            {
                // Stays null when not splitting, so the reader gets no replacements.
                Dictionary<string, string> replaceVals = null;
                if (splitOnValue)
                {
                    replaceVals = new Dictionary<string, string>();
                    if (string.IsNullOrWhiteSpace(splitVal) || splitVal == BlankInstitutionCodeReplacement)
                    {
                        replaceVals.Add(splitColumnHeader, string.Empty);
                    }
                    else
                    {
                        replaceVals.Add(splitColumnHeader, splitVal);
                    }
                }

                using (dBASE_Library.Reader reader = new dBASE_Library.Reader(inputFile, dBaseEncoding, null, false, false))
                {
                    ushort headerLen = 0;
                    int recordLen = 0;
                    // The layout comes from outputFile, not inputFile, so records are written with
                    // the output's fields. The first element of GetSchema's result is dropped by
                    // the conversion.
                    List<KeyValuePair<string, dBASE_Field>> actualFields = ConvertDataFieldRepresentation(dBASE_Library.GetSchema(outputFile, ref recordLen, ref headerLen));
                    using (dBASE_Library.Writer writer = new dBASE_Library.Writer(outputFile, actualFields, dBaseEncoding))
                    {
                        // Each non-null record is counted and then appended; the first null ends
                        // the copy.
                        Dictionary<string, object> rdr = reader.GetNextRecord(false, replaceVals, true);
                        while (rdr != null)
                        {
                            recordsCopied++;
                            writer.UpdateOrAppendRecord(true, rdr);
                            rdr = reader.GetNextRecord(false, replaceVals, true);
                        }
                    }
                }
            }
            return recordsCopied;
        }

    /// <summary>
    /// Builds an unused file path from the directory (adding a separator if missing), the first 8
    /// hex digits of a new GUID, and the extension. For example, "C:\data" with the default
    /// extension gives "C:\data\" plus 8 hex characters plus ".DBF". A null or empty directory
    /// gives a bare name relative to the current directory. The loop retries until the name is not
    /// on disk, but the file itself is not created.
    /// </summary>
    public static string GetTempFileName(string outputDirectory, string extension = "DBF")
    {
        if (!string.IsNullOrEmpty(outputDirectory))
        {
            if (!outputDirectory.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                outputDirectory += Path.DirectorySeparatorChar;
            }
        }
        string tempFile;
        do
        {
            tempFile = string.Format("{0}{1}.{2}", outputDirectory, Guid.NewGuid().ToString("N").Substring(0, 8), extension);
        }
        while (File.Exists(tempFile));
        return tempFile;
    }

    /// <summary>
    /// Creates an empty isolates table at dest using the layout of source, or predeterminedFields
    /// when given. When dest is SQLite, the layout is read through connection, which is then cast
    /// and must be a SQLiteConnection. Otherwise the layout is read from the dBASE file named by
    /// source.
    /// </summary>
    public static void CloneTable(IDbConnection connection, string source, string dest, Encoding dBaseEncoding, List<KeyValuePair<string, dBASE_Field>> predeterminedFields = null)
    {
        List<KeyValuePair<string, dBASE_Field>> cloneFields;
        if (predeterminedFields == null)
        {
            if (dest.IsSQLite())
            {
                cloneFields = SQLite_Database.GetTableSchema((SQLiteConnection)connection, DatabaseHelper.IsolatesTableName, true);
            }
            else
            {
                // The first row is always an _rowindex field, so skip the first one (don't want 2 in new table)
                int recordLen = 0;
                ushort headerLen = 0;
                cloneFields = ConvertDataFieldRepresentation(dBASE_Library.GetSchema(source, ref recordLen, ref headerLen));
            }
        }
        else
        {
            cloneFields = predeterminedFields;
        }
        if (dest.IsSQLite())
        {
            // A separate connection is opened to dest; the table definition is created there and
            // the connection closes at the end of the using block.
            using (SQLiteConnection connection2 = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(dest)))
            {
                connection2.Open();
                SQLite_Database.CreateSQLiteTableDef(connection2, DatabaseHelper.IsolatesTableName, cloneFields);
            }
        }
        else
        {
            // The writer is disposed without appending any record, so dest gets only the field
            // layout.
            using (dBASE_Library.Writer writer = new dBASE_Library.Writer(dest, cloneFields, dBaseEncoding))
            { }
        }
    }

    /// <summary>
    /// Brings destFile's isolates table up to date, starting from its current layout: it adds
    /// additionalFields and, for dBASE only, widens enlargedFields. SQLite columns are added in
    /// place. A dBASE file is rebuilt as a temp copy with the new layout, which then replaces the
    /// original.
    /// </summary>
    public static void UpgradeTable(string destFile, List<KeyValuePair<string, dBASE_Field>> additionalFields, List<KeyValuePair<string, dBASE_Field>> enlargedFields, string destFileDisplayName, Encoding dBaseEncoding, bool emitMessages = true)
    {
        List<KeyValuePair<string, dBASE_Field>> fieldsToAdd;
        int recordLen = 0;
        if (destFile.IsSQLite())
        {
            using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(destFile)))
            {
                connection.Open();
                fieldsToAdd = SQLite_Database.GetTableSchema(connection, DatabaseHelper.IsolatesTableName, true);
            }
        }
        else
        {
            ushort headerLen = 0;
            fieldsToAdd = ConvertDataFieldRepresentation(dBASE_Library.GetSchema(destFile, ref recordLen, ref headerLen));
        }

        if (additionalFields.Count > 0)
        {
            if (emitMessages)
            {
                Console.WriteLine(string.Format("Adding ({0}) to {1}"
                    , string.Join(", ", additionalFields.Select(f => f.Key).ToList()), destFileDisplayName));
            }
            // New fields go after the existing ones, so the existing column order is kept.
            fieldsToAdd.AddRange(additionalFields);
        }

        if (!destFile.IsSQLite() && enlargedFields.Count > 0)
        {
            if (emitMessages)
            {
                Console.WriteLine(string.Format("Enlarging ({0}) in {1}"
                    , string.Join(", ", enlargedFields.Select(f => f.Key).ToList()), destFileDisplayName));
            }
            // Enlarge the fields, keeping their locations unchanged
            foreach (KeyValuePair<string, dBASE_Field> enlargedField in enlargedFields)
            {
                // First throws InvalidOperationException if an enlarged name is not in the
                // destination layout. DetermineEnlargedFields only returns names that exist in the
                // destination. Writing the new pair back at the same index keeps the column
                // position.
                KeyValuePair<string, dBASE_Field> kvpOld = fieldsToAdd.First(f => f.Key == enlargedField.Key);
                fieldsToAdd[fieldsToAdd.IndexOf(kvpOld)] = enlargedField;
            }
        }
        // Move the _rowindex to the start
        int indOfRowIndex = fieldsToAdd.FindIndex(f => f.Key == DatabaseHelper.RowIndexColumnName);
        // An index of -1 (not found) or 0 (already first) leaves the list unchanged.
        if (indOfRowIndex > 0)
        {
            KeyValuePair<string, dBASE_Field> rowKvp = fieldsToAdd[indOfRowIndex];
            fieldsToAdd.RemoveAt(indOfRowIndex);
            fieldsToAdd.Insert(0, rowKvp);
        }

        if (destFile.IsSQLite())
        {
            if (additionalFields.Count > 0)
            {
                // A default pair is placed first because ConvertDataFieldRepresentation drops
                // element 0. Without it the first new field would be lost. For example, [AGE, SEX]
                // becomes [default, AGE, SEX] and converts to AGE and SEX.
                List<DataField> addFields = ConvertDataFieldRepresentation(Enumerable.Concat(new List<KeyValuePair<string, dBASE_Field>>() { default(KeyValuePair<string, dBASE_Field>) }, additionalFields.ToList()).ToList());
                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(destFile)))
                {
                    connection.Open();
                    SQLite_Database.AddFieldsToTable(connection, DatabaseHelper.IsolatesTableName, addFields);
                }
            }
        }
        else
        {
            if (emitMessages)
            {
                Console.WriteLine("Creating table template");
            }

            // Putting the temp file beside destFile makes the final File.Move a rename within one
            // directory.
            string tempFile = GetTempFileName(Path.GetDirectoryName(destFile));
            using (dBASE_Library.Reader reader = new dBASE_Library.Reader(destFile, dBaseEncoding, null, false, false))
            {
                using (dBASE_Library.Writer writer = new dBASE_Library.Writer(tempFile, fieldsToAdd, dBaseEncoding))
                {
                    if (emitMessages)
                    {
                        Console.WriteLine("Copying table data into upgraded template");
                    }

                    // Every record of the old file is appended to the temp file, which the writer
                    // lays out with the upgraded fields.
                    Dictionary<string, object> rdr = reader.GetNextRecord(false, null, false);
                    while (rdr != null)
                    {
                        writer.UpdateOrAppendRecord(true, rdr);
                        rdr = reader.GetNextRecord(false, null, false);
                    }
                }
            }

            // // // // // // // // // // // // // // // // // // // // // // // // // // // // //
            // SWAP TEMP FILE FOR ORIGINAL DESTINATION FILE - OVERWRITING THE ORIGINAL ONE  // //
            // // // // // // // // // // // // // // // // // // // // // // // // // // // // //
            File.Delete(destFile);
            // File.Move throws if the target exists, which is why destFile is deleted first.
            File.Move(tempFile, destFile);
        }
    }

    /// <summary>
    /// Lists column names of the dBASE table behind outputFile through OleDb. The table restriction
    /// is the file name without extension, so "C:\x\ISOL.DBF" gives "ISOL". Column 3 of each schema
    /// row holds the name. Unlike Get_dBaseSchemaDataTable, the rows are not sorted.
    /// </summary>
    public static List<string> GetFieldNames(OleDbConnection connection, string outputFile)
    {
        List<string> results = new List<string>();
        DataTable schemaTable = connection.GetSchema(OleDbMetaDataCollectionNames.Columns, new string[4] { null, null, Path.GetFileNameWithoutExtension(outputFile), null });
        foreach (DataRow row in schemaTable.Rows)
        {
            results.Add(row[3].ToString());
        }
        return results;
    }

    /// <summary>
    /// Sorts the schema rows by ORDINAL_POSITION. ToTable copies the view into a new DataTable, so
    /// disposing the raw schema table at the end of the using block leaves the result intact.
    /// </summary>
    public static DataTable Get_dBaseSchemaDataTable(OleDbConnection connection, string mappedFile)
    {
        using (DataTable schemaTable = connection.GetSchema(OleDbMetaDataCollectionNames.Columns, new string[4] { null, null, Path.GetFileNameWithoutExtension(mappedFile), null }))
        {
            schemaTable.DefaultView.Sort = "ORDINAL_POSITION ASC";
            return schemaTable.DefaultView.ToTable();
        }
    }

    /// <summary>
    /// Builds a layout from the OleDb schema in column order; unlike
    /// ConvertDataFieldRepresentation, it skips no element. Column 11 is mapped through
    /// Map_dBASE_DataType. The length comes from column 13, and only for string fields. Precision
    /// and scale come from columns 15 and 16, only for decimal fields and only when both are
    /// non-null. Anything not read stays 0.
    /// </summary>
    public static List<KeyValuePair<string, dBASE_Field>> GetTableSchema(OleDbConnection connection, string mappedFile)
    {
        List<KeyValuePair<string, dBASE_Field>> results = new List<KeyValuePair<string, dBASE_Field>>();
        using (DataTable schemaTable = Get_dBaseSchemaDataTable(connection, mappedFile))
        {
            foreach (DataRow row in schemaTable.Rows)
            {
                string name = row[3].ToString();
                Type type2 = Map_dBASE_DataType((int)row[11]);
                long maxLen = 0L;
                long maxDecPoint = 0L;
                long decPrec = 0L;
                if (!(row[13] is DBNull) && type2 == typeof(string))
                {
                    maxLen = (long)row[13];
                }
                else if (!(row[15] is DBNull) && !(row[16] is DBNull) && type2 == typeof(decimal))
                {
                    maxDecPoint = Convert.ToInt64(row[15]);
                    decPrec = Convert.ToInt64(row[16]);
                }
                dBASE_Field f = new dBASE_Field(type2, maxLen, maxDecPoint, decPrec);
                KeyValuePair<string, dBASE_Field> fieldPair = new KeyValuePair<string, dBASE_Field>(name, f);
                results.Add(fieldPair);
            }
            return results;
        }
    }

    /// <summary>
    /// Prepares outputFile's isolates table to take inputFile's rows. If the file is missing,
    /// CloneTable creates it and the method returns without comparing. Otherwise the layout is
    /// upgraded when the destination lacks source fields or, for dBASE only, when source string
    /// fields are longer. Fields found only in the destination stay. createArchive receives
    /// (outputFile, outputFileName, archiveOutputDirectory) before any change is made.
    /// </summary>
    public static void MakeTableModifications(SQLiteConnection connection, string inputFile, string outputFile, Encoding dBaseEncoding, Action<string, string, string> createArchive = null, string archiveOutputDirectory = "", string outputFileName = "", List<KeyValuePair<string, dBASE_Field>> predeterminedFields = null)
    {
        bool isExistingDestFile = File.Exists(outputFile);
        if (!isExistingDestFile)
        {
            CloneTable(connection, inputFile, outputFile, dBaseEncoding, predeterminedFields);
            return;
        }

        List<KeyValuePair<string, dBASE_Field>> sourceFields;
        List<KeyValuePair<string, dBASE_Field>> destFields;
        List<KeyValuePair<string, dBASE_Field>> missingFields;
        List<KeyValuePair<string, dBASE_Field>> enlargedFields;

        if (predeterminedFields == null)
        {
            if (outputFile.IsSQLite())
            {
                // For SQLite output, the source layout is read from connection, not from
                // inputFile.
                sourceFields = SQLite_Database.GetTableSchema(connection, DatabaseHelper.IsolatesTableName, true);
            }
            else
            {
                int recordLen = 0;
                ushort headerLen = 0;
                sourceFields = ConvertDataFieldRepresentation(dBASE_Library.GetSchema(inputFile, ref recordLen, ref headerLen));
            }
        }
        else
        {
            sourceFields = predeterminedFields;
        }

        if (outputFile.IsSQLite())
        {
            using (SQLiteConnection c = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(outputFile)))
            {
                c.Open();
                destFields = SQLite_Database.GetTableSchema(c, DatabaseHelper.IsolatesTableName, true);
            }
        }
        else
        {
            int recordLen = 0;
            ushort headerLen = 0;
            destFields = ConvertDataFieldRepresentation(dBASE_Library.GetSchema(outputFile, ref recordLen, ref headerLen));
        }

        missingFields = DetermineNewFields(sourceFields, destFields);
        enlargedFields = DetermineEnlargedFields(sourceFields, destFields);

        // Enlarged fields only trigger an upgrade for dBASE, because UpgradeTable widens fields
        // only in the dBASE rebuild.
        if (missingFields.Count != 0 || (!outputFile.IsSQLite() && enlargedFields.Count != 0))
        {
            if (string.IsNullOrWhiteSpace(outputFileName))
            {
                // A blank name defaults to the output file name without extension. It is passed to
                // the archive callback and used as the display name in UpgradeTable's messages.
                outputFileName = Path.GetFileNameWithoutExtension(outputFile);
            }

            createArchive?.Invoke(outputFile, outputFileName, archiveOutputDirectory);

            UpgradeTable(outputFile, missingFields, enlargedFields, outputFileName, dBaseEncoding);
        }
    }

    /// <summary>
    /// Returns source fields whose name is absent from dest, in source order. Names are compared
    /// with ordinal, case-sensitive ==, so source ID, AGE, SEX against dest ID, age returns both
    /// AGE and SEX.
    /// </summary>
    public static List<KeyValuePair<string, dBASE_Field>> DetermineNewFields(List<KeyValuePair<string, dBASE_Field>> sourceFields, List<KeyValuePair<string, dBASE_Field>> destFields)
    {
        return sourceFields.Where(sf => !destFields.Exists(df => sf.Key == df.Key)).ToList();
    }

    /// <summary>
    /// Returns source string fields that exist in dest as strings with a smaller maximum length.
    /// The source pair is returned, so UpgradeTable substitutes the wider definition. For example,
    /// source NAME of length 40 against dest length 20 is returned; against 40 or 50, or against a
    /// non-string dest field, it is not.
    /// </summary>
    public static List<KeyValuePair<string, dBASE_Field>> DetermineEnlargedFields(List<KeyValuePair<string, dBASE_Field>> sourceFields, List<KeyValuePair<string, dBASE_Field>> destFields)
    {
        return sourceFields.Where
            (sf => destFields.Exists(df => sf.Key == df.Key
                      && sf.Value.FieldType == df.Value.FieldType
                      && sf.Value.FieldType == typeof(string)
                      && sf.Value.MaxStringLength > df.Value.MaxStringLength
                    )
            ).ToList();
    }

    /// <summary>
    /// Returns fields with the same name but a different FieldType; lengths are not compared.
    /// </summary>
    public static List<KeyValuePair<string, dBASE_Field>> DetermineMismatchedFields(List<KeyValuePair<string, dBASE_Field>> sourceFields, List<KeyValuePair<string, dBASE_Field>> destFields)
    {
        return sourceFields.Where(sf => destFields.Exists(df => sf.Key == df.Key && sf.Value.FieldType != df.Value.FieldType)).ToList();
    }

    /// <summary>
    /// Converts DataField[] to pairs, dropping element 0. dbType is mapped by
    /// MapCALNEVIO_DataTypeToDbase, which throws on an unknown code.
    /// </summary>
    public static List<KeyValuePair<string, dBASE_Field>> ConvertDataFieldRepresentation(DataField[] fields)
    {
        return fields.Skip(1).Select(xf => new KeyValuePair<string, dBASE_Field>(xf.dbName, new dBASE_Field(MapCALNEVIO_DataTypeToDbase(xf.dbType), xf.dbLength, (long)xf.dbLength, xf.dbScale))).ToList();
    }

    /// <summary>
    /// Also drops element 0, so callers must put a placeholder first. Convert.ToInt32 throws
    /// OverflowException if a length or scale exceeds the int range.
    /// </summary>
    public static List<DataField> ConvertDataFieldRepresentation(List<KeyValuePair<string, dBASE_Field>> fields)
    {
        return fields.Skip(1).Select
            (xf => new DataField()
             {
                 dbName = xf.Key,
                 dbType = MapTypeToCALNEVIO(xf.Value.FieldType),
                 dbLength = Convert.ToInt32(xf.Value.MaxStringLength),
                 dbScale = Convert.ToInt32(xf.Value.DecimalScale)
             }
            ).ToList();
    }

    /// <summary>
    /// Joins one definition per field. For example, [AGE:int, NAME:string 40] gives "[AGE] integer
    /// NULL, [NAME] varchar(40) NULL".
    /// </summary>
    public static string GenerateColumnSql(List<KeyValuePair<string, dBASE_Field>> additionalFields)
    {
        return string.Join(", ", from kvp in additionalFields select GenerateSingleFieldSql(kvp));
    }

    /// <summary>
    /// Reads the isolates layout of filePath + fileName into fields and counts the antibiotic
    /// fields. The two parts are joined as-is, so filePath needs a trailing separator.
    /// labDataFields is used only for SQLite text lengths.
    /// </summary>
    public static void GetFileStructure(string filePath, string fileName, ref DataField[] fields
        , ref int numDrugsInFile, DataField[] labDataFields)
    {
        if (fileName.IsAccess())
        {
            using (OleDbConnection connection = new OleDbConnection(DatabaseHelper.GetConnectionString(filePath + fileName)))
            {
                connection.Open();
                using (DataTable schemaTable = AccessManipulationLibrary.Get_AccessSchemaDataTable(connection, DatabaseHelper.IsolatesTableName))
                {
                    GetStructureFromSchemaTable(schemaTable, ref fields, ref numDrugsInFile, false, labDataFields);
                }
            }
        }
        else if (fileName.IsSQLite())
        {
            using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(filePath + fileName)))
            {
                connection.Open();
                using (DataTable schemaTable = SQLite_Database.Get_SQLiteSchemaDataTable(connection, DatabaseHelper.IsolatesTableName))
                {
                    GetStructureFromSchemaTable(schemaTable, ref fields, ref numDrugsInFile, true, labDataFields);
                }
            }
        }
        else
        {
            int recordLen = 0;
            ushort headerLen = 0;
            fields = dBASE_Library.GetSchema(filePath + fileName, ref recordLen, ref headerLen);

            // Starts at 1, leaving element 0 of GetSchema's result untouched.
            for (int i = 1, ubound = fields.Count() - 1; i <= ubound; i++)
            {
                // If the field is Text and is an antibiotic field...
                if (fields[i].dbType == FieldTypes.Text && Misc.IsAntibioticField(fields[i].dbName))
                {
                    // Take care of setting it to the correct field type
                    fields[i].dbType = FieldTypes.Antibiotic;
                }
                else if (fields[i].dbType == FieldTypes.Date_)
                {
                    // Date fields get length 8, the same as in the other branches.
                    fields[i].dbLength = 8;
                }
            }
            // Counts every Antibiotic field after element 0, including any that GetSchema already
            // reported as Antibiotic.
            numDrugsInFile = (from f in fields.Skip(1) where f.dbType == FieldTypes.Antibiotic select f).Count();
        }
    }

    /// <summary>
    /// Puts schema row i into slot i + 1 and leaves slot 0 at its default. Column 3 gives the name
    /// and column 11 the type. An unknown type throws NotImplementedException; the caller's ref
    /// variable already holds the new array, so it is left partly filled.
    /// </summary>
    public static void GetStructureFromSchemaTable(DataTable schemaTable, ref DataField[] fields, ref int numDrugsInFile, bool sqliteSchema, DataField[] labFields)
    {
        fields = new DataField[schemaTable.Rows.Count + 1];
        numDrugsInFile = 0;
        for (int i = 0, ubound = schemaTable.Rows.Count - 1; i <= ubound; i++)
        {
            int j = i + 1;

            string fieldName = schemaTable.Rows[i][3].NullSafeString();
            fields[j].dbName = fieldName;

            if (sqliteSchema)
            {
                // SQLite type names match exactly and case-sensitively, so "TEXT" or "varchar"
                // reaches the throw.
                string dataType = schemaTable.Rows[i][11].NullSafeString() ?? "";
                switch (dataType)
                {
                    case "text":
                        fields[j].dbType = FieldTypes.Text;
                        // The length comes from the first lab field (after slot 0) with the same
                        // name, otherwise 255. Integer fields get no length.
                        if (labFields != null && labFields.Skip(1).Any(f => f.dbName == fieldName))
                        {
                            fields[j].dbLength = labFields.Skip(1).First(f => f.dbName == fieldName).dbLength;
                        }
                        else
                        {
                            fields[j].dbLength = 255;
                        }
                        break;
                    case "date":
                        fields[j].dbType = FieldTypes.Date_;
                        fields[j].dbLength = 8;
                        break;
                    case "integer":
                        fields[j].dbType = FieldTypes.Integer_;
                        break;
                    default:
                        throw new NotImplementedException();
                }
            }
            else // OleDb Access
            {
                // A null type code becomes -1 and reaches the throw. Text lengths read from column
                // 13 become 0 when null.
                int schemaDataType = schemaTable.Rows[i][11].NullSafeInt(-1);
                switch (schemaDataType)
                {
                    case 130:
                    case 200:
                    case 201:
                    case 202:
                    case 203:
                        fields[j].dbType = FieldTypes.Text;
                        fields[j].dbLength = Convert.ToInt32(schemaTable.Rows[i][13].NullSafeLong(0));
                        break;
                    case 7:
                    case 133:
                    case 135:
                        fields[j].dbType = FieldTypes.Date_;
                        fields[j].dbLength = 8;
                        break;
                    case 3:
                    case 5:
                        fields[j].dbType = FieldTypes.Integer_;
                        break;
                    default:
                        throw new NotImplementedException();
                }
            }

            // If the field is Text and is an antibiotic field...
            if (fields[j].dbType == FieldTypes.Text && Misc.IsAntibioticField(fields[j].dbName))
            {
                // Take care of numDrugsInFile and setting it to the correct field type
                numDrugsInFile++;
                fields[j].dbType = FieldTypes.Antibiotic;
            }
        }
    }

    /// <summary>
    /// Produces "[name] type NULL", with the name bracketed and any ] doubled.
    /// </summary>
    private static string GenerateSingleFieldSql(KeyValuePair<string, dBASE_Field> kvp)
    {
        string dataType;
        Type fieldType = kvp.Value.FieldType;
        if (fieldType == typeof(decimal))
        {
            dataType = string.Format("decimal({0},{1})", kvp.Value.DecimalPrecision, kvp.Value.DecimalScale);
        }
        else if (fieldType == typeof(string))
        {
            // String lengths are capped at 254: 300 gives varchar(254) and 40 gives varchar(40).
            dataType = string.Format("varchar({0})", Math.Min(kvp.Value.MaxStringLength, 254));
        }
        else if (fieldType == typeof(int))
        {
            dataType = "integer";
        }
        else if (fieldType == typeof(bool))
        {
            dataType = "logical";
        }
        else if (fieldType == typeof(DateTime))
        {
            dataType = "date";
        }
        else if (fieldType == typeof(float))
        {
            dataType = "real";
        }
        else if (fieldType == typeof(double))
        {
            dataType = "float";
        }
        else if (fieldType == typeof(long))
        {
            dataType = "bigint";
        }
        else
        {
            // Any other type, short included, gets an empty type name, so a field X yields "[X]
            // NULL".
            dataType = string.Empty;
        }

        return string.Format("[{0}] {1} NULL", (kvp.Key ?? string.Empty).Replace("]", "]]"), dataType);
    }

    /// <summary>
    /// Maps an OleDb schema type code to a CLR type. Codes not listed fall back to string, so this
    /// never throws.
    /// </summary>
    public static Type Map_dBASE_DataType(int dataTypeCode)
    {
        Type type = typeof(string);
        switch (dataTypeCode)
        {
            case 14:
            case 131:
            case 139:
            case 6:
                type = typeof(decimal);
                break;
            case 7:
            case 133:
                type = typeof(DateTime);
                break;
            case 11:
                type = typeof(bool);
                break;
            case 5:
                type = typeof(double);
                break;
            case 3:
                type = typeof(int);
                break;
            case 20:
                type = typeof(long);
                break;
            case 4:
                type = typeof(float);
                break;
            case 2:
                type = typeof(short);
                break;
        }
        return type;
    }

    /// <summary>
    /// Null is treated as "" and maps to string. Matching is case-sensitive, so "text" throws
    /// ArgumentException naming the code.
    /// </summary>
    public static Type MapCALNEVIO_DataTypeToDbase(string dataTypeCode)
    {
        Type type = typeof(string);
        switch (dataTypeCode ?? "")
        {
            case "":
            case "TEXT":
            // Antibiotic maps to string, and MapTypeToCALNEVIO maps string back to
            // FieldTypes.Text. GetFileStructure restores Antibiotic from the field name.
            case "ANTIBIOTIC":
                break;
            case "DATE":
                type = typeof(DateTime);
                break;
            case "NUMERIC":
                type = typeof(float);
                break;
            case "INTEGER":
                type = typeof(int);
                break;
            case "BOOLEAN":
                type = typeof(bool);
                break;
            case "DOUBLE":
                type = typeof(double);
                break;
            default:
                throw new ArgumentException(string.Format("{0} '{1}'", TorroTec_Resources.Resources.DataType, dataTypeCode));
        }
        return type;
    }

    /// <summary>
    /// Both double and decimal map to Double_. Types without a case, such as long or short, throw
    /// ArgumentException.
    /// </summary>
    public static string MapTypeToCALNEVIO(Type dataType)
    {
        string type = FieldTypes.Text;
        if (dataType == typeof(string))
        {
            // nop
        }
        else if (dataType == typeof(DateTime))
        {
            type = FieldTypes.Date_;
        }
        else if (dataType == typeof(float))
        {
            type = FieldTypes.Numeric;
        }
        else if (dataType == typeof(int))
        {
            type = FieldTypes.Integer_;
        }
        else if (dataType == typeof(bool))
        {
            type = FieldTypes.Boolean_;
        }
        else if (dataType == typeof(double) || dataType == typeof(decimal))
        {
            type = FieldTypes.Double_;
        }
        else
        {
            throw new ArgumentException(string.Format("{0} '{1}'", TorroTec_Resources.Resources.DataType, dataType));
        }
        return type;
    }

    /// <summary>
    /// Types without a case, string and decimal included, become VarChar, so this never throws.
    /// </summary>
    public static OleDbType MapDataTypeToOleDbDataType(Type dataType)
    {
        OleDbType type = OleDbType.VarChar;
        if (dataType == typeof(DateTime))
        {
            type = OleDbType.Date;
        }
        else if (dataType == typeof(float))
        {
            type = OleDbType.Single;
        }
        else if (dataType == typeof(int))
        {
            type = OleDbType.Integer;
        }
        else if (dataType == typeof(double))
        {
            type = OleDbType.Double;
        }
        else if (dataType == typeof(bool))
        {
            type = OleDbType.Boolean;
        }
        return type;
    }

        /// <summary>
        /// Builds a DataField from one OleDb columns-schema row, read by column name. It accepts
        /// fewer type codes than the Access branch of GetStructureFromSchemaTable and decides
        /// antibiotic fields itself. An unknown or null DATA_TYPE (-1) throws a plain Exception.
        /// </summary>
        public static DataField GetDataFieldFromOleDefinition(DataRow schemaRow)
        {
            DataField df = new DataField();
            df.dbName = schemaRow["COLUMN_NAME"].NullSafeString();

            int nOledbType = schemaRow["DATA_TYPE"].NullSafeInt(-1);
            switch (nOledbType)
            {
                case 3:
                case 5:
                    df.dbType = FieldTypes.Integer_;
                    break;
                case 130:
                case 200:
                    if (Misc.IsAntibioticField(df.dbName))
                    {
                        df.dbType = FieldTypes.Antibiotic;
                    }
                    else
                    {
                        df.dbType = FieldTypes.Text;
                    }
                    // A null maximum length becomes 0.
                    df.dbLength = Convert.ToInt32(schemaRow["CHARACTER_MAXIMUM_LENGTH"].NullSafeLong(0));
                    break;
                case 7:
                    df.dbType = FieldTypes.Date_;
                    df.dbLength = 8;
                    break;
                default:
                    throw new Exception();
            }

            return df;
        }
    }
}
