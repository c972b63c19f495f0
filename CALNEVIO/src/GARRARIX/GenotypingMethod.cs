/*
 * Tracks which of the two genotyping method fields hold values in isolate records, and exports
 * them as an id/name lookup file. Read returns up to two field names for a record and records each
 * new one. GenerateOutputFile writes the accumulated set, and Reset clears it between exports.
 * Each entry maps a field name to itself, so the id and name columns are identical.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using static CALNEVIO.GARRARIX.Constants;
using static CALNEVIO.GARRARIX.Library;
using static TorroTec.DatabaseHelper;
using static TorroTec.String_Ext;

namespace CALNEVIO.GARRARIX
{
    internal class GenotypingMethod
    {
        public class DataFields
        {
            /// <summary>
            /// Both fields have no source column and give only header names and length caps.
            /// </summary>
            public static ExportDataFieldMap genotyping_method_id { get; private set; } = new ExportDataFieldMap(string.Empty, "GEN-id", (int)FieldLengths.Fifty);
            public static ExportDataFieldMap genotyping_method_name { get; private set; } = new ExportDataFieldMap(string.Empty, "GEN-name", (int)FieldLengths.TwoFiftyFive);
        }

        // Constants
        private const string FileNamePattern = "GenoMeth-{0}.dat";
        /// <summary>
        /// Case-insensitive set of method field names seen so far.
        /// </summary>
        private static readonly Dictionary<string, string> s_genotypingMethodLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        /// <summary>
        /// The only two columns this class inspects.
        /// </summary>
        private static readonly List<string> s_applicableFields = new List<string>(capacity: 2) { "ANR_GT_MT1", "ANR_GT_MT2" };


        /// <summary>
        /// Reset the generated export file lookup tables for detection methods
        /// </summary>
        public static void Reset()
        {
            s_genotypingMethodLookup.Clear();
        }

        /// <summary>
        /// Retrieve genptypingmethod information from read data isolate record
        /// </summary>
        /// <param name="reader">Query with isolate information records</param>
        /// <param name="readerDataFields">Relevant genotypingmethod-namespaced export fields</param>
        /// <returns>Detection methods identified in given isolate</returns>
        public static Tuple<string, string> Read(System.Data.SQLite.SQLiteDataReader reader, Dictionary<string, int> readerDataFields)
        {
            // Intersect keeps the dictionary's key order and matches names case-sensitively. The
            // query is lazy, so it re-reads the current record on each Count or ElementAtOrDefault
            // call.
            var mutationGenes = readerDataFields.Keys
            .Intersect(s_applicableFields)
            .Where(fieldName => !string.IsNullOrWhiteSpace(NullSafeString(reader[fieldName])));


            // At most 2, because Intersect removes duplicates and only two names can match.
            switch (mutationGenes.Count())
            {
                case 0:
                    // Neither column is present with a value, so both slots are empty and nothing
                    // is recorded.
                    return new Tuple<string, string>(string.Empty, string.Empty);

                case 1:
                    if (!s_genotypingMethodLookup.ContainsKey(mutationGenes.ElementAtOrDefault(0)))
                    {
                        s_genotypingMethodLookup.Add(mutationGenes.ElementAtOrDefault(0), mutationGenes.ElementAtOrDefault(0));
                    }
                    // For example, ANR_GT_MT1 filled and ANR_GT_MT2 blank gives ("ANR_GT_MT1",
                    // "").
                    return new Tuple<string, string>(mutationGenes.ElementAtOrDefault(0), string.Empty);

                // Reached only when both fields hold values.
                default:
                    if (!s_genotypingMethodLookup.ContainsKey(mutationGenes.ElementAtOrDefault(0)))
                    {
                        s_genotypingMethodLookup.Add(mutationGenes.ElementAtOrDefault(0), mutationGenes.ElementAtOrDefault(0));
                    }
                    if (!s_genotypingMethodLookup.ContainsKey(mutationGenes.ElementAtOrDefault(1)))
                    {
                        s_genotypingMethodLookup.Add(mutationGenes.ElementAtOrDefault(1), mutationGenes.ElementAtOrDefault(1));
                    }
                    // The tuple's order follows the order of the reader's columns in the
                    // dictionary.
                    return new Tuple<string, string>(mutationGenes.ElementAtOrDefault(0), mutationGenes.ElementAtOrDefault(1));
            }
        }

        /// <summary>
        /// Skips the file entirely when no method was seen.
        /// </summary>
        public static void GenerateOutputFile(string outputFilePath, DateTime plannedDeliveryDate)
        {
            if (s_genotypingMethodLookup.Count > 0)
            {
                using (var fileWriter = OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
                {
                    string fileLine = new string[] {
                        DataFields.genotyping_method_id.Export_Name,
                        DataFields.genotyping_method_name.Export_Name
                    }
                    .ToLine(Constants.FieldDelimiter.ToString(), false, QuoteEscapeSequence);

                    fileWriter.WriteLine(fileLine);

                    // Writes one row per method name, repeated in both columns.
                    foreach (var item in s_genotypingMethodLookup)
                    {
                        fileLine = new string[] {
                            item.Key,
                            item.Value
                        }
                        .ToLine(Constants.FieldDelimiter.ToString(), false, QuoteEscapeSequence);

                        fileWriter.WriteLine(fileLine);
                    }
                }
            }
        }
    }
}
