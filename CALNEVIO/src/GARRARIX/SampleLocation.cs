/*
 * Gathers each distinct specimen-type number seen across an export's records, with an English name
 * for it, and writes them as a two-column lookup file. Read runs once per record. It takes the
 * numeric specimen type column when that column is present, stores a name the first time a code
 * appears, and returns the code to the caller. GenerateOutputFile writes a header and one row per
 * stored code, and writes no file when nothing was collected. The dictionary is static and
 * outlives each export, so Reset must run first or codes from the previous export are written
 * again.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO.GARRARIX
{
    /// <summary>
    /// Collects distinct numeric specimen type codes with their English names for the sample
    /// location lookup file.
    /// </summary>
    class SampleLocation
    {
        #region "Fields"

        private const string FileNamePattern = "SampleLoc-{0}.dat";
        /// <summary>
        /// The key is the trimmed code and the value is the name, cut to 255 characters; the first
        /// name stored for a code is kept.
        /// </summary>
        private static readonly Dictionary<string, string> s_specimenTypeLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);

        public class DataFields
        {
            #region "Fields"

            /// <summary>
            /// The first argument names the reader column that Read checks for and reads through
            /// CALNEVIO_Name; 50 is the cut applied to the code.
            /// </summary>
            public static ExportDataFieldMap sample_location_id { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.SpecimenTypeNumeric, "SMLOC-id", 50, "", "", "", "");
            /// <summary>
            /// The source column is empty because the name comes from Globals.s_specimens, not from
            /// the reader.
            /// </summary>
            public static ExportDataFieldMap sample_location_name { get; private set; } = new ExportDataFieldMap(string.Empty, "SMLOC-name", 255, "", "", "", "");

            #endregion "Fields"
        }
        #endregion "Fields"

        #region "Methods"

        public static void Reset()
        {
            s_specimenTypeLookup.Clear();
        }

        public static string Read(SQLiteDataReader reader, Dictionary<string, int> readerDataFields)
        {
            // When the column is absent the record gets an empty code and the lookup is left
            // unchanged.
            if (readerDataFields.ContainsKey(DataFields.sample_location_id.CALNEVIO_Name))
            {
                // Truncation runs before Trim: a 60-character value is cut to 50 first, and if
                // those 50 end in spaces the stored code becomes shorter still.
                string thisCode = DatabaseHelper.NullSafeString(reader[DataFields.sample_location_id.CALNEVIO_Name]).Truncate(DataFields.sample_location_id.MaxLength).Trim();

                // Blank codes are still returned to the caller but never get a lookup row.
                if (!s_specimenTypeLookup.ContainsKey(thisCode) && !string.IsNullOrWhiteSpace(thisCode))
                {
                    // Null on either side compares as empty text, so a code only matches a
                    // specimen with the same number string.
                    Specimen spec = Globals.s_specimens.FirstOrDefault(s => (thisCode ?? "") == (s.SpecimenTypeNumber ?? ""));
                    // When no specimen matches, FirstOrDefault returns the type's default; this
                    // reads a member from it directly.
                    if (!string.IsNullOrWhiteSpace(spec.SpecimenNameEnglish))
                    { s_specimenTypeLookup.Add(thisCode, spec.SpecimenNameEnglish.Truncate(DataFields.sample_location_name.MaxLength).Trim()); }
                    else
                    {
                        // A missing English name gives an "Unknown (code)" row so the code still
                        // has a lookup entry.
                        s_specimenTypeLookup.Add(thisCode,
                            string.Format("{0} ({1})",
                                TorroTec_Resources.Resources.Unknown, thisCode)
                                .Truncate(DataFields.sample_location_name.MaxLength).Trim());
                    }
                }

                // The code is returned whether it is new or already stored, so each record carries
                // the same key that the lookup file lists.
                return thisCode;
            }

            return string.Empty;
        }

        public static void GenerateOutputFile(string outputFilePath, DateTime plannedDeliveryDate)
        {
            // No header-only file is produced when the lookup is empty.
            if (s_specimenTypeLookup.Count > 0)
            {
                using (StreamWriter sw = Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
                {
                    string headerLine = new List<string> { DataFields.sample_location_id.Export_Name,
                        DataFields.sample_location_name.Export_Name
                    }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                    sw.WriteLine(headerLine);

                    foreach (var kvp in s_specimenTypeLookup)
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
