/*
 * Collects the distinct organism codes read from records, resolves each one to a display name
 * once, and writes code and name as a lookup file. Read fills a static, case-insensitive
 * dictionary as rows are read. GenerateOutputFile writes its contents after reading, and Reset
 * empties it between runs. Names are resolved through CodeLookup.MatchOrganism against
 * Globals.s_allOrganismsTable, with a fallback label when no match is found.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO.GARRARIX
{
    class Microorganism
    {
        #region "Fields"

        private const string FileNamePattern = "MO-{0}.dat";
        private static readonly Dictionary<string, string> s_organismLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        private static readonly HashSet<string> s_negativeOrganismCodes = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase) {
            "con", "xcd", "xca", "xch", "xle", "xmr", "xgo", "xgc", "xpl", "xsa",
            "xvr", "xaf", "xab", "xep", "xfu", "xxx", "xmy", "xop", "xpa", "xsg",
            "nor", "ora", "vag", "xga" };

        private class DataFields
        {
            #region "Fields"

            public static ExportDataFieldMap microorganism_id { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Organism, "MO-id", 50, "", "", "", "");
            public static ExportDataFieldMap microorganism_name { get; private set; } = new ExportDataFieldMap(string.Empty, "MO-name", 255, "", "", "", "");

            #endregion "Fields"
        }

        #endregion "Fields"


        #region "Methods"

        public static void Reset()
        {
            s_organismLookup.Clear();
        }

        public static string Read(SQLiteDataReader reader, Dictionary<string, int> readerDataFields)
        {
            if (readerDataFields.ContainsKey(DataFields.microorganism_id.CALNEVIO_Name))
            {
                string organismCode = DatabaseHelper.NullSafeString(reader[DataFields.microorganism_id.CALNEVIO_Name]).Truncate(DataFields.microorganism_id.MaxLength).Trim();

                // The name lookup runs only the first time a code is seen, ignoring case, so
                // MatchOrganism is called once per distinct code. Blank codes are returned but not
                // stored.
                if (!s_organismLookup.ContainsKey(organismCode) && !string.IsNullOrWhiteSpace(organismCode))
                {
                    // MatchOrganism takes the organism variable by ref, and org.Name is read from
                    // it afterwards when it reports a match.
                    Organism org = new Organism { Code = organismCode };
                    if (CodeLookup.MatchOrganism(ref org, Globals.s_allOrganismsTable))
                    { s_organismLookup.Add(organismCode, org.Name.Truncate(DataFields.microorganism_name.MaxLength).Trim()); }
                    else
                    {
                        // An unmatched code gets the resource's unknown label with the code in
                        // brackets: code "abc" gives "<Unknown> (abc)". It then passes through the
                        // same Truncate and Trim as a matched name.
                        s_organismLookup.Add(organismCode,
                            string.Format("{0} ({1})",
                                TorroTec_Resources.Resources.Unknown, organismCode)
                                .Truncate(DataFields.microorganism_name.MaxLength).Trim());
                    }
                }

                // The code is returned whether or not it was newly stored, so each record keeps
                // its own code value.
                return organismCode;
            }

            return string.Empty;
        }

        public static void GenerateOutputFile(string outputFilePath, DateTime plannedDeliveryDate)
        {
            if (s_organismLookup.Count > 0)
            {
                using (StreamWriter sw = Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
                {
                    string headerLine = new List<string> { DataFields.microorganism_id.Export_Name,
                        DataFields.microorganism_name.Export_Name
                    }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                    sw.WriteLine(headerLine);

                    // Each row pairs the code with the name that was resolved when the code was
                    // first read.
                    foreach (var kvp in s_organismLookup)
                    {
                        string dataLine = new List<string> { kvp.Key, kvp.Value }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                        sw.WriteLine(dataLine);
                    }
                }
            }
        }

        #endregion "Methods"
    }
}
