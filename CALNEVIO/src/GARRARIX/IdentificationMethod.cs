/*
 * Collects the distinct identification method values seen while reading records and later writes
 * them out as a two-column lookup file. Read is called once per record and fills a static,
 * case-insensitive dictionary that persists across calls. After reading, GenerateOutputFile writes
 * a header and one row per entry, and Reset clears the dictionary so a new run starts empty. Key
 * and value hold the same string, so both columns carry the id.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using TorroTec;

namespace CALNEVIO.GARRARIX
{
    class IdentificationMethod
    {
        #region "Fields"

        private const string FileNamePattern = "IdentMeth-{0}.dat";
        private static readonly Dictionary<string, string> s_methodLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);

        public class DataFields
        {
            #region "Fields"

            public static ExportDataFieldMap identification_method_id { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.IdentificationMethod, "IDMETH-id", 50, "", "", "", "");
            public static ExportDataFieldMap identification_method_name { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.IdentificationMethod, "IDMETH-name", 255, "", "", "", "");

            #endregion "Fields"
        }

        #endregion "Fields"

        #region "Methods"

        public static void Reset()
        {
            s_methodLookup.Clear();
        }

        public static string Read(SQLiteDataReader reader, Dictionary<string, int> readerDataFields)
        {
            // The column name is checked against readerDataFields first, so a query without this
            // column returns an empty string and stores nothing.
            if (readerDataFields.ContainsKey(DataFields.identification_method_id.CALNEVIO_Name))
            {
                string methodId = DatabaseHelper.NullSafeString(reader[DataFields.identification_method_id.CALNEVIO_Name]).Truncate(DataFields.identification_method_id.MaxLength).Trim();

                // Blank ids are returned but never stored. Because the comparer ignores case,
                // "abc" read after "ABC" is not added, and the first spelling seen is kept.
                if (!s_methodLookup.ContainsKey(methodId) && !string.IsNullOrWhiteSpace(methodId))
                { s_methodLookup.Add(methodId, methodId); }

                return methodId;
            }

            return string.Empty;
        }

        public static void GenerateOutputFile(string outputFilePath, DateTime plannedDeliveryDate)
        {
            // When no ids were stored, the output file is not opened at all.
            if (s_methodLookup.Count > 0)
            {
                using (var sw = Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
                {
                    var headerLine = new List<string> { DataFields.identification_method_id.Export_Name,
                        DataFields.identification_method_name.Export_Name
                    }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                    sw.WriteLine(headerLine);

                    foreach (var kvp in s_methodLookup)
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
