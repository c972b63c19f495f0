/*
 * Writes an analysis table to a text file for the text-like export formats (TEXT, TEXT-CALNEVIO,
 * TEXT-PIPE, VECNA) and the SaTScan cases file.
 */
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    static partial class modDatabaseTools
    {
        /// <summary>
        /// SaTScan: the reader holds the grouped count query of SaveRecordsetToFile (any ORGANISM and
        /// location columns, then the isolate count, then the time variable); each row becomes the tab-
        /// separated line "location, count, date" that the SaTScan routines read back, with the location
        /// parts joined by ':' and formatted by FormatSaTScanLocation and the date written as yyyy/M/d.
        /// Other formats: a header line of field names, then one line per row with the fields of
        /// TheDatabaseFields (1-based), separated by '|' for TEXT-PIPE and by a tab otherwise.
        /// TheDatabaseFieldsOtherInfo, TheColumnHasData and EnforceCodeLists are not needed here: the
        /// text formats take every field, and the values are written as the analysis stored them (dates as yyyy-MM-dd).
        /// </summary>
        public static void SaveRecordsetToTextFile(string TheOutputFilePath, string TheOutputFileName, DataField[] TheDatabaseFields,
            DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo, bool[] TheColumnHasData, string TheSaTScanLocationVariable1,
            string TheSaTScanLocationVariable2, string TheSaTScanLocationVariable3, string TheSaTScanTimeVariable, string DatabaseFormat,
            SQLiteDataReader outputReader, bool EnforceCodeLists)
        {
            using (var writer = new StreamWriter(TheOutputFilePath + TheOutputFileName, false))
            {
                if (DatabaseFormat == DataFileFormats.SaTScan)
                {
                    int countColumn = outputReader.GetOrdinal(IsoCountField);
                    var locationVariables = Enumerable.Range(0, countColumn).Select(outputReader.GetName).ToList();
                    while (outputReader.Read())
                    {
                        string location = string.Join(":", Enumerable.Range(0, countColumn).Select(i => DatabaseHelper.NullSafeString(outputReader[i])));
                        string date = DatabaseHelper.NullSafeSQLiteDate(outputReader[TheSaTScanTimeVariable]).ToInvarientString("yyyy/M/d");
                        writer.WriteLine(string.Join("\t", modSatScanRoutines.FormatSaTScanLocation(location, locationVariables), DatabaseHelper.NullSafeString(outputReader[countColumn]), date));
                    }
                    return;
                }

                string delimiter = DatabaseFormat == DataFileFormats.Text_Pipe ? "|" : "\t";
                var fieldNames = new List<string>();
                for (int i = 1; i <= Information.UBound(TheDatabaseFields, 1); i++)
                    fieldNames.Add(TheDatabaseFields[i].dbName);
                writer.WriteLine(string.Join(delimiter, fieldNames));
                while (outputReader.Read())
                    writer.WriteLine(string.Join(delimiter, fieldNames.Select(name => outputReader[name] is System.DateTime date ? date.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture) : System.Convert.ToString(outputReader[name], System.Globalization.CultureInfo.InvariantCulture))));
            }
        }
    }
}
