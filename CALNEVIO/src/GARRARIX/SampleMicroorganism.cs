/*
 * Writes one sample-microorganism row for each isolate that qualifies for export. ProcessIsolate
 * reads the organism from the current measurement row and numbers it by how many times that
 * organism has occurred in the same sample. It then passes the isolate to
 * Resistance.ProcessIsolate. The row is kept if resistances were found, or if the bacteremia or C.
 * difficile inclusion rules match; otherwise the occurrence number is taken back. The header flag
 * and the occurrence counts are static and shared by every call, so Reset must run before each new
 * file written through GetSharedWriter.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using TorroTec;

namespace CALNEVIO.GARRARIX {
    class SampleMicroorganism {

        /// <summary>
        /// Set to false by the first Save after the header line is written, and set back to true by
        /// Reset so the next file gets its own header.
        /// </summary>
        public static bool EmptyFile = true;

        /// <summary>
        /// Maps each sample ID to a count per microorganism ID. Both levels compare keys
        /// case-insensitively, so "ECO" and "eco" within one sample share a count.
        /// </summary>
        private static readonly Dictionary<string, Dictionary<string, int>> s_occurrenceNumbers =
            new Dictionary<string, Dictionary<string, int>>(StringComparer.InvariantCultureIgnoreCase);

        // Possible blood sample isolate IDs are 12, 163, 168, 179, 191, 95, 113, 138, and 190
        private static readonly HashSet<string> s_bloodSampleIds = new HashSet<string>
            {"12", "163", "168", "179", "191", "95", "113", "138", "190" };

        /// <summary>
        /// Organism codes kept when includeCDiff is set. This set uses the default case-sensitive
        /// comparer, unlike the occurrence maps, so "CD+" does not match.
        /// </summary>
        private static readonly HashSet<string> s_cDiffOrganisms = new HashSet<string> { "cd+", "cd-", "cdf" };

        /// <summary>
        /// The {0} slot receives the delivery date, formatted by Library.OutputFileStreamGenerator.
        /// </summary>
        private const string FileNamePattern = "SampleMO-{0}.dat";

        /// <summary>
        /// These raw values are stored as read. The matching private properties convert them to
        /// output form only when Save runs.
        /// </summary>
        private readonly int _occurrenceNumber;
        private readonly string _quantity;
        private readonly string _isClonal;
        private readonly string _wgsDone;
        private readonly string _biobankDone;

        /// <summary>
        /// Column definitions shared by all rows; Export_Name supplies the header text. sample_id
        /// and occurrence_number are not read from the reader: they come from ProcessIsolate's
        /// arguments and its count.
        /// </summary>
        public class DataFields {

            public static ExportDataFieldMap sample_id { get; private set; } = new ExportDataFieldMap(string.Empty, "SM-id", 30, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap microorganism_id { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Organism, "MO-id", 50, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap occurrence_number { get; private set; } = new ExportDataFieldMap(string.Empty, "MO-no", 1, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap quantity { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Quantity, "quantity", 1, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap identification_method_id { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.IdentificationMethod, "IDMETH-id", 50, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap is_clonal { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Clonal, "clonal", 1, string.Empty, string.Empty, string.Empty, string.Empty);

            public static ExportDataFieldMap genotyping_method_id_1 { get; private set; } = new ExportDataFieldMap("ANR_GT_MT1", "GEN1-id", 50, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap genotyping_result_1 { get; private set; } = new ExportDataFieldMap("ANR_GT_RS1", "GEN1-result", 50, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap genotyping_method_id_2 { get; private set; } = new ExportDataFieldMap("ANR_GT_MT2", "GEN2-id", 50, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap genotyping_result_2 { get; private set; } = new ExportDataFieldMap("ANR_GT_RS2", "GEN2-result", 50, string.Empty, string.Empty, string.Empty, string.Empty);

            public static ExportDataFieldMap WGS_done { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.WGS_Performed, "WGS-done", 1, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap WGS_database { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.WGS_Database, "WGS-database", 50, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap WGS_sample_id { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.WGS_SampleID, "WGS-sample-id", 50, string.Empty, string.Empty, string.Empty, string.Empty);

            public static ExportDataFieldMap biobank_done { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Biobanked, "Biobank-done", 1, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap biobank_database { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.BiobankDatabase, "Biobank-database", 50, string.Empty, string.Empty, string.Empty, string.Empty);
            public static ExportDataFieldMap biobank_sample_id { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.BiobankSampleID, "Biobank-sample-id", 50, string.Empty, string.Empty, string.Empty, string.Empty);
        }

        /// <summary>
        /// Must be called before starting a new output file. Without it the header is skipped and
        /// occurrence numbers continue from the previous run's counts.
        /// </summary>
        public static void Reset() {
            EmptyFile = true;
            s_occurrenceNumbers.Clear();
        }

        /// <summary>
        /// Handles the row measurementReader is currently positioned on and returns true only when
        /// a sample-microorganism row was written. resistanceWriter and sampleMicroorgWriter
        /// receive rows for the same sample, organism and occurrence number.
        /// </summary>
        public static bool ProcessIsolate(SQLiteDataReader measurementReader,
                                          SQLiteDataReader interpretationReader,
                                          Dictionary<string, int> readerDataFields,
                                          StreamWriter sampleMicroorgWriter,
                                          StreamWriter resistanceWriter,
                                          string sampleID,
                                          string sampleLocationID,
                                          bool includeBacteremia,
                                          bool includeCDiff) {
            // The organism ID read here is both the counting key and the value written to the
            // MO-id column.
            string microorganismID = Microorganism.Read(measurementReader, readerDataFields);

            // Increments the count for this sample and organism, creating either dictionary level
            // on first sight. For example, the second "eco" isolate in sample S1 raises S1/eco
            // from 1 to 2.
            if (s_occurrenceNumbers.ContainsKey(sampleID)) {
                if (s_occurrenceNumbers[sampleID].ContainsKey(microorganismID)) {
                    s_occurrenceNumbers[sampleID][microorganismID]++;
                } else {
                    s_occurrenceNumbers[sampleID].Add(microorganismID, 1);
                }
            } else {
                var newMicroorganism = new Dictionary<string, int>(StringComparer.InvariantCultureIgnoreCase) {
                    {microorganismID, 1}
                };
                s_occurrenceNumbers.Add(sampleID, newMicroorganism);
            }

            // The same number goes to the resistance rows, so both files refer to the isolate by
            // the same occurrence number.
            int occ = s_occurrenceNumbers[sampleID][microorganismID];

            // Resistances are evaluated before the inclusion flags, and a true result alone is
            // enough to keep the isolate.
            bool haveResistances = Resistance.ProcessIsolate(measurementReader,
                                                             interpretationReader,
                                                             readerDataFields,
                                                             resistanceWriter,
                                                             sampleID,
                                                             microorganismID,
                                                             occ);

            // The three rules are tried in order and the first match writes and returns, so an
            // isolate produces at most one row.
            if (haveResistances) {
                new SampleMicroorganism(sampleID,
                                        microorganismID,
                                        occ,
                                        measurementReader,
                                        readerDataFields).Save(sampleMicroorgWriter);
                return true;
            }

            // The location ID must exactly equal one of the blood sample IDs, compared as strings.
            if (includeBacteremia && s_bloodSampleIds.Contains(sampleLocationID)) {
                new SampleMicroorganism(sampleID,
                                        microorganismID,
                                        occ,
                                        measurementReader,
                                        readerDataFields).Save(sampleMicroorgWriter);
                return true;
            }

            if (includeCDiff && s_cDiffOrganisms.Contains(microorganismID)) {
                new SampleMicroorganism(sampleID,
                                        microorganismID,
                                        occ,
                                        measurementReader,
                                        readerDataFields).Save(sampleMicroorgWriter);
                return true;
            }

            // A dropped isolate gives its number back so written rows stay gapless. If S1/eco
            // reached 2 and is dropped, it returns to 1 and the next written eco isolate gets 2. A
            // dropped first isolate leaves the key at 0.
            s_occurrenceNumbers[sampleID][microorganismID] -= 1;

            return false;
        }

        /// <summary>
        /// Writes the header only on the first call since Reset, then one data line for this
        /// isolate.
        /// </summary>
        private void Save(StreamWriter writer) {
            if (EmptyFile) {
                EmptyFile = false;
                // The header order must match the value order in dataLine below, or the columns
                // will be shifted.
                writer.WriteLine(String_Ext.ToLine(new[] {
                    DataFields.sample_id.Export_Name,
                    DataFields.microorganism_id.Export_Name,
                    DataFields.occurrence_number.Export_Name,
                    DataFields.quantity.Export_Name,
                    DataFields.identification_method_id.Export_Name,
                    DataFields.is_clonal.Export_Name,

                    DataFields.genotyping_method_id_1.Export_Name,
                    DataFields.genotyping_result_1.Export_Name,
                    DataFields.genotyping_method_id_2.Export_Name,
                    DataFields.genotyping_result_2.Export_Name,

                    DataFields.WGS_done.Export_Name,
                    DataFields.WGS_database.Export_Name,
                    DataFields.WGS_sample_id.Export_Name,

                    DataFields.biobank_done.Export_Name,
                    DataFields.biobank_database.Export_Name,
                    DataFields.biobank_sample_id.Export_Name
                }, Constants.FieldDelimiter.ToString(), false, Constants.QuoteEscapeSequence));
            }

            // Values are read through the private properties, so the y/n flags, quantity and
            // occurrence number are converted here at write time.
            string dataLine = String_Ext.ToLine(new[]
            {
                sample_id,
                microorganism_id,
                occurrence_number,
                quantity,
                identification_method_id,
                is_clonal,

                genotyping_method_id_1,
                genotyping_result_1,
                genotyping_method_id_2,
                genotyping_result_2,

                WGS_done,
                WGS_database,
                WGS_sample_id,

                biobank_done,
                biobank_database,
                biobank_sample_id
            }, Constants.FieldDelimiter.ToString(), false, Constants.QuoteEscapeSequence);

            writer.WriteLine(dataLine);
        }

        private string sample_id { get; }
        private string microorganism_id { get; }
        /// <summary>
        /// The count is written through the integer formatter, not as a raw string.
        /// </summary>
        private string occurrence_number => OutputValueTypes.IntegerValue(_occurrenceNumber);
        /// <summary>
        /// An empty string is written when the quantity column is absent, null or whitespace;
        /// otherwise the value passes through QuantityValue.
        /// </summary>
        private string quantity => !string.IsNullOrWhiteSpace(_quantity) ? OutputValueTypes.QuantityValue(_quantity) : string.Empty;
        private string identification_method_id { get; }
        /// <summary>
        /// Only the exact lowercase "y" or "n" maps to a boolean; any other text, including "Y",
        /// yields an empty string, since a string switch is case-sensitive.
        /// </summary>
        private string is_clonal {
            get {
                if (!string.IsNullOrWhiteSpace(_isClonal)) {
                    switch (_isClonal) {
                        case "y":
                            return OutputValueTypes.BooleanValue(true);
                        case "n":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }
                return string.Empty;
            }
        }

        private string genotyping_method_id_1 { get; }
        private string genotyping_result_1 { get; }
        private string genotyping_method_id_2 { get; }
        private string genotyping_result_2 { get; }

        /// <summary>
        /// Uses the same y/n-only mapping as is_clonal.
        /// </summary>
        private string WGS_done {
            get {
                if (!string.IsNullOrWhiteSpace(_wgsDone)) {
                    switch (_wgsDone) {
                        case "y":
                            return OutputValueTypes.BooleanValue(true);
                        case "n":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }
                return string.Empty;
            }
        }
        private string WGS_database { get; }
        private string WGS_sample_id { get; }

        /// <summary>
        /// Uses the same y/n-only mapping as is_clonal.
        /// </summary>
        private string biobank_done {
            get {
                if (!string.IsNullOrWhiteSpace(_biobankDone)) {
                    switch (_biobankDone) {
                        case "y":
                            return OutputValueTypes.BooleanValue(true);
                        case "n":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }
                return string.Empty;
            }
        }
        private string biobank_database { get; }
        private string biobank_sample_id { get; }

        /// <summary>
        /// Reads the remaining columns from the reader's current row. Each optional column is read
        /// only if readerDataFields contains its input name, which maps the name to the column
        /// ordinal; otherwise the property stays null.
        /// </summary>
        private SampleMicroorganism(string sampleId,
                                    string microorganismId,
                                    int occurrenceNumber,
                                    SQLiteDataReader measurementReader,
                                    Dictionary<string, int> readerDataFields) {
            sample_id = sampleId;
            microorganism_id = microorganismId;
            _occurrenceNumber = occurrenceNumber;

            // The identification method and the genotyping methods are read by their own helpers
            // rather than through the presence checks below.
            identification_method_id = IdentificationMethod.Read(measurementReader, readerDataFields);

            // Returns a pair that is deconstructed into method 1 and method 2.
            var genotypingMethodIDs = GenotypingMethod.Read(measurementReader, readerDataFields);

            (genotyping_method_id_1, genotyping_method_id_2) = genotypingMethodIDs;

            // Quantity and the y/n flags are stored raw for their getters to convert, while
            // free-text fields are truncated to their field's MaxLength as they are read.
            var qtyDataField = DataFields.quantity;
            // CALNEVIO_Name is the input column name, and Export_Name is the header written to the
            // file.
            if (readerDataFields.ContainsKey(qtyDataField.CALNEVIO_Name))
                _quantity = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[qtyDataField.CALNEVIO_Name]]);

            var isClonalDataField = DataFields.is_clonal;
            // Kept raw; is_clonal decides at write time whether the text is a valid y/n.
            if (readerDataFields.ContainsKey(isClonalDataField.CALNEVIO_Name))
                _isClonal = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[isClonalDataField.CALNEVIO_Name]]);

            var gtResult1DataField = DataFields.genotyping_result_1;
            // Truncation keeps the value within the field's MaxLength.
            if (readerDataFields.ContainsKey(gtResult1DataField.CALNEVIO_Name))
                genotyping_result_1 = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[gtResult1DataField.CALNEVIO_Name]]).Truncate(gtResult1DataField.MaxLength);
            

            var gtResult2DataField = DataFields.genotyping_result_2;
            if (readerDataFields.ContainsKey(gtResult2DataField.CALNEVIO_Name))
                genotyping_result_2 = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[gtResult2DataField.CALNEVIO_Name]]).Truncate(gtResult2DataField.MaxLength);

            var wgsDoneDataField = DataFields.WGS_done;
            // Kept raw and interpreted by the WGS_done getter.
            if (readerDataFields.ContainsKey(wgsDoneDataField.CALNEVIO_Name))
                _wgsDone = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[wgsDoneDataField.CALNEVIO_Name]]);


            var wgsDatabaseDataField = DataFields.WGS_database;
            if (readerDataFields.ContainsKey(wgsDatabaseDataField.CALNEVIO_Name))
                WGS_database = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[wgsDatabaseDataField.CALNEVIO_Name]]).Truncate(wgsDatabaseDataField.MaxLength);

            var wgsSampleDataField = DataFields.WGS_sample_id;
            if (readerDataFields.ContainsKey(wgsSampleDataField.CALNEVIO_Name))
                WGS_sample_id = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[wgsSampleDataField.CALNEVIO_Name]]).Truncate(wgsSampleDataField.MaxLength);


            var biobankDoneDataField = DataFields.biobank_done;
            // Kept raw and interpreted by the biobank_done getter.
            if (readerDataFields.ContainsKey(biobankDoneDataField.CALNEVIO_Name))
                _biobankDone = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[biobankDoneDataField.CALNEVIO_Name]]);

            var biobankDatabaseDataField = DataFields.biobank_database;
            if (readerDataFields.ContainsKey(biobankDatabaseDataField.CALNEVIO_Name))
                biobank_database = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[biobankDatabaseDataField.CALNEVIO_Name]]).Truncate(biobankDatabaseDataField.MaxLength);

            var biobankSampleDataField = DataFields.biobank_sample_id;
            if (readerDataFields.ContainsKey(biobankSampleDataField.CALNEVIO_Name))
                biobank_sample_id = DatabaseHelper.NullSafeString(measurementReader[readerDataFields[biobankSampleDataField.CALNEVIO_Name]]).Truncate(biobankSampleDataField.MaxLength);
        }

        /// <summary>
        /// Opens a new writer on each call, overwriting any existing file with that name. Pair it
        /// with Reset so the new file starts with a header and fresh occurrence numbers.
        /// </summary>
        public static StreamWriter GetSharedWriter(string outputFilePath, DateTime plannedDeliveryDate)
            => Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate);

    }
}
