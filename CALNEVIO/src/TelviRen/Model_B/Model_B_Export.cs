/*
 * Summarises the Model A working table into per-drug susceptibility counts and writes them to a
 * delimited text file, and separately prepares an empty Model B table with a ready insert command.
 * CreateTempTableAndExportFile builds one grouped SELECT per code in Constants.DrugCodeList, joins
 * them with UNION ALL, sorts the result and saves it as a view. It then streams that view to disk,
 * header row first. SetupModelBTempTable uses GetHeaderValues to recreate a table of TEXT columns
 * and returns a parameterised INSERT for the caller to fill. Both methods use
 * Constants.ModelB_TempTableName, once for a view and once for a table, so only one of them can
 * hold that name at a time.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using TorroTec;

namespace CALNEVIO.TelviRen.Model_B
{
    public class Model_B_Export
    {
        /// <summary>
        /// The template groups Model A rows by 16 key columns and tallies each result code of one
        /// drug column. The NOTES columns, CONCG and BREAKPOINT are always NULL. N_SAMPLES adds two
        /// numbers: the distinct concatenated ID keys of rows whose five ID fields are all filled,
        /// plus one if any row in the group has a blank ID field. The second COUNT DISTINCT only
        /// joins columns that are also grouping keys, so it can only be 0 or 1. Example: three
        /// fully identified rows with two distinct keys plus two rows missing ID_LAB gives 2 + 1 =
        /// 3.
        /// </summary>
        public static void CreateTempTableAndExportFile(SQLiteConnection connection, string outputFilePath, string outputFileName)
        {
            // --------------------
            // create view
            // --------------------
            string drugSqlTemplate = string.Format("SELECT *\r\n\t\t\t\t\tFROM (\r\n\t\t\t\t\t\tSELECT [YCOORD],\r\n\t\t\t\t\t\t\t[XCOORD],\r\n\t\t\t\t\t\t\t[ORIGIN],\r\n\t\t\t\t\t\t\tNULL AS [ORIGIN_NOTES],\r\n\t\t\t\t\t\t\t[SPECIES],\r\n\t\t\t\t\t\t\tNULL AS [SPECIES_NOTES],\r\n\t\t\t\t\t\t\t[SPECIES_SCALE],\r\n\t\t\t\t\t\t\tNULL AS [SPECIES_SCALE_NOTES],\r\n\t\t\t\t\t\t\t[SPECIES_PROD],\r\n\t\t\t\t\t\t\tNULL AS [SPECIES_PROD_NOTES],\r\n\t\t\t\t\t\t\t[MARKET_CAT],\r\n\t\t\t\t\t\t\tNULL AS [MARKET_CAT_NOTES],\r\n\t\t\t\t\t\t\t[REASON],\r\n\t\t\t\t\t\t\tNULL AS [REASON_NOTES],\r\n\t\t\t\t\t\t\t[SPECIMEN],\r\n\t\t\t\t\t\t\tNULL AS [SPECIMEN_NOTES],\r\n\t\t\t\t\t\t\t[MICROORG],\r\n\t\t\t\t\t\t\t[MICROORG_SEROTYPE],\r\n\t\t\t\t\t\t\t[RES_PHENOTYPE],\r\n\t\t\t\t\t\t\t'_DrugCode_' AS [ANTIBIOTIC],\r\n\t\t\t\t\t\t\tNULL AS [CONCG],\r\n\t\t\t\t\t\t\t[GUIDELINE],\r\n\t\t\t\t\t\t\t[GUIDELINE_VERSION],\r\n\t\t\t\t\t\t\tNULL AS [GUIDELINE_NOTES],\r\n\t\t\t\t\t\t\tNULL AS [BREAKPOINT],\r\n\t\t\t\t\t\t\t[MET_AST],\r\n\t\t\t\t\t\t\t[INT_CRITERIA],\r\n\t\t\t\t\t\t\tSUM(CASE WHEN [INT__DrugCode_] = 'S' THEN 1 ELSE 0 END) AS [S],\r\n\t\t\t\t\t\t\tSUM(CASE WHEN [INT__DrugCode_] = 'I' THEN 1 ELSE 0 END) AS [I],\r\n\t\t\t\t\t\t\tSUM(CASE WHEN [INT__DrugCode_] = 'R' THEN 1 ELSE 0 END) AS [R],\r\n\t\t\t\t\t\t\tSUM(CASE WHEN [INT__DrugCode_] = 'WT' THEN 1 ELSE 0 END) AS [WILD],\r\n\t\t\t\t\t\t\tSUM(CASE WHEN [INT__DrugCode_] = 'NWT' THEN 1 ELSE 0 END) AS [NON_WILD],\r\n\t\t\t\t\t\t\tSUM(CASE WHEN coalesce([INT__DrugCode_], '') = '' THEN 1 ELSE 0 END) AS [UNK_NO_AST],\r\n\t\t\t\t\t\t\tSUM(CASE WHEN [INT__DrugCode_] = 'NI' THEN 1 ELSE 0 END) AS [UNK_NO_BP],\r\n\t\t\t\t\t\t\tCOUNT(DISTINCT [ID_SAMPLE] || [ID_LAB] || [ID_ANIMAL] || [SPECIMEN_DATE] || [SPECIMEN]) \r\n\t\t\t\t\t\t\t\tFILTER(WHERE coalesce([ID_SAMPLE], '') <> '' AND coalesce([ID_LAB], '') <> '' AND coalesce([ID_ANIMAL], '') <> '' AND coalesce([SPECIMEN_DATE], '') <> '' AND coalesce([SPECIMEN], '') <> '')\r\n\t\t\t\t\t\t\t\t+ COUNT(DISTINCT coalesce([YCOORD], '') || coalesce([XCOORD], '') || coalesce([ORIGIN], '') || coalesce([SPECIES], '') || coalesce([SPECIES_SCALE], '') || coalesce([SPECIES_PROD], '') || coalesce([MARKET_CAT], '') || coalesce([REASON], '') || coalesce([SPECIMEN], '') || coalesce([MICROORG], '') || coalesce([MICROORG_SEROTYPE], '') || coalesce([RES_PHENOTYPE], ''))\r\n\t\t\t\t\t\t\t\t\tFILTER(WHERE coalesce([ID_SAMPLE], '') = '' OR coalesce([ID_LAB], '') = '' OR coalesce([ID_ANIMAL], '') = '' OR coalesce([SPECIMEN_DATE], '') = '' OR coalesce([SPECIMEN], '') = '')\r\n\t\t\t\t\t\t\t\t\t\tAS [N_SAMPLES],\r\n\t\t\t\t\t\t\tCOUNT(DISTINCT [ID_SAMPLE] || [ID_LAB] || [ID_ANIMAL] || [SPECIMEN_DATE] || [SPECIMEN]) \r\n\t\t\t\t\t\t\t\tFILTER(WHERE coalesce([MICROORG], '') <> 'ND' AND coalesce([ID_SAMPLE], '') <> '' AND coalesce([ID_LAB], '') <> '' AND coalesce([ID_ANIMAL], '') <> '' AND coalesce([SPECIMEN_DATE], '') <> '' AND coalesce([SPECIMEN], '') <> '')\r\n\t\t\t\t\t\t\t+ COUNT(DISTINCT coalesce([YCOORD], '') || coalesce([XCOORD], '') || coalesce([ORIGIN], '') || coalesce([SPECIES], '') || coalesce([SPECIES_SCALE], '') || coalesce([SPECIES_PROD], '') || coalesce([MARKET_CAT], '') || coalesce([REASON], '') || coalesce([SPECIMEN], '') || coalesce([MICROORG], '') || coalesce([MICROORG_SEROTYPE], '') || coalesce([RES_PHENOTYPE], ''))\r\n\t\t\t\t\t\t\t\tFILTER(WHERE coalesce([MICROORG], '') <> 'ND' AND (coalesce([ID_SAMPLE], '') = '' OR coalesce([ID_LAB], '') = '' OR coalesce([ID_ANIMAL], '') = '' OR coalesce([SPECIMEN_DATE], '') = '' OR coalesce([SPECIMEN], '') = ''))\r\n\t\t\t\t\t\t\t\t\tAS [N_POSITIVE],\r\n\t\t\t\t\t\t\tSUM(CASE WHEN coalesce([INT__DrugCode_], '') <> '' THEN 1 ELSE 0 END) AS [N_AST]\r\n\t\t\t\t\t\tFROM [{0}]\r\n\t\t\t\t\t\tGROUP BY [YCOORD],\r\n\t\t\t\t\t\t\t[XCOORD],\r\n\t\t\t\t\t\t\t[ORIGIN],\r\n\t\t\t\t\t\t\t[SPECIES],\r\n\t\t\t\t\t\t\t[SPECIES_SCALE],\r\n\t\t\t\t\t\t\t[SPECIES_PROD],\r\n\t\t\t\t\t\t\t[MARKET_CAT],\r\n\t\t\t\t\t\t\t[REASON],\r\n\t\t\t\t\t\t\t[SPECIMEN],\r\n\t\t\t\t\t\t\t[MICROORG],\r\n\t\t\t\t\t\t\t[MICROORG_SEROTYPE],\r\n\t\t\t\t\t\t\t[RES_PHENOTYPE],\r\n\t\t\t\t\t\t\t[GUIDELINE],\r\n\t\t\t\t\t\t\t[GUIDELINE_VERSION],\r\n\t\t\t\t\t\t\t[MET_AST],\r\n\t\t\t\t\t\t\t[INT_CRITERIA])\r\n\t\t\t\t\tWHERE [N_AST] > 0",
                Constants.ModelA_TempTableName);

            // Each code d becomes one SELECT. "[INT__DrugCode_]" turns into "[INT_d]" and the
            // ANTIBIOTIC literal becomes 'd', so the Model A table needs an INT_ column for every
            // listed code. N_POSITIVE repeats the N_SAMPLES logic but skips MICROORG 'ND', which
            // is constant within a group and so zeroes the whole group. The outer WHERE drops
            // groups where this drug has no non-blank result. An empty list leaves no SELECT, and
            // the statement would fail.
            string unionSql = string.Join(" UNION ALL ", Constants.DrugCodeList.Select((d) => drugSqlTemplate.Replace("_DrugCode_", d)));

            // This ORDER BY applies to the whole UNION ALL compound, so rows are sorted across all
            // drugs, with ANTIBIOTIC placed between RES_PHENOTYPE and GUIDELINE in the sort key.
            string orderedSql = string.Format(
                "{0}\r\n\t\t\t\t\tORDER BY [YCOORD],\r\n\t\t\t\t\t\t[XCOORD],\r\n\t\t\t\t\t\t[ORIGIN],\r\n\t\t\t\t\t\t[SPECIES],\r\n\t\t\t\t\t\t[SPECIES_SCALE],\r\n\t\t\t\t\t\t[SPECIES_PROD],\r\n\t\t\t\t\t\t[MARKET_CAT],\r\n\t\t\t\t\t\t[REASON],\r\n\t\t\t\t\t\t[SPECIMEN],\r\n\t\t\t\t\t\t[MICROORG],\r\n\t\t\t\t\t\t[MICROORG_SEROTYPE],\r\n\t\t\t\t\t\t[RES_PHENOTYPE],\r\n\t\t\t\t\t\t[ANTIBIOTIC],\r\n\t\t\t\t\t\t[GUIDELINE],\r\n\t\t\t\t\t\t[GUIDELINE_VERSION],\r\n\t\t\t\t\t\t[MET_AST],\r\n\t\t\t\t\t\t[INT_CRITERIA]",
                unionSql);

            // SQLite raises an error if a table or view with this name already exists. The view
            // stays in the database after this method returns.
            string finalSql = string.Format("CREATE VIEW [{0}] AS {1}", Constants.ModelB_TempTableName, orderedSql);

            // ----------
            using (SQLiteCommand command = new SQLiteCommand(finalSql, connection))
            {
                // The view must exist before the export query below reads from it.
                command.ExecuteNonQuery();
            }
            // ----------
            // export temporary table
            // ----------
            string viewExportSql = string.Format("SELECT * FROM [{0}]", Constants.ModelB_TempTableName);

            // The path and file name are joined by plain concatenation, so outputFilePath needs
            // its own trailing separator. An existing file is overwritten.
            using (System.IO.StreamWriter writer = new System.IO.StreamWriter(outputFilePath + outputFileName))
            using (SQLiteCommand cmd = new SQLiteCommand(viewExportSql, connection)
            {
                CommandTimeout = 0
            })
            using (SQLiteDataReader reader = cmd.ExecuteReader())
            {
                // Header names come from the reader, so they are the SQL aliases of the view
                // rather than the Export_Name values from GetHeaderValues.
                List<string> fieldNames = new List<string>();
                for (int i = 0, loopTo = reader.FieldCount - 1; i <= loopTo; i++)
                {
                    fieldNames.Add(reader.GetName(i));
                }

                writer.WriteLine(fieldNames.ToLine(Constants.Delimiter.ToString(), true, "\"\""));

                // One buffer is reused for every row. It is cleared after each line is written, or
                // values would pile up across rows.
                List<string> results = new List<string>();

                while (reader.Read())
                {
                    for (int i = 0, loopTo1 = reader.FieldCount - 1; i <= loopTo1; i++)
                    {
                        // NULL columns, including the always-NULL notes, CONCG and BREAKPOINT
                        // fields, are written as empty fields.
                        if (reader[i] == DBNull.Value)
                        {
                            results.Add(string.Empty);
                        }
                        else if (reader.GetFieldType(i) == typeof(string))
                        {
                            results.Add(DatabaseHelper.NullSafeString(reader[i]));
                        }
                        else
                        {
                            // Values that are neither NULL nor string, such as the S/I/R tallies
                            // and counts, go through NullSafeLong with a fallback of 0 before
                            // formatting.
                            results.Add(DatabaseHelper.NullSafeLong(reader[i], 0L).ToInvariant());
                        }
                    }

                    // Data rows use the same delimiter and ToLine arguments as the header, so
                    // their columns line up.
                    writer.WriteLine(results.ToLine(Constants.Delimiter.ToString(), true, "\"\""));
                    results.Clear();
                }
            }
        }

        /// <summary>
        /// Returns an unexecuted INSERT bound to the connection. The caller owns it: it sets each
        /// parameter's Value before every ExecuteNonQuery and disposes it when done.
        /// </summary>
        public static SQLiteCommand SetupModelBTempTable(SQLiteConnection connection)
        {
            // ----------
            // drop then recreate temp tables
            // ----------

            using (SQLiteCommand command = new SQLiteCommand(string.Format("DROP TABLE IF EXISTS [{0}]", Constants.ModelB_TempTableName), connection))
            {
                // If the name currently belongs to a view, such as the one
                // CreateTempTableAndExportFile creates, SQLite raises an error here instead of
                // dropping it.
                command.ExecuteNonQuery();
            }

            string[] headers = GetHeaderValues();

            // Every column is declared TEXT, including the count columns.
            using (SQLiteCommand command = new SQLiteCommand(string.Format("CREATE TABLE [{0}] ({1})", Constants.ModelB_TempTableName, string.Join(", ", headers.Select((h) => string.Format("[{0}] TEXT", h)))), connection))
            {
                command.ExecuteNonQuery();
            }

            // ----------
            // insert command
            // ----------
            SQLiteCommand insertCommand = new SQLiteCommand(string.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", Constants.ModelB_TempTableName, string.Join(", ", headers.Select((h) => string.Format("[{0}]", h))), string.Join(", ", headers.Select((h) => h.ToParameterName()))), connection);

            // Each parameter name matches the placeholder produced by ToParameterName in the
            // VALUES list, in the same header order, so callers can set values by name.
            foreach (string header in headers)
                insertCommand.Parameters.Add(new SQLiteParameter(header.ToParameterName(), DbType.String));

            return insertCommand;
        }

        /// <summary>
        /// Lists 37 export names in the same order as the columns of the view built in
        /// CreateTempTableAndExportFile, from the coordinates through N_AST.
        /// </summary>
        public static string[] GetHeaderValues()
        {
            return new string[]
            {
        DataFields.YCOORD.Export_Name,
        DataFields.XCOORD.Export_Name,
        DataFields.ORIGIN.Export_Name,
        DataFields.ORIGIN_NOTES.Export_Name,
        DataFields.SPECIES.Export_Name,
        DataFields.SPECIES_NOTES.Export_Name,
        DataFields.SPECIES_SCALE.Export_Name,
        DataFields.SPECIES_SCALE_NOTES.Export_Name,
        DataFields.SPECIES_PROD.Export_Name,
        DataFields.SPECIES_PROD_NOTES.Export_Name,
        DataFields.MARKET_CAT.Export_Name,
        DataFields.MARKET_CAT_NOTES.Export_Name,
        DataFields.REASON.Export_Name,
        DataFields.REASON_NOTES.Export_Name,
        DataFields.SPECIMEN.Export_Name,
        DataFields.SPECIMEN_NOTES.Export_Name,
        DataFields.MICROORG.Export_Name,
        DataFields.MICROORG_SEROTYPE.Export_Name,
        DataFields.RES_PHENOTYPE.Export_Name,
        DataFields.SpecialFields.Model_B_Only.ANTIBIOTIC.Export_Name,
        DataFields.SpecialFields.Model_B_Only.CONCG.Export_Name,
        DataFields.SpecialFields.GUIDELINE.Export_Name,
        DataFields.SpecialFields.GUIDELINE_VERSION.Export_Name,
        DataFields.GUIDELINE_NOTES.Export_Name,
        DataFields.SpecialFields.Model_B_Only.BREAKPOINT.Export_Name,
        DataFields.SpecialFields.MET_AST.Export_Name,
        DataFields.SpecialFields.INT_CRITERIA.Export_Name,
        DataFields.SpecialFields.Model_B_Only.S.Export_Name,
        DataFields.SpecialFields.Model_B_Only.I.Export_Name,
        DataFields.SpecialFields.Model_B_Only.R.Export_Name,
        DataFields.SpecialFields.Model_B_Only.WILD.Export_Name,
        DataFields.SpecialFields.Model_B_Only.NON_WILD.Export_Name,
        DataFields.SpecialFields.Model_B_Only.UNK_NO_AST.Export_Name,
        DataFields.SpecialFields.Model_B_Only.UNK_NO_BP.Export_Name,
        DataFields.SpecialFields.Model_B_Only.N_SAMPLES.Export_Name,
        DataFields.SpecialFields.Model_B_Only.N_POSITIVE.Export_Name,
        DataFields.SpecialFields.Model_B_Only.N_AST.Export_Name,
            };
        }
    }
}
