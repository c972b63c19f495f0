/*
 * Collects the distinct animal species codes met while reading isolate records and writes them out
 * as a two-column lookup file. Read is called once per record and adds each new code together with
 * its description. GenerateOutputFile writes the collected pairs, and Reset empties them between
 * exports. Descriptions come from a species list that is loaded once, when the type is first used.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using static CALNEVIO.GARRARIX.Constants;
using static CALNEVIO.GARRARIX.Library;
using static TorroTec.DatabaseHelper;
using static TorroTec.String_Ext;
using static TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO.GARRARIX
{
    internal class Animal
    {
        public class DataFields
        {
            /// <summary>
            /// Maps the species source column to the exported id column and caps its length.
            /// </summary>
            public static ExportDataFieldMap animal_id { get; private set; } = new ExportDataFieldMap(TorroTec.VetFields.AnimalSpecies, "animal-id", (int)FieldLengths.Fifty);
            /// <summary>
            /// Has no source column; it gives only the header name and the length cap for
            /// descriptions.
            /// </summary>
            public static ExportDataFieldMap animal_name { get; private set; } = new ExportDataFieldMap(string.Empty, "animal-name", (int)FieldLengths.TwoFiftyFive);
        }

        // Constants
        private const string FileNamePattern = "Animal-{0}.dat";
        /// <summary>
        /// Case-insensitive, so "cat" and "CAT" count as one species. It is filled by Read and
        /// emptied by Reset.
        /// </summary>
        private static readonly Dictionary<string, string> s_speciesLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);

        /// <summary>
        /// Built once from the default species list, dropping its first entry. ToDictionary throws
        /// if two codes differ only by case.
        /// </summary>
        private static readonly Dictionary<string, string> s_speciesMasterList = TorroTec.AnimalSpecies.DefaultList(Globals.s_applicationCodePath)
            .Skip(1) // Skip Empty option
            .ToDictionary(ct => ct.Code, ct => ct.Text, StringComparer.InvariantCultureIgnoreCase);

        /// <summary>
        /// Reset the generated export file lookup tables for species
        /// </summary>
        public static void Reset()
        {
            s_speciesLookup.Clear();
        }

        /// <summary>
        /// Retrieve animal information from read data isolate record
        /// </summary>
        /// <param name="reader">Query with isolate information records</param>
        /// <param name="readerDataFields">Relevant animal-namespaced export fields</param>
        public static string Read(System.Data.SQLite.SQLiteDataReader reader, Dictionary<string, int> readerDataFields)
        {
            // Find species id
            if (readerDataFields.ContainsKey(DataFields.animal_id.CALNEVIO_Name))
            {
                // The value is truncated before it is trimmed, so a padded code may end up shorter
                // than the cap.
                string speciesId = NullSafeString(reader[DataFields.animal_id.CALNEVIO_Name])
                    .Truncate(DataFields.animal_id.MaxLength)
                    .Trim();


                // Record if new
                if (!string.IsNullOrWhiteSpace(speciesId) && !s_speciesLookup.ContainsKey(speciesId))
                {
                    // Find species description
                    if (s_speciesMasterList.ContainsKey(speciesId))
                    {
                        // The description is looked up case-insensitively, but the key stored is
                        // the code as it was read.
                        s_speciesLookup.Add(speciesId, s_speciesMasterList[speciesId]);
                    }
                    else
                    {
                        // Default to Unknown
                        s_speciesLookup.Add(speciesId, $"{Unknown} ({speciesId})"
                            .Truncate(DataFields.animal_name.MaxLength)
                            .Trim());
                    }
                }


                // Return inference for isolate record
                return speciesId;
            }


            // Not a speciein or not enought information
            return string.Empty;
        }

        /// <summary>
        /// Writes nothing, not even a header, when no species was collected.
        /// </summary>
        public static void GenerateOutputFile(string outputFilePath, DateTime plannedDeliveryDate)
        {
            if (s_speciesLookup.Count > 0)
            {
                using (var fileWriter = OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
                {
                    // A header row holding the two export names, joined with the ';' delimiter and
                    // using the backslash-quote escape.
                    string fileLine = new string[] {
                        DataFields.animal_id.Export_Name,
                        DataFields.animal_name.Export_Name
                    }
                    .ToLine(Constants.FieldDelimiter.ToString(), false, QuoteEscapeSequence);

                    fileWriter.WriteLine(fileLine);

                    // One data row per distinct species, each holding its code and description.
                    foreach (var item in s_speciesLookup)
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
