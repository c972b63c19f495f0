/*
 * Moves two export layouts, Model A and Model B, between comma-delimited text files and SQLite
 * tables. The Transfer methods read a file whose first row is a header, confirm that every
 * expected header is present, bind each later row by header name to the insert command returned by
 * the model's table setup method, and commit all rows in a single transaction. The Generate
 * methods write a header line and then every row of the model's table, joined with the same
 * delimiter. The Transfer methods prefix Globals.TemporaryFilesPath to the database name, while
 * the Generate methods open the path exactly as passed.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic.FileIO;
using CALNEVIO.TelviRen.Model_A;
using CALNEVIO.TelviRen.Model_B;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO.TelviRen.Library
{
    public class Suppression
    {
        public static void TransferModelA_DataFileToDatabaseTable(string prilaliaDatabase, string prilaliaFileName, bool feedbackReport)
        {
            #region INPUTS
            // The same flag also goes to SetupModelATempTable, which builds the command whose two
            // trailing parameters are set to null below when it is true.
            bool Feedback_Report = feedbackReport;
            #endregion

            using (SQLiteConnection outConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + prilaliaDatabase)))
            {
                outConnection.Open();

                // The command is created before the transaction starts, but SQLite keeps one
                // transaction per connection, so its inserts still run inside that transaction.
                using (SQLiteCommand cmd = Model_A_Record.SetupModelATempTable(outConnection, feedbackReport))
                {
                    using (SQLiteTransaction trans = outConnection.BeginTransaction())
                    {
                        #region Load the PRILALIA data into database
                        // Quoted fields may hold the delimiter: the line "a,b",c yields the two
                        // fields a,b and c.
                        using (TextFieldParser parser = new TextFieldParser(prilaliaFileName))
                        {
                            parser.TextFieldType = FieldType.Delimited;
                            parser.HasFieldsEnclosedInQuotes = true;
                            parser.SetDelimiters(Constants.Delimiter.ToString());
                            List<string> headers = null;
                            Dictionary<string, int> headerIndex = new Dictionary<string, int>();
                            List<string> fields = null;

                            while (!parser.EndOfData)
                            {
                                fields = parser.ReadFields().ToList();

                                // The first row read becomes the header list; every later row is
                                // data.
                                if (headers is null)
                                {
                                    #region CHECK HEADERS
                                    headers = fields.ToList();
                                    // Every expected header must appear somewhere in the file,
                                    // compared exactly and case-sensitively with null read as
                                    // empty, so column order does not matter and extra columns
                                    // pass this check. A missing header throws before any insert,
                                    // and the uncommitted transaction is rolled back when it is
                                    // disposed.
                                    if (!Model_A_Record.GetHeaderValues().All(h => headers.Exists(fileHeader => (h ?? "") == (fileHeader ?? ""))))
                                        throw new ArgumentException(TorroTec_Resources.Resources.TheSelectedDataFileDoesNotHaveTheExpectedStructure);
                                    #endregion

                                    #region Map header names to columns
                                    for (int i = 0; i <= headers.Count - 1; i++)
                                    {
                                        // Dictionary.Add throws ArgumentException on a repeated
                                        // header name, so a file with two identical headers fails
                                        // here.
                                        headerIndex.Add(headers[i], i);
                                    }
                                    #endregion
                                }
                                else
                                {
                                    #region Load values from PRILALIA Data File
                                    // Values are bound by header name, so the file's column order
                                    // is free, and every header's parameter is overwritten on each
                                    // row, so no value from the previous row carries over for
                                    // those parameters.
                                    foreach (string h in headers)
                                    {
                                        int i = headerIndex[h];
                                        // Empty fields are stored as NULL, not as empty strings. A
                                        // row with fewer fields than headers throws
                                        // ArgumentOutOfRangeException from the list indexer.
                                        if (string.IsNullOrEmpty(fields[i]))
                                        {
                                            cmd.Parameters[h.ToParameterName()].Value = DBNull.Value;
                                        }
                                        else
                                        {
                                            cmd.Parameters[h.ToParameterName()].Value = fields[i];
                                        }
                                    }
                                    #endregion

                                    #region Value for feedback report
                                    // The indexes headers.Count and headers.Count + 1 are
                                    // positional: with 30 headers they address parameters 30 and
                                    // 31, the two after the header-named ones, and both are set to
                                    // null on every row.
                                    if (Feedback_Report)
                                    {
                                        // Columns lab_name and status are next to the last and last columns
                                        cmd.Parameters[headers.Count].Value = DBNull.Value;
                                        cmd.Parameters[headers.Count + 1].Value = DBNull.Value;
                                    }
                                    #endregion

                                    // One insert per data row, all inside the open transaction.
                                    cmd.ExecuteNonQuery();
                                }
                            }
                        }
                        #endregion

                        // Reached only after every row is inserted, so an exception anywhere above
                        // leaves nothing committed.
                        trans.Commit();
                    }
                }
            }
        }

        public static void GenerateModelA_FileFromTable(string prilaliaDatabase, string outputFileName)
        {
            #region INPUTS
            var Outfile = outputFileName;
            #endregion

            // The database path is used as passed, without the temporary-files prefix applied when
            // loading.
            using (SQLiteConnection outConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(prilaliaDatabase)))
            {
                outConnection.Open();
                // The StreamWriter(string) constructor overwrites an existing file rather than
                // appending to it.
                using (StreamWriter outputFile = new StreamWriter(Outfile))
                {

                    // Write out header row first
                    outputFile.WriteLine(Model_A_Record.GetHeaderLine());

                    // SELECT * returns columns in table order, while the header line comes
                    // separately from Model_A_Record, so both must list columns in the same order
                    // for the values to line up under their headers.
                    using (SQLiteCommand cmd = new SQLiteCommand($@"SELECT * FROM [{Constants.ModelA_TempTableName}]", outConnection))
                    {
                        using (SQLiteDataReader rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                string[] values = new string[rdr.FieldCount];
                                for (int i = 0; i <= rdr.FieldCount - 1; i++)
                                {
                                    // Every cell, including a NULL stored from an empty field,
                                    // goes through NullSafeString before the row is joined with
                                    // the delimiter.
                                    values[i] = rdr[i].NullSafeString();
                                }
                                string lineValues = values.ToLine(Constants.Delimiter.ToString(), true);
                                outputFile.WriteLine(lineValues);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same steps as the Model A transfer, but the table setup takes no feedback flag and no
        /// extra parameters are filled after the header ones.
        /// </summary>
        public static void TransferModelB_DataFileToDatabaseTable(string prilaliaDatabase, string prilaliaFileName)
        {
            using (SQLiteConnection outConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + prilaliaDatabase)))
            {
                outConnection.Open();

                using (SQLiteCommand cmd = Model_B_Export.SetupModelBTempTable(outConnection))
                {
                    using (SQLiteTransaction trans = outConnection.BeginTransaction())
                    {
                        #region Load the PRILALIA data into database
                        using (TextFieldParser parser = new TextFieldParser(prilaliaFileName))
                        {
                            parser.TextFieldType = FieldType.Delimited;
                            parser.HasFieldsEnclosedInQuotes = true;
                            parser.SetDelimiters(Constants.Delimiter.ToString());
                            List<string> headers = null;
                            Dictionary<string, int> headerIndex = new Dictionary<string, int>();
                            List<string> fields = null;

                            while (!parser.EndOfData)
                            {
                                fields = parser.ReadFields().ToList();

                                if (headers is null)
                                {
                                    #region CHECK HEADERS
                                    headers = fields.ToList();
                                    // Same header rule as for Model A, checked against
                                    // Model_B_Export.GetHeaderValues.
                                    if (!Model_B_Export.GetHeaderValues().All(h => headers.Exists(fileHeader => (h ?? "") == (fileHeader ?? ""))))
                                        throw new ArgumentException(TorroTec_Resources.Resources.TheSelectedDataFileDoesNotHaveTheExpectedStructure);
                                    #endregion

                                    #region Map header names to columns
                                    for (int i = 0; i <= headers.Count - 1; i++)
                                    {
                                        headerIndex.Add(headers[i], i);
                                    }
                                    #endregion
                                }
                                else
                                {
                                    #region Load values from PRILALIA Data File
                                    foreach (string h in headers)
                                    {
                                        int i = headerIndex[h];
                                        // Empty fields become NULL here as well.
                                        if (string.IsNullOrEmpty(fields[i]))
                                        {
                                            cmd.Parameters[h.ToParameterName()].Value = DBNull.Value;
                                        }
                                        else
                                        {
                                            cmd.Parameters[h.ToParameterName()].Value = fields[i];
                                        }
                                    }
                                    #endregion

                                    cmd.ExecuteNonQuery();
                                }
                            }
                        }
                        #endregion

                        // Commits only once the whole file is loaded.
                        trans.Commit();
                    }
                }
            }
        }

        public static void GenerateModelB_FileFromTable(string prilaliaDatabase, string outputFileName)
        {
            using (SQLiteConnection outConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(prilaliaDatabase)))
            {
                outConnection.Open();
                // This also overwrites any existing output file.
                using (StreamWriter outputFile = new StreamWriter(outputFileName))
                {

                    // Write out header row first
                    outputFile.WriteLine(Model_B_Export.GetHeaderValues().ToLine(Constants.Delimiter.ToString(), true));

                    // Columns come back in table order and are written without being matched to
                    // the header names.
                    using (SQLiteCommand cmd = new SQLiteCommand($@"SELECT * FROM [{Constants.ModelB_TempTableName}]", outConnection))
                    {
                        using (SQLiteDataReader rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                string[] values = new string[rdr.FieldCount];
                                for (int i = 0; i <= rdr.FieldCount - 1; i++)
                                {
                                    values[i] = rdr[i].NullSafeString();
                                }
                                string lineValues = values.ToLine(Constants.Delimiter.ToString(), true);
                                outputFile.WriteLine(lineValues);
                            }
                        }
                    }
                }
            }
        }
    }
}
