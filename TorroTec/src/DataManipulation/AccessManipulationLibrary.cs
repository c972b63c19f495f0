/*
 * Builds and alters Access tables through OLE DB. GetTableSchema reads a table's columns in
 * ordinal order and turns each one into a name paired with a dBASE_Field. CreateAccessTable takes
 * such a list, drops any table of the same name and creates the table afresh from SQL built by
 * GenerateSingleFieldSql. The add, drop and alter column methods each open their own connection
 * and issue one ALTER TABLE per field, with types chosen by GetAccessFieldType from a DataField's
 * dbType. Names are bracketed, with closing brackets doubled by EscapeIdentifier.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Linq;

/* File library to contain input handling and output logic for conversion of an input file to Access (.accdb) file */

namespace TorroTec.DataManipulation
{
    public static class AccessManipulationLibrary
    {
        #region Methods

        /// <summary>
        /// Restricts the Columns schema to tableName, leaving catalog, schema and column open. It
        /// then sorts by ORDINAL_POSITION and returns a sorted copy, so the caller gets columns in
        /// table order while the original schema table is disposed.
        /// </summary>
        public static System.Data.DataTable Get_AccessSchemaDataTable(OleDbConnection connection, string tableName)
        {
            using (DataTable schemaTable = connection.GetSchema(OleDbMetaDataCollectionNames.Columns, new string[] { null, null, tableName, null }))
            {
                schemaTable.DefaultView.Sort = "ORDINAL_POSITION ASC";
                return schemaTable.DefaultView.ToTable();
            }
        }

        // https://docs.microsoft.com/en-us/office/client-developer/access/desktop-database-developers/dbf-files
        public static List<KeyValuePair<string, dBASE_Field>> GetTableSchema(OleDbConnection connection, string tableName)
        {
            var result = new List<KeyValuePair<string, dBASE_Field>>();

            using (DataTable schemaTable = Get_AccessSchemaDataTable(connection, tableName))
            {
                foreach (DataRow schemaTableRow in schemaTable.Rows)
                {
                    // Reads schema columns by position: index 3 is the column name, 11 is the type
                    // code mapped to a .NET type, 13 is the string length, and 15 and 16 are
                    // precision and scale.
                    string columnName = schemaTableRow[3].ToString();
                    var dBaseDataType = ManipulationLibrary.Map_dBASE_DataType((int)schemaTableRow[11]);

                    // Length, precision and scale stay 0 unless the mapped type is string or
                    // decimal and the schema values are present. A DBNull length leaves 0, and
                    // decimal needs both values non-null or both stay 0.
                    long maxStringLength = 0;
                    long decimalPrecision = 0;
                    long decimalScale = 0;

                    object colSize = schemaTableRow[13];
                    object col25 = schemaTableRow[15];
                    object col26 = schemaTableRow[16];
                    if (dBaseDataType == typeof(string))
                    {
                        if (!(colSize is System.DBNull))
                            maxStringLength = (long)colSize;
                    }
                    else if (dBaseDataType == typeof(decimal))
                    {
                        if (!(col25 is System.DBNull) && !(col26 is System.DBNull))
                        {
                            decimalPrecision = System.Convert.ToInt64(col25);
                            decimalScale = System.Convert.ToInt64(col26);
                        }
                    }

                    var fieldType = new dBASE_Field(dBaseDataType, maxStringLength, decimalPrecision, decimalScale);
                    var field = new KeyValuePair<string, dBASE_Field>(columnName, fieldType);
                    result.Add(field);
                }
            
            }
            return result;
        }

        /// <summary>
        /// Replaces any existing table: it looks the name up in the file's table list and drops a
        /// match before CREATE TABLE runs, so rows already in that table are lost.
        /// </summary>
        public static void CreateAccessTable(string accessFile, string tableName, List<KeyValuePair<string, dBASE_Field>> tableFields)
        {
            using (var accessConnection = new OleDbConnection(DatabaseHelper.GetConnectionString(accessFile, false)))
            {
                accessConnection.Open();

                using (DataTable availableTables = DatabaseHelper.GetTables(accessConnection))
                {
                    DataView dv = new DataView(availableTables);
                    // Single quotes are doubled so that a name containing an apostrophe still
                    // forms a valid filter expression.
                    dv.RowFilter = $"[TABLE_NAME] = '{tableName?.Replace("'", "''")}'";
                    using (DataView thisTable = dv)
                    {
                        if (thisTable.Count > 0)
                        {
                            using (var cmd = new OleDbCommand($"DROP TABLE [{EscapeIdentifier(tableName)}]", accessConnection))
                            {
                                cmd.ExecuteNonQuery();
                            }
                        }
                    }
                }

                // Columns appear in list order; an empty tableFields yields empty parentheses in
                // CREATE TABLE.
                var columnsSql = GenerateAccessColumnSql(tableFields);

                using (var cmd = new OleDbCommand($"CREATE TABLE [{EscapeIdentifier(tableName)}] ({columnsSql})", accessConnection))
                    cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// One command object is reused with a new ALTER TABLE text per field. Statements run one
        /// at a time with no transaction, so if one fails, the columns added before it remain.
        /// </summary>
        public static void AddFieldsToTable(string accessFile, string tableName, List<DataField> newFields)
        {
            using (var accessConnection = new OleDbConnection(DatabaseHelper.GetConnectionString(accessFile, false)))
            {
                using (OleDbCommand cmd = new OleDbCommand())
                {
                    cmd.Connection = accessConnection;
                    accessConnection.Open();
                    foreach (var newField in newFields)
                    {
                        // New columns are always nullable, so existing rows can take them without
                        // a value.
                        cmd.CommandText = $"ALTER TABLE [{EscapeIdentifier(tableName)}] ADD COLUMN [{EscapeIdentifier(newField.dbName)}] {GetAccessFieldType(newField)} NULL";
                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Drops each named column in list order, using the same one-statement-per-field pattern as
        /// AddFieldsToTable.
        /// </summary>
        public static void RemoveFieldsFromTable(string accessFile, string tableName, List<string> fieldsToRemove)
        {
            using (var accessConnection = new OleDbConnection(DatabaseHelper.GetConnectionString(accessFile, false)))
            {
                using (OleDbCommand cmd = new OleDbCommand())
                {
                    cmd.Connection = accessConnection;
                    accessConnection.Open();
                    foreach (var dbName in fieldsToRemove)
                    {
                        cmd.CommandText = $"ALTER TABLE [{EscapeIdentifier(tableName)}] DROP COLUMN [{EscapeIdentifier(dbName)}]";
                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// ALTER COLUMN sets each field's full type from GetAccessFieldType, so the type as well as
        /// the length follows the DataField. An unsupported dbType throws while its statement is
        /// built, after the earlier fields have already been altered.
        /// </summary>
        public static void ModifyTextFieldLengths(string accessFile, string tableName, List<DataField> fieldsToModify)
        {
            using (var accessConnection = new OleDbConnection(DatabaseHelper.GetConnectionString(accessFile, false)))
            {
                using (OleDbCommand cmd = new OleDbCommand())
                {
                    cmd.Connection = accessConnection;
                    accessConnection.Open();
                    foreach (var newField in fieldsToModify)
                    {
                        cmd.CommandText = $"ALTER TABLE [{EscapeIdentifier(tableName)}] ALTER COLUMN [{EscapeIdentifier(newField.dbName)}] {GetAccessFieldType(newField)}";
                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }
        #endregion

        #region Support Methods

        /// <summary>
        /// Doubles each closing bracket so that a name like a]b becomes a]]b inside the brackets
        /// and stays one identifier; null stays null.
        /// </summary>
        private static string EscapeIdentifier(string name)
        {
            return name?.Replace("]", "]]");
        }

        private static string GenerateAccessColumnSql(List<KeyValuePair<string, dBASE_Field>> additionalFields)
        {
            return string.Join(", ", additionalFields.Select(GenerateSingleFieldSql));
        }

        private static string GenerateSingleFieldSql(KeyValuePair<string, dBASE_Field> kvp)
        {
            // Both sides default to empty, so a null key matches a null RowIndexColumnName. The
            // matching column becomes the table's auto-number primary key instead of a typed
            // column.
            if ((kvp.Key??"") == (DatabaseHelper.RowIndexColumnName??""))
            {
                return $"[{EscapeIdentifier(kvp.Key)}] AUTOINCREMENT PRIMARY KEY";
            }

            string fieldSql;
            var t = kvp.Value.FieldType;
            // Maps the .NET type to a column type; for example, key Amount with decimal precision
            // 10 and scale 2 gives [Amount] decimal(10,2) NULL. A type not listed here leaves the
            // type part empty.
            if (t == typeof(decimal))
            {
                fieldSql = $"decimal({kvp.Value.DecimalPrecision},{kvp.Value.DecimalScale})";
            }
            else  if (t == typeof(string))
            {
                fieldSql = $"varchar({kvp.Value.MaxStringLength})";
            }
            else if (t == typeof(int))
            {
                fieldSql = "integer";
            }
            else if (t == typeof(bool))
            {
                fieldSql = "logical";
            }
            else if (t == typeof(System.DateTime))
            {
                fieldSql = "date";
            }
            else if (t == typeof(System.Single))
            {
                fieldSql = "real";
            }
            else if (t == typeof(System.Double))
            {
                fieldSql = "float";
            }
            else if (t == typeof(System.Int64))
            {
                fieldSql = "bigint";
            }
            else
            {
                fieldSql = string.Empty;
            }
            return $"[{EscapeIdentifier(kvp.Key)}] {fieldSql} NULL";
        }

		 // https://docs.microsoft.com/en-us/office/client-developer/access/desktop-database-reference/data-type-field?redirectedfrom=MSDN#database-field-related-functions
		 private static string GetAccessFieldType(DataField thisField)
		{
			// A null dbType is compared as empty, and each FieldTypes constant is also coalesced
			// to empty, so a null constant would match it. Any dbType that matches nothing throws
			// NotSupportedException.
			var dt = thisField.dbType ?? "";

			// Text and Antibiotic both map to VARCHAR sized by dbLength.
			if (dt == (FieldTypes.Text ?? "") || dt == (FieldTypes.Antibiotic ?? "")) 
			{
				return $"VARCHAR({thisField.dbLength})";
			}
			else if (dt == (FieldTypes.Boolean_ ?? ""))
			{
				return $"BOOLEAN";
			}
			else if (dt == (FieldTypes.Byte_ ?? ""))
			{
				return $"UNSIGNED BYTE";
			}
			else if (dt == (FieldTypes.Currency ?? ""))
			{
				return $"CURRENCY";
			}
			else if (dt == (FieldTypes.Date_ ?? ""))
			{
				return $"DATETIME";
			}
			else if (dt == (FieldTypes.Double_ ?? ""))
			{
				return $"DOUBLE";
			}
			else if (dt == (FieldTypes.Integer_ ?? "") || dt == (FieldTypes.Long_ ?? ""))
			{
				return $"LONG";
			}
			else if (dt == (FieldTypes.Memo ?? ""))
			{
				return $"LONGTEXT";
			}
			else if (dt == (FieldTypes.Numeric ?? "") || dt == (FieldTypes.Single_ ?? ""))
			{
				return $"SINGLE";
			}
			else if (dt == (FieldTypes.OLE ?? ""))
			{
				return $"LONGBINARY";
			}
			else
				throw new System.NotSupportedException(thisField.dbType);
		}

		#endregion

	}
}
