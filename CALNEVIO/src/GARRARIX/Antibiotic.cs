/*
 * Builds a lookup of antibiotic codes and English names for the export. Reset rebuilds a master
 * list from the global lab drugs, keyed by complete drug code. Read then adds one entry per
 * three-character code prefix. GenerateOutputFile writes the collected pairs as a delimited file.
 * Reset must run before Read, because the master list starts empty.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TorroTec;
using static CALNEVIO.GARRARIX.Constants;
using static CALNEVIO.GARRARIX.Library;
using static TorroTec.String_Ext;

namespace CALNEVIO.GARRARIX
{
    internal class Antibiotic
    {
        public class DataFields
        {
            /// <summary>
            /// Neither field has a source column; they supply only export header names and length
            /// caps.
            /// </summary>
            public static ExportDataFieldMap antibiotic_id { get; private set; } = new ExportDataFieldMap(string.Empty, "AB-id", (int)FieldLengths.Fifty);
            public static ExportDataFieldMap antibiotic_name { get; private set; } = new ExportDataFieldMap(string.Empty, "AB-name", (int)FieldLengths.TwoFiftyFive);
        }


        // Constants
        private const string FileNamePattern = "AB-{0}.dat";
        /// <summary>
        /// Keyed on the three-character prefix, case-insensitively.
        /// </summary>
        private static readonly Dictionary<string, string> s_antibioticLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        /// <summary>
        /// Keyed on the full complete drug code with default, case-sensitive comparison.
        /// </summary>
        private static Dictionary<string, string> s_antibioticMasterList = new Dictionary<string, string>();


        /// <summary>
        /// Reset the generated export file lookup tables for antibiotics
        /// </summary>
        public static void Reset()
        {
            s_antibioticLookup.Clear();
            s_antibioticMasterList.Clear();

            // Skips slot 0 of the lab drug array. ToDictionary throws if two drugs share a
            // complete code.
            s_antibioticMasterList = Globals.s_labDrugs.Skip(1)
                .ToDictionary(d => d.DrugCodeComplete, d => d.DrugNameEnglish.Truncate(DataFields.antibiotic_name.MaxLength).Trim());
        }

        /// <summary>
        /// Find the antibiotic based on remaining calculate drug code and combine with infromation from antibiotics panel
        /// </summary>
        /// <param name="drugCodeColumnName">Field with drug information</param>
        public static void Read(string drugCodeColumnName)
        {
            // Get only CALNEVIO 3 digit code
            string trimmedDrugCode = drugCodeColumnName.Substring(0, 3);

            // Add it if we don't have it
            if (!s_antibioticLookup.ContainsKey(trimmedDrugCode))
            {
                // The first column seen for a given prefix decides the name; later columns with
                // the same prefix are ignored. The full column name must be a master-list key, or
                // the indexer throws.
                s_antibioticLookup.Add(trimmedDrugCode, s_antibioticMasterList[drugCodeColumnName]);
            }
        }

        /// <summary>
        /// Writes nothing when no antibiotic was read.
        /// </summary>
        public static void GenerateOutputFile(string outputFilePath, DateTime plannedDeliveryDate)
        {
            if (s_antibioticLookup.Count > 0)
            {
                using (var fileWriter = OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
                {
                    string fileLine = new string[] {
                        DataFields.antibiotic_id.Export_Name,
                        DataFields.antibiotic_name.Export_Name
                    }
                    .ToLine(Constants.FieldDelimiter.ToString(), false, QuoteEscapeSequence);

                    fileWriter.WriteLine(fileLine);

                    // One row per prefix, with the code and its truncated English name.
                    foreach (var item in s_antibioticLookup)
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
