/*
 * Turns one SQLite result row per isolate into a delimited sample record and writes it to a shared
 * sample file. ProcessIsolate is the entry point. It needs a non-blank specimen number and lets
 * SampleMicroorganism write the microorganism and resistance output first. It then derives an age
 * band or animal id, builds a Sample whose constructor copies and truncates reader columns, and
 * renders it with GenerateThisLine, where getter properties normalize raw codes, flags and dates.
 * Static state spans all calls: EmptyFile makes Save emit the header once, s_exportedSamples
 * suppresses identical lines and the hasher replaces patient ids, so Reset must run before a new
 * output file or its header is skipped and earlier lines stay suppressed.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Text.RegularExpressions;

using TorroTec;

using static CALNEVIO.Library;

namespace CALNEVIO.GARRARIX
{
    /// <summary>
    /// Each instance holds one row's values and lives only long enough to be rendered and possibly
    /// saved; the constructor is private and the shown code creates instances only inside
    /// ProcessIsolate.
    /// </summary>
    internal class Sample
    {
        #region fields


        /// <summary>
        /// Hashes patient ids in the constructor. It is built from the laboratory's configured
        /// secret word, and Reset builds a new one, so a secret word changed since the last Reset
        /// is read again for the next export.
        /// </summary>
        private static Hashing s_garrarixHasher = new Hashing(Globals.Laboratory.EncryptionSettings.SecretWord);

        /// <summary>
        /// True until Save writes the header. Being static, it is shared by every instance and
        /// every writer until Reset sets it back to true.
        /// </summary>
        public static bool EmptyFile = true;

        /// <summary>
        /// Holds every rendered line already written, so repeated calls whose rows render
        /// identically produce one sample line. The comparer ignores case, so two lines that differ
        /// only in letter case count as the same and only the first is written.
        /// </summary>
        private static readonly HashSet<string> s_exportedSamples = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);


        /// <summary>
        /// Passed to Library.OutputFileStreamGenerator by GetSharedWriter together with the output
        /// path and the planned delivery date.
        /// </summary>
        private const string FileNamePattern = "Sample-{0}.dat";

        private string sample_id { get; set; }

        private string branch_acronym { get; set; }

        private string branch_zip { get; set; }

        private string patient_id { get; set; }

        private string age_group_Or_animal_id { get; set; }

        /// <summary>
        /// Only the four codes m, f, mc and fc survive; anything else, including null from a
        /// missing column, becomes empty. The constructor truncates the source to 2 characters and
        /// lowercases it, so a source value "MC" exports as "mc".
        /// </summary>
        private string sex => _sex switch {
        "m" or "f" or "mc" or "fc" => _sex,
        _ => string.Empty,
    };


        private string zip_code { get; set; }

        /// <summary>
        /// Maps "+" to true and "-" to false, both formatted by OutputValueTypes.BooleanValue;
        /// blank or any other code yields empty. The constructor truncates the source to one
        /// character first, so "+x" still maps to true.
        /// </summary>
        private string cystic_fibrosis => string.IsNullOrWhiteSpace(_cysticFibrosis)
? string.Empty
: _cysticFibrosis switch {
    "+" => OutputValueTypes.BooleanValue(true),
    "-" => OutputValueTypes.BooleanValue(false),
    _ => string.Empty,
};

        /// <summary>
        /// An unset DateTime field is DateTime.MinValue, so a missing column, or a cell that
        /// NullSafeDate turns into MinValue, exports as empty rather than as a year-one date.
        /// </summary>
        private string hospitalization_date => _hospitalizationDate.NullSafeDate() == DateTime.MinValue ? string.Empty : _hospitalizationDate.ToInvarientString(Constants.DateFormatString);

        private string case_number { get; set; }

        private string sampling_date => _samplingDate.NullSafeDate() == DateTime.MinValue ? string.Empty : _samplingDate.ToInvarientString(Constants.DateFormatString);

        /// <summary>
        /// Falls back to the already rendered sampling date when no arrival date is known, so the
        /// column is empty only when both dates are missing.
        /// </summary>
        private string arrival_date => _arrivalDate.NullSafeDate() == DateTime.MinValue ? sampling_date : _arrivalDate.ToInvarientString(Constants.DateFormatString);

        private string sample_location_id { get; set; }

        /// <summary>
        /// Only lowercase "y" and "n" are recognized, because the constructor stores this value
        /// without lowercasing or truncating; "Y" or "yes" export as empty.
        /// </summary>
        private string is_foreign => string.IsNullOrWhiteSpace(_isForeign)
           ? string.Empty
           : _isForeign switch {
               "y" => OutputValueTypes.BooleanValue(true),
               "n" => OutputValueTypes.BooleanValue(false),
               _ => string.Empty,
           };

        private string country_code { get; set; }

        /// <summary>
        /// Unlike the yes/no flags, a blank or unrecognized provider type defaults to "W" instead
        /// of empty. The constructor lowercases the source, so "LTF" and "ltf" both give "LTF",
        /// while "ltfx" gives "W".
        /// </summary>
        private string provider_type => string.IsNullOrWhiteSpace(_providerType)
            ? "W"
            : _providerType switch {
                "sp" => "SP",
                "ltf" => "LTF",
                "w" => "W",
                _ => "W",
            };

        private string ZSR_number { get; set; }

        private string provider_name { get; set; }

        private string provider_first_name { get; set; }

        private string provider_title { get; set; }

        private string provider_address { get; set; }

        private string provider_zip_code { get; set; }

        /// <summary>
        /// Depends on the normalized provider_type: the facility type is exported only for "LTF"
        /// rows and blanked otherwise, even when the column holds a value.
        /// </summary>
        private string facility_type => provider_type == "LTF" ? _facilityType : string.Empty;

        /// <summary>
        /// Exported only when provider_type is "W", which includes the blank and unknown cases that
        /// default to "W"; "SP" and "LTF" rows get an empty ward.
        /// </summary>
        private string ward_id => provider_type == "W" ? _wardId : string.Empty;

        private string leukocytes { get; set; }

        private string epithelial_cells { get; set; }

        /// <summary>
        /// Same exact, case-sensitive "y"/"n" mapping as is_foreign; the constructor stores the
        /// value unchanged.
        /// </summary>
        private string is_screening => string.IsNullOrWhiteSpace(_isScreening)
              ? string.Empty
              : _isScreening switch {
                  "y" => OutputValueTypes.BooleanValue(true),
                  "n" => OutputValueTypes.BooleanValue(false),
                  _ => string.Empty,
              };


        private string is_reference => string.IsNullOrWhiteSpace(_isReference)
                ? string.Empty
                : _isReference switch {
                    "y" => OutputValueTypes.BooleanValue(true),
                    "n" => OutputValueTypes.BooleanValue(false),
                    _ => string.Empty,
                };


        /// <summary>
        /// Any non-blank value is handed to OutputValueTypes.QuantityValue for formatting; blank or
        /// missing gives empty.
        /// </summary>
        private string time_to_positivity => string.IsNullOrWhiteSpace(_timeToPositivity)
                        ? string.Empty
                        : OutputValueTypes.QuantityValue(_timeToPositivity);
        #endregion

        #region private members

        /// <summary>
        /// Raw source values behind the computed properties above. They are set only in the
        /// constructor and stay null, or DateTime.MinValue for the dates, when readerDataFields has
        /// no entry for the column.
        /// </summary>
        private readonly string _sex;
        private readonly string _cysticFibrosis;
        private readonly DateTime _hospitalizationDate;
        private readonly DateTime _samplingDate;
        private readonly DateTime _arrivalDate;
        private readonly string _isForeign;
        private readonly string _providerType;
        private readonly string _facilityType;
        private readonly string _wardId;
        private readonly string _isScreening;
        private readonly string _isReference;
        private readonly string _timeToPositivity;

        /// <summary>
        /// Writes the header before the first record after a Reset, then the record itself. The
        /// header names must stay in the same order as the array in GenerateThisLine, since nothing
        /// else ties a name to its value.
        /// </summary>
        private void Save(string thisLine, StreamWriter writer)
        {
            if (EmptyFile)
            {
                // Cleared before the header is written, so a later call, even with a different
                // writer, gets no header until Reset sets the flag again.
                EmptyFile = false;
                // Header names come from each DataFields entry's Export_Name and are joined with
                // the same delimiter and quote escape sequence as the data lines.
                string headerLine = new[]
                {
                    DataFields.sample_id.Export_Name,
                    DataFields.branch_acronym.Export_Name,
                    DataFields.branch_zip.Export_Name,
                    DataFields.patient_id.Export_Name,
                    DataFields.age_group_Or_animal_id.Export_Name,
                    DataFields.sex.Export_Name,
                    DataFields.zip_code.Export_Name,
                    DataFields.cystic_fibrosis.Export_Name,
                    DataFields.hospitalization_date.Export_Name,

                    DataFields.case_number.Export_Name,
                    DataFields.sampling_date.Export_Name,
                    DataFields.arrival_date.Export_Name,
                    DataFields.sample_location_id.Export_Name,
                    DataFields.is_foreign.Export_Name,
                    DataFields.country_code.Export_Name,
                    DataFields.provider_type.Export_Name,
                    DataFields.ZSR_number.Export_Name,
                    DataFields.provider_name.Export_Name,
                    DataFields.provider_first_name.Export_Name,
                    DataFields.provider_title.Export_Name,


                    DataFields.provider_address.Export_Name,
                    DataFields.provider_zip_code.Export_Name,
                    DataFields.facility_type.Export_Name,
                    DataFields.ward_id.Export_Name,

                    DataFields.leukocytes.Export_Name,
                    DataFields.epithelial_cells.Export_Name,
                    DataFields.is_screening.Export_Name,
                    DataFields.is_reference.Export_Name,
                    DataFields.time_to_positivity.Export_Name

                }.ToLine(Constants.FieldDelimiter.ToString(), false, Constants.QuoteEscapeSequence);
                writer.WriteLine(headerLine);
            }

            writer.WriteLine(thisLine);
        }

        /// <summary>
        /// Renders 29 columns in header order. The computed properties apply their normalization
        /// here, so rows with equal raw input render equal text, which the duplicate check in
        /// ProcessIsolate relies on.
        /// </summary>
        private string GenerateThisLine(bool humanExport)
        {
            var thisLine = new string[]
                {
                    sample_id,
                    branch_acronym,
                    branch_zip,
                    patient_id,
                    age_group_Or_animal_id,
                    sex,
                    zip_code,
                    cystic_fibrosis,
                    hospitalization_date,
                    case_number,
                    sampling_date,
                    arrival_date,
                    sample_location_id,
                    is_foreign,
                    country_code,
                    provider_type,
                    ZSR_number,
                    provider_name,
                    provider_first_name,
                    provider_title,
                    provider_address,
                    provider_zip_code,
                    facility_type,
                    ward_id,
                    leukocytes,
                    epithelial_cells,
                    is_screening,
                    is_reference,
                    time_to_positivity

                }.ToLine(Constants.FieldDelimiter.ToString(), false, Constants.QuoteEscapeSequence);
            return thisLine;
        }

        /// <summary>
        /// Reads each optional column only when readerDataFields has an index for its source name;
        /// an absent column leaves the member null. Cells are read by that index, converted with
        /// NullSafeString and cut to the entry's MaxLength. Fields with a computed property go into
        /// the underscore members, so their normalization happens at render time.
        /// </summary>
        private Sample(string sampleId, string ageGroupOrAnimalID, string sampleLocationID, SQLiteDataReader measurementReader, Dictionary<string, int> readerDataFields)
        {
            sample_id = sampleId;
            age_group_Or_animal_id = ageGroupOrAnimalID;
            sample_location_id = sampleLocationID;

            // df is reused for each field, so each block takes the source name and the length
            // limit from the same map entry.
            var df = DataFields.branch_acronym;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) branch_acronym = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.branch_zip;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) branch_zip = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.patient_id;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name))
            {
                var rawId = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString();
                // The raw patient id is never stored; only the hash from s_garrarixHasher goes
                // into the record, so the entry's MaxLength is not applied here.
                patient_id = s_garrarixHasher.HashString(rawId, 20, '0', false, true);
            }

            df = DataFields.sex;
            // Lowercased after truncation so the sex property can match m, f, mc and fc.
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _sex = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength).ToLowerInvariant();

            df = DataFields.zip_code;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) zip_code = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.cystic_fibrosis;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _cysticFibrosis = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.hospitalization_date;
            // Dates are not truncated; NullSafeDate converts the cell, and the date properties
            // treat DateTime.MinValue as missing.
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _hospitalizationDate = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeDate();

            df = DataFields.case_number;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) case_number = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.sampling_date;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _samplingDate = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeDate();

            df = DataFields.arrival_date;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _arrivalDate = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeDate();

            df = DataFields.is_foreign;
            // Stored as-is, without truncation or lowercasing, as are the screening and reference
            // flags below; their properties match only exact "y" or "n".
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _isForeign = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString();

            df = DataFields.country_code;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) country_code = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.provider_type;
            // Lowercased for the provider_type switch but not truncated, so a longer code falls to
            // the default "W".
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _providerType = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().ToLowerInvariant();

            df = DataFields.ZSR_number;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) ZSR_number = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.provider_name;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) provider_name = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.provider_first_name;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) provider_first_name = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.provider_title;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) provider_title = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.provider_address;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) provider_address = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.provider_zip_code;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) provider_zip_code = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.facility_type;
            // Stored raw here; facility_type decides at render time whether it is exported.
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _facilityType = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.ward_id;
            // Stored raw; ward_id exports it only for provider type "W".
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _wardId = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.leukocytes;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) leukocytes = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.epithelial_cells;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) epithelial_cells = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString().Truncate(df.MaxLength);

            df = DataFields.is_screening;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _isScreening = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString();

            df = DataFields.is_reference;
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _isReference = ((SQLiteDataReader)measurementReader)[readerDataFields[DataFields.is_reference.CALNEVIO_Name]].NullSafeString();

            df = DataFields.time_to_positivity;
            // Left unformatted and untruncated; time_to_positivity formats it.
            if (readerDataFields.ContainsKey(df.CALNEVIO_Name)) _timeToPositivity = ((SQLiteDataReader)measurementReader)[readerDataFields[df.CALNEVIO_Name]].NullSafeString();
        }

        #endregion

        #region static functions

        /// <summary>
        /// Matches a run of digits followed by one unit letter d, w, m or y at the end, in any
        /// case. The lookbehind anchored at ^ requires the whole prefix to be digits, so "12y"
        /// matches but "1.5y", "-3m" or a bare "y" do not.
        /// </summary>
        static readonly Regex s_ageSuffixRegex = new Regex(@"(?<=^\d+)[dwmy]$", RegexOptions.IgnoreCase | RegexOptions.Compiled);
        /// <summary>
        /// Converts a raw age text into an age-band string, or empty when the value cannot be read
        /// or falls outside 0 to 130 years.
        /// </summary>
        private static string GetAgeGroupFromAge(string rawAgeValue)
        {
            // Trimmed first so surrounding spaces neither block the regex match nor the plain
            // number parse.
            rawAgeValue = rawAgeValue.Trim();
            if (string.IsNullOrWhiteSpace(rawAgeValue))
                return string.Empty;

            int years = 0;

            // Suffixed values become whole years by integer division: "730d" gives 2, "18m" gives
            // 1, "100w" gives 1, "364d" gives 0. Values without a suffix go through
            // TryToInvariantInt, and non-numeric text returns empty.
            if (s_ageSuffixRegex.IsMatch(rawAgeValue))
            {
                var suffix = s_ageSuffixRegex.Match(rawAgeValue).Value.ToLowerInvariant();
                // The number part is the text before the suffix; the regex already guarantees it
                // is all digits.
                int units = rawAgeValue.Substring(0, rawAgeValue.Length - suffix.Length).ToInvariantInt();
                switch (suffix)
                {
                    case "d":
                        years = units / 365;
                        break;
                    case "w":
                        years = units / 52;
                        break;
                    case "m":
                        years = units / 12;
                        break;
                    case "y":
                        years = units;
                        break;
                    default:
                        break;
                }
            }
            else if (!rawAgeValue.TryToInvariantInt(out years))
                return string.Empty;

            // Rejects negative plain numbers such as "-5" and anything above 130 years.
            if (years < 0 || years > 130)
                return string.Empty;

            // Bands: 0 and 1 give "0", 2 to 4 give "2", and from 5 on the age is floored to a
            // multiple of 5, so 37 gives "35", 9 gives "5" and 130 gives "130".
            if (years <= 1)
                return "0";
            else if (years <= 4)
                return "2";
            else
                return (years - (years % 5)).ToInvariant();
        }
        /// <summary>
        /// Restores per-export state: the next Save writes a header again, previously written lines
        /// are no longer suppressed, and the hasher reads the current secret word.
        /// </summary>
        public static void Reset()
        {
            EmptyFile = true;
            s_exportedSamples.Clear();
            s_garrarixHasher = new Hashing(Globals.Laboratory.EncryptionSettings.SecretWord);
        }

        /// <summary>
        /// Returns false, writing no sample line, when the specimen number column is missing or
        /// blank or when SampleMicroorganism.ProcessIsolate returns false. Returns true once the
        /// sample line has been written or was already written earlier.
        /// </summary>
        public static bool ProcessIsolate(SQLiteDataReader measurementReader,
                                            SQLiteDataReader interpretationReader,
                                            Dictionary<string, int> readerDataFields,
                                            StreamWriter sampleWriter,
                                            StreamWriter sampleMicroorgWriter,
                                            StreamWriter resistanceWriter,
                                            bool humanExport,
                                            bool includeBacteremia,
                                            bool includeCDiff)
        {
            if (readerDataFields.ContainsKey(CommonFields.Specimen.SpecimenNumber))
            {
                // Reads the specimen number by column name, while the constructor reads the other
                // columns by the index stored in readerDataFields.
                var sampleId = ((SQLiteDataReader)measurementReader)[CommonFields.Specimen.SpecimenNumber].NullSafeString();
                if (!string.IsNullOrWhiteSpace(sampleId))
                {
                    var sampleLocationID = SampleLocation.Read(measurementReader, readerDataFields);
                    // Microorganism and resistance rows are handled before the sample row; when
                    // that step returns false, the sample is skipped for this call.
                    if (!SampleMicroorganism.ProcessIsolate(measurementReader,
                                                            interpretationReader,
                                                            readerDataFields,
                                                            sampleMicroorgWriter,
                                                            resistanceWriter,
                                                            sampleId,
                                                            sampleLocationID,
                                                            includeBacteremia,
                                                            includeCDiff))
                        return false;

                    string ageGroupOrAnimalID = String.Empty;
                    // Human exports fill the column with an age band from GetAgeGroupFromAge, or
                    // leave it empty when there is no age column; other exports put the value from
                    // Animal.Read into the same column.
                    if (humanExport)
                    {
                        if (readerDataFields.ContainsKey(CommonFields.Origin.Age))
                        {
                            ageGroupOrAnimalID = ((SQLiteDataReader)measurementReader)[CommonFields.Origin.Age].NullSafeString();
                            ageGroupOrAnimalID = GetAgeGroupFromAge(ageGroupOrAnimalID);
                        }
                    }
                    else
                        ageGroupOrAnimalID = Animal.Read(measurementReader, readerDataFields);

                    var newInstance = new Sample(sampleId, ageGroupOrAnimalID, sampleLocationID, measurementReader, readerDataFields);

                    // The rendered text is also the duplicate key, so a difference in any single
                    // column produces a separate row.
                    var thisLine = newInstance.GenerateThisLine(humanExport);
                    if (!s_exportedSamples.Contains(thisLine))
                    {
                        // Written before being recorded, so if the write throws the line is not
                        // marked as exported.
                        newInstance.Save(thisLine, sampleWriter);
                        s_exportedSamples.Add(thisLine);
                    }
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Opens the sample output file through Library.OutputFileStreamGenerator, using this
        /// class's file name pattern.
        /// </summary>
        public static StreamWriter GetSharedWriter(string outputFilePath, DateTime plannedDeliveryDate)
        {
            return Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate);
        }

        #endregion

        #region data fields

        /// <summary>
        /// Each entry pairs a source column name, which the constructor uses as the key into
        /// readerDataFields, with the Export_Name written in the header and the MaxLength passed to
        /// Truncate. Entries with an empty source name, sample_id, age_group_Or_animal_id and
        /// sample_location_id, are never looked up; ProcessIsolate supplies their values.
        /// </summary>
        public class DataFields
        {
            public static ExportDataFieldMap sample_id { get; private set; } = new ExportDataFieldMap(string.Empty, "SM-id", 30, "", "", "", "");

            public static ExportDataFieldMap branch_acronym { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Institution, "branch", 30, "", "", "", "");

            public static ExportDataFieldMap branch_zip { get; private set; } = new ExportDataFieldMap("ANR_BRZIP", "branch-zip", 10, "", "", "", "");

            /// <summary>
            /// Its MaxLength of 80 is not applied, because the constructor stores a hash instead of
            /// the truncated value.
            /// </summary>
            public static ExportDataFieldMap patient_id { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.PatientID, "PAT-id", 80, "", "", "", "");

            /// <summary>
            /// Named "age-group" even for non-human exports, where the column carries the value
            /// from Animal.Read; its MaxLength is not applied.
            /// </summary>
            public static ExportDataFieldMap age_group_Or_animal_id { get; private set; } = new ExportDataFieldMap(string.Empty, "age-group", 1, "", "", "", "");

            public static ExportDataFieldMap sex { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.Sex, "sex", 2, "", "", "", "");

            public static ExportDataFieldMap zip_code { get; private set; } = new ExportDataFieldMap(CommonFields.Location.ZipCode, "zip", 10, "", "", "", "");

            public static ExportDataFieldMap cystic_fibrosis { get; private set; } = new ExportDataFieldMap(CommonFields.Disease.CysticFibrosis, "cysfib", 1, "", "", "", "");

            /// <summary>
            /// The date entries' MaxLength of 1 is never applied, since the constructor does not
            /// truncate dates.
            /// </summary>
            public static ExportDataFieldMap hospitalization_date { get; private set; } = new ExportDataFieldMap(CommonFields.Location.DateOfAdmission, "hospdate", 1, "", "", "", "");

            public static ExportDataFieldMap case_number { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.CaseNumber, "case-no", 80, "", "", "", "");

            public static ExportDataFieldMap sampling_date { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenDate, "sampdate", 1, "", "", "", "");

            public static ExportDataFieldMap arrival_date { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.DateReceived, "arrivdate", 1, "", "", "", "");

            public static ExportDataFieldMap sample_location_id { get; private set; } = new ExportDataFieldMap(string.Empty, "SMLOC-id", 50, "", "", "", "");

            public static ExportDataFieldMap is_foreign { get; private set; } = new ExportDataFieldMap("ANR_FORGN", "foreign", 1, "", "", "", "");

            public static ExportDataFieldMap country_code { get; private set; } = new ExportDataFieldMap("ANR_FR_CNT", "country", 3, "", "", "", "");

            /// <summary>
            /// MaxLength 3 is not applied; the constructor lowercases the provider type but does
            /// not truncate it.
            /// </summary>
            public static ExportDataFieldMap provider_type { get; private set; } = new ExportDataFieldMap(CommonFields.Location.HealthcareFacilityType, "provtype", 3, "", "", "", "");

            public static ExportDataFieldMap ZSR_number { get; private set; } = new ExportDataFieldMap("ORDMD_CODE", "zsr", 20, "", "", "", "");

            public static ExportDataFieldMap provider_name { get; private set; } = new ExportDataFieldMap("O_MD_LAST", "provname", 40, "", "", "", "");

            public static ExportDataFieldMap provider_first_name { get; private set; } = new ExportDataFieldMap("O_MD_FIRST", "provfirst", 30, "", "", "", "");

            public static ExportDataFieldMap provider_title { get; private set; } = new ExportDataFieldMap("O_MD_TITLE", "provtitle", 30, "", "", "", "");

            public static ExportDataFieldMap provider_address { get; private set; } = new ExportDataFieldMap("O_MD_ADDR", "provaddr", 255, "", "", "", "");

            public static ExportDataFieldMap provider_zip_code { get; private set; } = new ExportDataFieldMap("O_MD_ZIP", "provzip", 10, "", "", "", "");

            public static ExportDataFieldMap facility_type { get; private set; } = new ExportDataFieldMap("ANR_LTCTP", "factype", 2, "", "", "", "");

            public static ExportDataFieldMap ward_id { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Ward, "ward-id", 50, "", "", "", "");

            public static ExportDataFieldMap leukocytes { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Leukocyte, "leuko", 255, "", "", "", "");

            public static ExportDataFieldMap epithelial_cells { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Epithelial, "epi", 255, "", "", "", "");

            public static ExportDataFieldMap is_screening { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.IsScreeningSample, "screening", 1, "", "", "", "");

            public static ExportDataFieldMap is_reference { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.IsReferenceLabSample, "reference", 1, "", "", "", "");

            /// <summary>
            /// Not truncated; the raw value goes to OutputValueTypes.QuantityValue at render time.
            /// </summary>
            public static ExportDataFieldMap time_to_positivity { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.TimeToPositivity, "timetopos", 1, "", "", "", "");
        }

        #endregion
    }
}
