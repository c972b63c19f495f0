/*
 * Turns one isolate's measurement and interpretation rows into lines of a delimited resistance
 * export, one line per antibiotic code that has a result. ProcessIsolate groups the lab drug
 * columns present in the readers by drug code once and keeps that grouping in static state. For
 * each code it then picks the first MQ result and the first PCR or MQCoNS result, builds a
 * Resistance and calls Save. Save writes a header line before the first row, guarded by the static
 * EmptyFile flag, and then the row itself. Reset has to run before a new export so the header is
 * written again and the grouping is rebuilt for the new column set.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using static AMR_Engine.Constants;
using TorroTec;

namespace CALNEVIO.GARRARIX
{
    /// <summary>
    /// Instances come only from ProcessIsolate through the private constructor and are written
    /// straight away by Save. The snake_case properties hold the export column values in output
    /// order.
    /// </summary>
    internal class Resistance
    {
        private string sample_id { get; set; }
        private string microorganism_id { get; set; }
        /// <summary>
        /// Formats the stored integer through the shared output formatter, so the column is always
        /// text.
        /// </summary>
        private string occurrence_number => OutputValueTypes.IntegerValue(_occurrenceNumber);
        private string antibiotic_id { get; set; }

        /// <summary>
        /// Reduces the stored interpretation to a one-letter code by prefix: "r", "i" or "s".
        /// </summary>
        private string qualitative_resistance
        {
            get
            {
                if (!String.IsNullOrWhiteSpace(_qualitativeResistance))
                {
                    // Prefixes are tested in a fixed order, resistant or non-susceptible first,
                    // then intermediate, then susceptible-dose-dependent or susceptible. The first
                    // match wins, so reordering these checks can change the letter when one code
                    // is a prefix of another.
                    if (_qualitativeResistance.StartsWith(InterpretationCodes.Resistant) || _qualitativeResistance.StartsWith(InterpretationCodes.NonSusceptible))
                    {
                        return "r";
                    }
                    if (_qualitativeResistance.StartsWith(InterpretationCodes.Intermediate))
                    {
                        return "i";
                    }
                    if (_qualitativeResistance.StartsWith(InterpretationCodes.SusceptibleDoseDependent) || _qualitativeResistance.StartsWith(InterpretationCodes.Susceptible))
                    {
                        return "s";
                    }
                }
                // A null, blank or unrecognised interpretation becomes "*" rather than an empty
                // column.
                return "*";
            }
        }

        private string resistance_test_method_1_id { get; set; }
        private string quantitative_resistance_1 => OutputValueTypes.QuantityValue(_quantitativeResistance1);
        private string resistance_test_method_2_id { get; set; }
        private string quantitative_resistance_2 => OutputValueTypes.QuantityValue(_quantitativeResistance2);
        private string resistance_mechanism_1_id { get; set; }

        /// <summary>
        /// Maps the value read from the first mechanism column to a boolean export value.
        /// </summary>
        private string qualitative_mechanism_1
        {
            get
            {
                if (!String.IsNullOrWhiteSpace(_qualitativeMechanism1))
                {
                    // The match is exact and case-sensitive. "y" or "+" means true and "n" or "-"
                    // means false. Any other text, such as "Y" or "yes", falls through to an empty
                    // column.
                    switch (_qualitativeMechanism1)
                    {
                        case "y":
                        case "+":
                            return OutputValueTypes.BooleanValue(true);
                        case "n":
                        case "-":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }
                return String.Empty;
            }
        }

        private string resistance_mechanism_2_id { get; set; }

        /// <summary>
        /// Follows the same mapping rules as qualitative_mechanism_1, applied to the second
        /// mechanism's value.
        /// </summary>
        private string qualitative_mechanism_2
        {
            get
            {
                if (!String.IsNullOrWhiteSpace(_qualitativeMechanism2))
                {
                    switch (_qualitativeMechanism2)
                    {
                        case "y":
                        case "+":
                            return OutputValueTypes.BooleanValue(true);
                        case "n":
                        case "-":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }
                return String.Empty;
            }
        }

        /// <summary>
        /// These are static, so every instance shares them. They supply the last two columns of
        /// each row.
        /// </summary>
        private static string quantitative_resistance_mechanism { get; set; } = String.Empty;
        private static string quantitative_mechanism { get; set; } = String.Empty;

        /// <summary>
        /// Export column names for the header, one per row value. Save emits them in the same order
        /// as the row values, so adding or moving a column means editing both arrays in Save
        /// together.
        /// </summary>
        public class DataFields
        {
            public static ExportDataFieldMap sample_id { get; private set; } = new ExportDataFieldMap(String.Empty, "SM-id", 30, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap microorganism_id { get; private set; } = new ExportDataFieldMap(String.Empty, "MO-id", 50, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap occurrence_number { get; private set; } = new ExportDataFieldMap(String.Empty, "MO-no", 1, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap antibiotic_id { get; private set; } = new ExportDataFieldMap(String.Empty, "AB-id", 50, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap qualitative_resistance { get; private set; } = new ExportDataFieldMap(String.Empty, "sir", 1, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap resistance_test_method_1_id { get; private set; } = new ExportDataFieldMap(String.Empty, "RES1-id", 50, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap quantitative_resistance_1 { get; private set; } = new ExportDataFieldMap(String.Empty, "RES1-result", 1, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap resistance_test_method_2_id { get; private set; } = new ExportDataFieldMap(String.Empty, "RES2-id", 50, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap quantitative_resistance_2 { get; private set; } = new ExportDataFieldMap(String.Empty, "RES2-result", 1, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap resistance_mechanism_1_id { get; private set; } = new ExportDataFieldMap(String.Empty, "MECH1-id", 50, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap qualitative_mechanism_1 { get; private set; } = new ExportDataFieldMap(String.Empty, "MECH1-result", 1, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap resistance_mechanism_2_id { get; private set; } = new ExportDataFieldMap(String.Empty, "MECH2-id", 50, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap qualitative_mechanism_2 { get; private set; } = new ExportDataFieldMap(String.Empty, "MECH2-result", 1, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap quantitative_resistance_mechanism { get; private set; } = new ExportDataFieldMap(String.Empty, "MECHqty-id", 50, String.Empty, String.Empty, String.Empty, String.Empty);
            public static ExportDataFieldMap quantitative_mechanism { get; private set; } = new ExportDataFieldMap(String.Empty, "MECHqty-qty", 1, String.Empty, String.Empty, String.Empty, String.Empty);
        }

        /// <summary>
        /// Writes this record as one delimited line to the given writer, preceded by the header
        /// line if nothing has been written since the last Reset.
        /// </summary>
        private void Save(StreamWriter writer)
        {
            // EmptyFile is static, not per writer. The header therefore appears only once per
            // Reset, on the first Save from any instance to any writer.
            if (EmptyFile)
            {
                EmptyFile = false;
                string header = new[] {
                    DataFields.sample_id.Export_Name,
                    DataFields.microorganism_id.Export_Name,
                    DataFields.occurrence_number.Export_Name,
                    DataFields.antibiotic_id.Export_Name,
                    DataFields.qualitative_resistance.Export_Name,
                    DataFields.resistance_test_method_1_id.Export_Name,
                    DataFields.quantitative_resistance_1.Export_Name,
                    DataFields.resistance_test_method_2_id.Export_Name,
                    DataFields.quantitative_resistance_2.Export_Name,
                    DataFields.resistance_mechanism_1_id.Export_Name,
                    DataFields.qualitative_mechanism_1.Export_Name,
                    DataFields.resistance_mechanism_2_id.Export_Name,
                    DataFields.qualitative_mechanism_2.Export_Name,
                    DataFields.quantitative_resistance_mechanism.Export_Name,
                    DataFields.quantitative_mechanism.Export_Name
                }.ToLine(Constants.FieldDelimiter.ToString(), false, Constants.QuoteEscapeSequence);
                writer.WriteLine(header);
            }

            // Values must stay in the same order as the header array above. The computed
            // properties are evaluated here, converting the raw fields into export text.
            string line = new[] {
                sample_id,
                microorganism_id,
                occurrence_number,
                antibiotic_id,
                qualitative_resistance,
                resistance_test_method_1_id,
                quantitative_resistance_1,
                resistance_test_method_2_id,
                quantitative_resistance_2,
                resistance_mechanism_1_id,
                qualitative_mechanism_1,
                resistance_mechanism_2_id,
                qualitative_mechanism_2,
                quantitative_resistance_mechanism,
                quantitative_mechanism
            }.ToLine(Constants.FieldDelimiter.ToString(), false, Constants.QuoteEscapeSequence);
            writer.WriteLine(line);
        }

        /// <summary>
        /// Raw inputs kept for the computed properties, which format or map them only when Save
        /// reads them.
        /// </summary>
        private readonly int _occurrenceNumber;
        private readonly string _qualitativeResistance;
        private readonly string _quantitativeResistance1;
        private readonly string _quantitativeResistance2;
        private readonly string _qualitativeMechanism1;
        private readonly string _qualitativeMechanism2;

        /// <summary>
        /// The id arguments go straight into their properties. The values that need mapping on
        /// output go into the readonly fields.
        /// </summary>
        private Resistance(string sampleId, string microorganismId, int occurrenceNumber, string antibioticId, string qualitativeResistance,
            string resistanceTestMethod1Id, string quantitativeResistance1,
            string resistanceTestMethod2Id, string quantitativeResistance2,
            string resistanceMechanism1Id, string qualitativeMechanism1,
            string resistanceMechanism2Id, string qualitativeMechanism2)
        {
            sample_id = sampleId;
            microorganism_id = microorganismId;
            _occurrenceNumber = occurrenceNumber;
            antibiotic_id = antibioticId;
            _qualitativeResistance = qualitativeResistance;
            resistance_test_method_1_id = resistanceTestMethod1Id;
            _quantitativeResistance1 = quantitativeResistance1;
            resistance_test_method_2_id = resistanceTestMethod2Id;
            _quantitativeResistance2 = quantitativeResistance2;
            resistance_mechanism_1_id = resistanceMechanism1Id;
            _qualitativeMechanism1 = qualitativeMechanism1;
            resistance_mechanism_2_id = resistanceMechanism2Id;
            _qualitativeMechanism2 = qualitativeMechanism2;
        }

        /// <summary>
        /// Clears the shared header flag and the cached drug grouping. The next Save then writes a
        /// header, and the next ProcessIsolate rebuilds the grouping from its own reader columns.
        /// </summary>
        public static void Reset()
        {
            EmptyFile = true;
            s_antibioticGroupings = null;
        }

        private const string FileNamePattern = "Resistance-{0}.dat";
        public static bool EmptyFile = true;
        /// <summary>
        /// Maps each drug code to the lab drugs whose columns appear in the readers, in descending
        /// TestMethod order. It is built on the first ProcessIsolate call after Reset.
        /// </summary>
        private static Dictionary<string, List<Drug>> s_antibioticGroupings;

        /// <summary>
        /// Writes one row per drug code that has any value in the current isolate's reader rows. It
        /// returns true if at least one row was written. readerDataFields maps reader column names
        /// to ordinals.
        /// </summary>
        public static bool ProcessIsolate(SQLiteDataReader measurementReader, SQLiteDataReader interpretationReader,
            Dictionary<string, int> readerDataFields, StreamWriter resistanceWriter,
            string sampleID, string microorgID, int occurrenceNum)
        {
            // The two mechanism ids double as column names. A non-blank id that is not a key of
            // readerDataFields throws KeyNotFoundException from the dictionary lookup below.
            var (resistanceMech1Id, resistanceMech2Id) = ResistanceMechanism.Read(measurementReader, readerDataFields);

            // A blank mechanism id leaves its value empty, which qualitative_mechanism_1 later
            // exports as an empty column.
            var quantitativeResistanceMech1 = !String.IsNullOrWhiteSpace(resistanceMech1Id)
                ? DatabaseHelper.NullSafeString(measurementReader[readerDataFields[resistanceMech1Id]])
                : String.Empty;
            var quantitativeResistanceMech2 = !String.IsNullOrWhiteSpace(resistanceMech2Id)
                ? DatabaseHelper.NullSafeString(measurementReader[readerDataFields[resistanceMech2Id]])
                : String.Empty;

            // The grouping is built only once, from the first call's columns, and then reused.
            // Every later call until Reset must use readers with the same drug columns.
            if (s_antibioticGroupings == null)
            {
                s_antibioticGroupings = new Dictionary<string, List<Drug>>();

                // Only reader columns that match a lab drug's complete code are kept, and the
                // first entry of Globals.s_labDrugs is always skipped. Intersect also drops
                // duplicate names. Sorting by TestMethod descending sets the order in which drugs
                // of one code are tried below.
                var drugsOrderedByTestCode = readerDataFields.Keys
                    .Intersect(Globals.s_labDrugs.Skip(1).Select(d => d.DrugCodeComplete))
                    .OrderByDescending(colName => Globals.s_labDrugs.Skip(1).First(d => colName == d.DrugCodeComplete).TestMethod);

                foreach (var antibioticTestName in drugsOrderedByTestCode)
                {
                    // When several lab drugs share a complete code, the first one after the
                    // skipped entry is used. Null codes compare as empty strings.
                    var drug = Globals.s_labDrugs.Skip(1).First(d => (d.DrugCodeComplete ?? "") == (antibioticTestName ?? ""));
                    // Drugs sharing a DrugCode collect into one list, so each code yields at most
                    // one output row.
                    if (s_antibioticGroupings.ContainsKey(drug.DrugCode))
                    {
                        s_antibioticGroupings[drug.DrugCode].Add(drug);
                    }
                    else
                        s_antibioticGroupings.Add(drug.DrugCode, new List<Drug> { drug });
                }
            }

            var recordAdded = false;
            // Rows are written in the dictionary's key order, one row per code that has a result.
            foreach (var abCode in s_antibioticGroupings.Keys)
            {
                var mqFoundCode = String.Empty;
                var mqQuantitativeResistance = String.Empty;
                var mqAbTestMethod = String.Empty;
                var mqInterpretation = String.Empty;

                var pcrFoundCode = String.Empty;
                var pcrQuantitativeResistance = String.Empty;
                var pcrAbTestMethod = String.Empty;
                var pcrInterpretation = String.Empty;

                // The MQ slot feeds the first test method columns and the PCR slot feeds the
                // second. Drugs with any other TestMethod are ignored.
                foreach (var drug in s_antibioticGroupings[abCode])
                {
                    switch (drug.TestMethod)
                    {
                        case Drug.TestCodes.MQ:
                            // Inside the switch, continue moves on to the next drug in the
                            // foreach. Once the MQ slot is filled, later MQ drugs are skipped.
                            if (!String.IsNullOrEmpty(mqFoundCode)) { continue; }
                            var mqR = DatabaseHelper.NullSafeString(measurementReader[drug.DrugCodeComplete]);
                            var mqI = DatabaseHelper.NullSafeString(interpretationReader[drug.DrugCodeComplete]);
                            // A drug with neither a measurement nor an interpretation is passed
                            // over, so a later drug of the same kind can still fill the slot.
                            if (String.IsNullOrWhiteSpace(mqR) && String.IsNullOrWhiteSpace(mqI)) { continue; }

                            mqFoundCode = abCode;
                            mqQuantitativeResistance = mqR;
                            mqInterpretation = mqI;

                            // The call is made only for its effects; nothing it returns is kept.
                            // The test method id that is kept comes from
                            // ResistanceTestMethod.Read.
                            Antibiotic.Read(drug.DrugCodeComplete);
                            mqAbTestMethod = ResistanceTestMethod.Read(drug.TestMethod);

                            break;
                        // PCR and MQCoNS drugs compete for the same second slot. Whichever of them
                        // comes first in the sorted list and has a value wins.
                        case Drug.TestCodes.PCR:
                        case Drug.TestCodes.MQCoNS:
                            if (!String.IsNullOrEmpty(pcrFoundCode)) { continue; }

                            var pcrR = DatabaseHelper.NullSafeString(measurementReader[drug.DrugCodeComplete]);
                            var pcrI = DatabaseHelper.NullSafeString(interpretationReader[drug.DrugCodeComplete]);
                            if (String.IsNullOrWhiteSpace(pcrR) && String.IsNullOrWhiteSpace(pcrI)) { continue; }

                            pcrFoundCode = abCode;
                            pcrQuantitativeResistance = pcrR;
                            pcrInterpretation = pcrI;

                            Antibiotic.Read(drug.DrugCodeComplete);
                            pcrAbTestMethod = ResistanceTestMethod.Read(drug.TestMethod);
                            break;
                    }

                    // Scanning stops as soon as both slots hold a result, because later drugs
                    // could not change the row.
                    if (!String.IsNullOrEmpty(mqFoundCode) && !String.IsNullOrEmpty(pcrFoundCode)) break;
                }

                // A code with no value in either slot produces no row at all.
                if (String.IsNullOrEmpty(mqFoundCode) && String.IsNullOrEmpty(pcrFoundCode)) continue;

                string qualitativeResistance;
                // The PCR interpretation wins over the MQ one. For example, if MQ reads
                // susceptible and PCR reads resistant, the row's sir column is "r". If both are
                // blank the column becomes "*" even when quantitative values exist.
                if (!String.IsNullOrWhiteSpace(pcrInterpretation))
                {
                    qualitativeResistance = pcrInterpretation;
                }
                else
                {
                    qualitativeResistance = !String.IsNullOrWhiteSpace(mqInterpretation) ? mqInterpretation : String.Empty;
                }

                // Each row is written as soon as its code is processed, not collected first. A
                // write failure partway through leaves earlier rows already in the file.
                new Resistance(sampleID, microorgID, occurrenceNum, abCode, qualitativeResistance,
                    mqAbTestMethod, mqQuantitativeResistance,
                    pcrAbTestMethod, pcrQuantitativeResistance,
                    resistanceMech1Id, quantitativeResistanceMech1,
                    resistanceMech2Id, quantitativeResistanceMech2).Save(resistanceWriter);
                if (!recordAdded)
                    recordAdded = true;
            }

            // False means no drug code had any value for this isolate.
            return recordAdded;
        }

        /// <summary>
        /// Opens the resistance output file through the shared generator. It passes a file name
        /// pattern with one placeholder and the planned delivery date for the generator to use.
        /// </summary>
        public static StreamWriter GetSharedWriter(string outputFilePath, DateTime plannedDeliveryDate)
        {
            return Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate);
        }
    }
}
