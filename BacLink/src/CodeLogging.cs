using System;
using System.Data.SQLite;
using System.IO;
using TorroTec;

namespace BacLink
{
    /// <summary>Column names of the Unmatched_Codes table of BacLink's code log.</summary>
    internal static class BacLinkNewCodeColumnNames
    {
        internal const string RunID = "RUN_ID";
        internal const string LabCode = "LABORATORY";
        internal const string FieldNameEnglish = "FIELD_NAME";
        internal const string ColumnHeader = "COLUMN_HEADER";
        internal const string Code = "CODE";
        internal const string NumberOfIsolates = "ISOLATES";
        internal const string NumberOfIsolatesForRun = "ISOLATES_RUN";
        // Display columns of the new-code summary
        internal const string FieldNameTranslated = "FIELD_NAME_TRANSLATED";
        internal const string Codes = "CODES";
        internal const string NumberOfCodes = "NUMBER_OF_CODES";
    }

    /// <summary>
    /// BacLink's code log (BacLinkLog.sqlite in the program folder): the local codes a
    /// conversion did not understand, per laboratory, field and run, for the new-code summary.
    /// </summary>
    internal static class CodeLogging
    {
        internal delegate void ConversionProgressUpdateEventHandler(int percentCompleted);
        internal static event ConversionProgressUpdateEventHandler ConversionProgressUpdate;

        private static string LogFile => Globals.ApplicationPath + Globals.BacLinkLogSQLiteFileName;

        /// <summary>Creates the log database and its table when they do not exist yet.</summary>
        internal static void CreateBacLinkLogFile()
        {
            if (!File.Exists(LogFile))
                SQLiteConnection.CreateFile(LogFile);
            using (var conn = new SQLiteConnection($"Data Source={LogFile}"))
            using (var cmd = new SQLiteCommand(
                $"CREATE TABLE IF NOT EXISTS [Unmatched_Codes] ([{BacLinkNewCodeColumnNames.RunID}] TEXT, [{BacLinkNewCodeColumnNames.LabCode}] TEXT, " +
                $"[{BacLinkNewCodeColumnNames.FieldNameEnglish}] TEXT, [{BacLinkNewCodeColumnNames.ColumnHeader}] TEXT, [{BacLinkNewCodeColumnNames.Code}] TEXT, " +
                $"[{BacLinkNewCodeColumnNames.NumberOfIsolates}] INTEGER, [{BacLinkNewCodeColumnNames.NumberOfIsolatesForRun}] INTEGER)", conn))
            {
                conn.Open();
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Logs the unmatched codes of the conversion just run, one row per laboratory, field,
        /// column and code. unmatchedCodes[f] holds the codes of field f (slot 0 unused) and
        /// numberOfIsolates[f] how many isolates had each. A code logged before adds to its total
        /// and takes the run's ID and count.
        /// </summary>
        internal static void CreateBacLinkLog(string[][] unmatchedCodes, int[][] numberOfIsolates, string[][] patientNumbers, string[][] specimenNumbers)
        {
            CreateBacLinkLogFile();
            using (var conn = new SQLiteConnection($"Data Source={LogFile}"))
            {
                conn.Open();
                using (var transaction = conn.BeginTransaction())
                {
                    for (int f = 1; f < unmatchedCodes.Length; f++)
                    {
                        if (unmatchedCodes[f] == null)
                            continue;
                        string fieldName, columnHeader;
                        if (f < Globals.BacLinkFields.Length)
                        {
                            fieldName = Globals.BacLinkFields[f].ExportField.Description;
                            columnHeader = Globals.BacLinkFields[f].ImportField.LocalFieldName;
                        }
                        else
                        {
                            fieldName = f == Globals.BacLinkFields.Length ? "Antibiotic" : "Antibiotic result";
                            columnHeader = fieldName;
                        }
                        for (int c = 1; c < unmatchedCodes[f].Length; c++)
                        {
                            if (string.IsNullOrEmpty(unmatchedCodes[f][c]))
                                continue;
                            int isolates = numberOfIsolates[f] != null && c < numberOfIsolates[f].Length ? numberOfIsolates[f][c] : 1;
                            // One row per code: a code logged before adds to its total and takes
                            // this run's ID and count.
                            using (var update = new SQLiteCommand($"UPDATE [Unmatched_Codes] SET [{BacLinkNewCodeColumnNames.RunID}] = @run, [{BacLinkNewCodeColumnNames.NumberOfIsolates}] = [{BacLinkNewCodeColumnNames.NumberOfIsolates}] + @isolates, " +
                                $"[{BacLinkNewCodeColumnNames.NumberOfIsolatesForRun}] = @isolates WHERE [{BacLinkNewCodeColumnNames.LabCode}] = @lab AND [{BacLinkNewCodeColumnNames.FieldNameEnglish}] = @field AND [{BacLinkNewCodeColumnNames.ColumnHeader}] = @header AND [{BacLinkNewCodeColumnNames.Code}] = @code", conn, transaction))
                            using (var insert = new SQLiteCommand($"INSERT INTO [Unmatched_Codes] VALUES (@run, @lab, @field, @header, @code, @isolates, @isolates)", conn, transaction))
                            {
                                foreach (SQLiteCommand cmd in new[] { update, insert })
                                {
                                    cmd.Parameters.AddWithValue("@run", Globals.CurrentConversionID.ToString());
                                    cmd.Parameters.AddWithValue("@lab", Globals.BaclinkConfig.LaboratoryCode);
                                    cmd.Parameters.AddWithValue("@field", fieldName);
                                    cmd.Parameters.AddWithValue("@header", columnHeader);
                                    cmd.Parameters.AddWithValue("@code", unmatchedCodes[f][c]);
                                    cmd.Parameters.AddWithValue("@isolates", isolates);
                                }
                                if (update.ExecuteNonQuery() == 0)
                                    insert.ExecuteNonQuery();
                            }
                        }
                        ConversionProgressUpdate?.Invoke((int)(100L * f / unmatchedCodes.Length));
                    }
                    transaction.Commit();
                }
            }
        }
    }
}
