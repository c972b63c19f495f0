/*
 * Picks up to two resistance mechanism results per record from a fixed set of mechanism columns,
 * and records which mechanisms appeared so they can be written to a lookup file at the end. Read
 * ranks the populated mechanism columns of the current row, stores the top two column names in a
 * static, case-insensitive dictionary and returns them as a pair. GenerateOutputFile writes that
 * dictionary, and Reset clears it. The column name itself serves as both id and name.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using TorroTec;

namespace CALNEVIO.GARRARIX
{
    class ResistanceMechanism
    {
        #region "Fields"

        private const string FileNamePattern = "ResMech-{0}.dat";
        private static readonly Dictionary<string, string> s_mechanismLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        /// <summary>
        /// Read considers only the columns in this list, and the capacity of 10 matches its
        /// entries.
        /// </summary>
        private static readonly List<string> s_eligibleMechanismFields = new List<string>(10){ CommonFields.Microbiology.BetaLactamase, CommonFields.Microbiology.CarbapenemResistance, CommonFields.Microbiology.ESBL,
            CommonFields.Microbiology.InducibleClindamycinResistance, CommonFields.Microbiology.MRSA, CommonFields.Microbiology.VRE, CommonFields.Microbiology.BLNAR, CommonFields.Microbiology.AmpC,
            CommonFields.Microbiology.MecA_PCR, CommonFields.Microbiology.MecC_PCR };

        public class DataFields
        {
            #region "Fields"

            public static ExportDataFieldMap resistance_mechanism_id { get; private set; } = new ExportDataFieldMap(string.Empty, "MECH-id", 50, "", "", "", "");
            public static ExportDataFieldMap resistance_mechanism_name { get; private set; } = new ExportDataFieldMap(string.Empty, "MECH-name", 255, "", "", "", "");

            #endregion "Fields"
        }

        #endregion "Fields"


        #region "Methods"

        public static void Reset()
        {
            s_mechanismLookup.Clear();
        }

        public static Tuple<string, string> Read(SQLiteDataReader reader, Dictionary<string, int> readerDataFields)
        {
            // The query is deferred, so Take, Any, Count and First each re-run it against the
            // reader's current row. The reader must stay on the same row until Read returns.
            var eligibleResults = readerDataFields.Keys.Intersect(s_eligibleMechanismFields)    // Find mechanism-like fields
                .Where(fieldName => !string.IsNullOrWhiteSpace(DatabaseHelper.NullSafeString(reader[fieldName])))    // With mechanism data
                .OrderBy(fieldName =>    // Prioritize positive results
                {
                    // The raw value is compared exactly, so "+" ranks first, "-" second, and
                    // anything else ranks last, including " +" with spaces. Ties are broken by
                    // column name. Example: MRSA "+", ESBL "-" and AmpC "pos" rank as MRSA, ESBL,
                    // AmpC, and Read returns (MRSA, ESBL).
                    switch (DatabaseHelper.NullSafeString(reader[fieldName]))
                    {
                        case "+": { return 0; }
                        case "-": { return 1; }
                        default: { return 2; }
                    }
                }).ThenBy(fieldName => fieldName);

            // The mechanisms returned are listed in the lookup file, the field name as id and name
            foreach (var fieldName in eligibleResults.Take(2))
            {
                // Only the two returned columns are stored, so in the example AmpC never reaches
                // the lookup file.
                if (!s_mechanismLookup.ContainsKey(fieldName)) { s_mechanismLookup.Add(fieldName, fieldName); }
            }

            // Return eligible mechanisms ordered by priority
            if (!eligibleResults.Any()) { return new Tuple<string, string>(string.Empty, string.Empty); }
            else if (eligibleResults.Count() == 1) { return new Tuple<string, string>(eligibleResults.First(), string.Empty); }
            else { return new Tuple<string, string>(eligibleResults.First(), eligibleResults.Skip(1).First()); }    // Get at most 2: [0] Best result/field, [1] Second best result
        }

        public static void GenerateOutputFile(string outputFilePath, DateTime plannedDeliveryDate)
        {
            // Unlike the other lookups this file is always written, with only its header when no
            // record held mechanism data.
            using (StreamWriter sw = Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
            {
                string headerLine = new List<string> { DataFields.resistance_mechanism_id.Export_Name,
                        DataFields.resistance_mechanism_name.Export_Name
                    }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                sw.WriteLine(headerLine);

                // Rows follow the dictionary, so a mechanism appears once however many records
                // reported it.
                foreach (var kvp in s_mechanismLookup)
                {
                    string dataLine = new List<string> { kvp.Key, kvp.Value }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                    sw.WriteLine(dataLine);
                }
            }
        }

        #endregion "Methods"
    }
}
