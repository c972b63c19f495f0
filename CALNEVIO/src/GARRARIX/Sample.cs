/*
 * Builds one delimited row per specimen from the columns of a SQLite reader and appends it to a
 * sample output file, writing a header row before the first row after each Reset. ProcessIsolate
 * is the entry point: it needs a non-blank specimen number, reads the sample location, passes the
 * isolate to SampleMicroorganism.ProcessIsolate, and only when that returns true builds a Sample,
 * derives an age group (human export) or animal ID, renders the row and writes it unless an
 * identical row was already written. The header flag, the set of written rows and the patient-ID
 * hasher are static, so they are shared by every call until Reset clears them. Property getters
 * turn raw column values into export values: coded flags become boolean output, dates get a fixed
 * format, and the provider type (SP, LTF or W) decides which provider and ward fields are filled.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Text.RegularExpressions;

using Microsoft.VisualBasic;

using TorroTec;

namespace CALNEVIO.GARRARIX
{
    internal class Sample
    {
        /// <summary>
        /// Hashes patient IDs so the raw ID is not written to the row; it is keyed with the
        /// configured secret word, and Reset rebuilds it from the current setting.
        /// </summary>
        private static Hashing s_garrarixHasher = new Hashing(Globals.Laboratory.EncryptionSettings.SecretWord);

        /// <summary>
        /// Stays true until Save writes the header row; it is static, so one header is written per
        /// Reset no matter which writer Save receives.
        /// </summary>
        public static bool EmptyFile = true;
        /// <summary>
        /// Holds every rendered row already written since the last Reset; the comparer ignores
        /// case, so two rows that differ only in letter case count as duplicates and only the first
        /// is written.
        /// </summary>
        private static readonly HashSet<string> s_exportedSamples = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
        /// <summary>
        /// Matches one trailing d, w, m or y only when everything before it is digits, e.g. "36m"
        /// matches "m" and "36M" matches "M", while "3.5y" and "m36" do not match and fall through
        /// to plain integer parsing.
        /// </summary>
        private static Regex s_ageSuffixRegex = new Regex(@"(?<=^\d+)[dwmy]$", RegexOptions.Compiled | RegexOptions.IgnoreCase);

        /// <summary>
        /// Each map pairs a source column name (CALNEVIO_Name), an export header name and a maximum
        /// length; the empty source names mark values passed to the constructor instead of read
        /// from the reader. The length limits a value only where the constructor calls Truncate, so
        /// the dates, the y/n flags, provider type and time to positivity are not cut to it.
        /// </summary>
        public class DataFields
        {
            public static ExportDataFieldMap sample_id { get; private set; } = new ExportDataFieldMap(string.Empty, "SM-id", 30);
            public static ExportDataFieldMap branch_acronym { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Institution, "branch", 30);
            public static ExportDataFieldMap branch_zip { get; private set; } = new ExportDataFieldMap("ANR_BRZIP", "branch-zip", 10);
            public static ExportDataFieldMap patient_id { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.PatientID, "PAT-id", 80);
            public static ExportDataFieldMap age_group_Or_animal_id { get; private set; } = new ExportDataFieldMap(string.Empty, "age-group", 1);
            public static ExportDataFieldMap sex { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.Sex, "sex", 2);
            public static ExportDataFieldMap zip_code { get; private set; } = new ExportDataFieldMap(CommonFields.Location.ZipCode, "zip", 10);
            public static ExportDataFieldMap cystic_fibrosis { get; private set; } = new ExportDataFieldMap(CommonFields.Disease.CysticFibrosis, "cysfib", 1);
            public static ExportDataFieldMap hospitalization_date { get; private set; } = new ExportDataFieldMap(CommonFields.Location.DateOfAdmission, "hospdate", 1);
            public static ExportDataFieldMap case_number { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.CaseNumber, "case-no", 80);
            public static ExportDataFieldMap sampling_date { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenDate, "sampdate", 1);
            public static ExportDataFieldMap arrival_date { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.DateReceived, "arrivdate", 1);
            public static ExportDataFieldMap sample_location_id { get; private set; } = new ExportDataFieldMap(string.Empty, "SMLOC-id", 50);
            public static ExportDataFieldMap is_foreign { get; private set; } = new ExportDataFieldMap("ANR_FORGN", "foreign", 1);
            public static ExportDataFieldMap country_code { get; private set; } = new ExportDataFieldMap("ANR_FR_CNT", "country", 3);
            public static ExportDataFieldMap provider_type { get; private set; } = new ExportDataFieldMap(CommonFields.Location.WardType, "provtype", 3);
            public static ExportDataFieldMap ZSR_number { get; private set; } = new ExportDataFieldMap("ORDMD_CODE", "zsr", 20);
            public static ExportDataFieldMap provider_name { get; private set; } = new ExportDataFieldMap("O_MD_LAST", "provname", 40);
            public static ExportDataFieldMap provider_first_name { get; private set; } = new ExportDataFieldMap("O_MD_FIRST", "provfirst", 30);
            public static ExportDataFieldMap provider_title { get; private set; } = new ExportDataFieldMap("O_MD_TITLE", "provtitle", 30);
            public static ExportDataFieldMap provider_address { get; private set; } = new ExportDataFieldMap("O_MD_ADDR", "provaddr", 255);
            public static ExportDataFieldMap provider_zip_code { get; private set; } = new ExportDataFieldMap("O_MD_ZIP", "provzip", 10);
            public static ExportDataFieldMap facility_type { get; private set; } = new ExportDataFieldMap("ANR_LTCTP", "factype", 2);
            public static ExportDataFieldMap ward_id { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Ward, "ward-id", 50);
            public static ExportDataFieldMap leukocytes { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Leukocyte, "leuko", 255);
            public static ExportDataFieldMap epithelial_cells { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Epithelial, "epi", 255);
            public static ExportDataFieldMap is_screening { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.IsScreeningSample, "screening", 1);
            public static ExportDataFieldMap is_reference { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.IsReferenceLabSample, "reference", 1);
            public static ExportDataFieldMap time_to_positivity { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.TimeToPositivity, "timetopos", 1);
        }

        /// <summary>
        /// Plain values are set once in the constructor and written as they are; values that need
        /// mapping live in the underscore fields at the end of the class.
        /// </summary>
        private string sample_id { get; set; }
        private string branch_acronym { get; set; }
        private string branch_zip { get; set; }
        private string patient_id { get; set; }
        private string age_group_Or_animal_id { get; set; }

        /// <summary>
        /// Passes through only "m", "f", "mc" or "fc" and blanks anything else, including a null
        /// when the column is absent; the constructor cuts to two characters and lowercases first,
        /// so "FC" gives "fc" but "Male" becomes "ma" and is blanked.
        /// </summary>
        private string sex
        {
            get
            {
                switch (_sex ?? "")
                {
                    case "m":
                    case "f":
                    case "mc":
                    case "fc":
                        return _sex;
                    default:
                        return string.Empty;
                }
            }
        }

        private string zip_code { get; set; }

        /// <summary>
        /// Maps "+" to the true boolean value and "-" to false; any other text gives an empty
        /// field. The constructor cuts the raw value to one character, so "+x" also counts as true.
        /// </summary>
        private string cystic_fibrosis
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_cysticFibrosis))
                {
                    switch (_cysticFibrosis ?? "")
                    {
                        case "+":
                            return OutputValueTypes.BooleanValue(true);
                        case "-":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// DateTime.MinValue means "no date": an absent column leaves the field at its default,
        /// which equals MinValue, so the export field is empty.
        /// </summary>
        private string hospitalization_date
        {
            get
            {
                if (_hospitalizationDate.NullSafeDate() == DateTime.MinValue)
                {
                    return string.Empty;
                }
                else
                {
                    return _hospitalizationDate.ToInvarientString(Constants.DateFormatString);
                }
            }
        }
        private string case_number { get; set; }

        /// <summary>
        /// Same missing-date rule as the admission date; arrival_date also reuses this value.
        /// </summary>
        private string sampling_date
        {
            get
            {
                if (_samplingDate.NullSafeDate() == DateTime.MinValue)
                {
                    return string.Empty;
                }
                else
                {
                    return _samplingDate.ToInvarientString(Constants.DateFormatString);
                }
            }
        }
        /// <summary>
        /// A missing arrival date falls back to the sampling date, so the field is empty only when
        /// both dates are missing.
        /// </summary>
        private string arrival_date
        {
            get
            {
                if (_arrivalDate.NullSafeDate() == DateTime.MinValue)
                {
                    return sampling_date;
                }
                else
                {
                    return _arrivalDate.ToInvarientString(Constants.DateFormatString);
                }
            }
        }
        private string sample_location_id { get; set; }

        /// <summary>
        /// Compares "y" and "n" exactly; the constructor does not lowercase this value, so "Y" or
        /// "yes" produce an empty field.
        /// </summary>
        private string is_foreign
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_isForeign))
                {
                    switch (_isForeign ?? "")
                    {
                        case "y":
                            return OutputValueTypes.BooleanValue(true);
                        case "n":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }

                return string.Empty;
            }
        }

        private string country_code { get; set; }

        /*
            'out': 'SP',    // (Single Practitioner) patients in outpatient care and patients in homecare
            'nur': 'LTF',   // (Long-Term Facility) patients in nursing homes and other long-term care facilities
            '*':   'W',     // (Ward) patients in hospitals, university hospitals, laboratories, university, military, veterinary or food-investigating institutions or generally no patients
         */
        private string provider_type
        {
            // The constructor lowercases the raw type, so "OUT" and "Hom" both give "SP"; "nur"
            // gives "LTF", and any other value, blank or absent column gives "W". The provider,
            // facility and ward getters below call this each time to choose which fields to fill.
            get
            {
                if (!string.IsNullOrWhiteSpace(_provider_type))
                {
                    switch (_provider_type ?? "")
                    {
                        case "out":
                        case "hom":
                            return "SP";
                        case "nur":
                            return "LTF";
                        default:
                            return "W";
                    }
                }
                return "W";
            }
        }

        private string ZSR_number { get; set; }

        /// <summary>
        /// Emitted for SP and LTF providers only; for a ward ("W") the name is always blank.
        /// </summary>
        private string provider_name
        {
            get
            {
                if (provider_type != "W" && !string.IsNullOrWhiteSpace(_provider_name))
                {
                    return _provider_name;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Unlike the other provider fields, the first name is kept only for single practitioners
        /// ("SP"); long-term facilities get an empty field.
        /// </summary>
        private string provider_first_name
        {
            get
            {
                if (provider_type == "SP" && !string.IsNullOrWhiteSpace(_provider_first_name))
                {
                    return _provider_first_name;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Emitted only when the provider type is not "W", matching the name rule above.
        /// </summary>
        private string provider_title
        {
            get
            {
                if (provider_type != "W" && !string.IsNullOrWhiteSpace(_provider_title))
                {
                    return _provider_title;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Emitted only when the provider type is not "W"; the constructor already cut it to 255
        /// characters.
        /// </summary>
        private string provider_address
        {
            get
            {
                if (provider_type != "W" && !string.IsNullOrWhiteSpace(_provider_address))
                {
                    return _provider_address;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Emitted only when the provider type is not "W".
        /// </summary>
        private string provider_zip_code
        {
            get
            {
                if (provider_type != "W" && !string.IsNullOrWhiteSpace(_provider_zip_code))
                {
                    return _provider_zip_code;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Only long-term facilities ("LTF") carry a facility type; unlike the provider fields, the
        /// raw value is returned without a blank check.
        /// </summary>
        private string facility_type
        {
            get
            {
                if (provider_type == "LTF")
                {
                    return _facilityType;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// The ward ID is the opposite of the provider fields: it is kept only for "W" and blanked
        /// for SP and LTF.
        /// </summary>
        private string ward_id
        {
            get
            {
                if (provider_type == "W")
                {
                    return _wardId;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Passed through as read, cut to 255 characters in the constructor.
        /// </summary>
        private string leukocytes { get; set; }
        private string epithelial_cells { get; set; }

        /// <summary>
        /// Same exact "y"/"n" mapping as is_foreign; other casings or values give an empty field.
        /// </summary>
        private string is_screening
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_isScreening))
                {
                    switch (_isScreening ?? "")
                    {
                        case "y":
                            return OutputValueTypes.BooleanValue(true);
                        case "n":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Same exact "y"/"n" mapping as is_screening.
        /// </summary>
        private string is_reference
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_isReference))
                {
                    switch (_isReference ?? "")
                    {
                        case "y":
                            return OutputValueTypes.BooleanValue(true);
                        case "n":
                            return OutputValueTypes.BooleanValue(false);
                    }
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Any non-blank raw text is handed to QuantityValue for formatting; blank or absent values
        /// give an empty field.
        /// </summary>
        private string time_to_positivity
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_timeToPositivity))
                {
                    return OutputValueTypes.QuantityValue(_timeToPositivity);
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Writes the header once, just before the first data row after Reset, then the given row.
        /// The header uses the same delimiter and quote escaping as GenerateThisLine, and its
        /// column order must stay in step with that method's value order or every column shifts.
        /// </summary>
        private void Save(string thisLine, StreamWriter writer)
        {
            if (EmptyFile)
            {
                EmptyFile = false;

                string headerRow = new List<string>() {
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
                writer.WriteLine(headerRow);
            }

            writer.WriteLine(thisLine);
        }

        /// <summary>
        /// Evaluates every getter in header order and joins the results into one delimited line;
        /// this is where the mapping and blanking rules in the getters are applied.
        /// </summary>
        private string GenerateThisLine(bool humanExport)
        {
            return new string[] {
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
        }

        /// <summary>
        /// Reads each mapped column only if readerDataFields has its source name; that dictionary
        /// gives the column ordinal. Absent columns leave strings null and dates at MinValue, which
        /// the getters turn into empty fields. Values that need mapping are stored raw in the
        /// underscore fields.
        /// </summary>
        private Sample(string sampleId, string ageGroupOrAnimalID, string sampleLocationID,
            SQLiteDataReader measurementReader, Dictionary<string, int> readerDataFields)
        {
            sample_id = sampleId;
            age_group_Or_animal_id = ageGroupOrAnimalID;
            sample_location_id = sampleLocationID;

            var thisDataField = DataFields.branch_acronym;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                branch_acronym = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.branch_zip;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                branch_zip = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.patient_id;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                var writeThis = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString();
                // Only the hashed form of the patient ID is stored; the result is not cut to the
                // map's 80-character limit.
                patient_id = s_garrarixHasher.HashString(writeThis, 20, '0', false, true);
            }

            thisDataField = DataFields.sex;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                // Cut to two characters before lowercasing, e.g. "Female" becomes "fe", which the
                // sex getter then blanks.
                _sex = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength).ToLowerInvariant();
            }

            thisDataField = DataFields.zip_code;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                zip_code = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.cystic_fibrosis;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _cysticFibrosis = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.hospitalization_date;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                // Stored as a date so the getter can detect MinValue and format it.
                _hospitalizationDate = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeDate();
            }

            thisDataField = DataFields.case_number;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                case_number = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.sampling_date;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _samplingDate = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeDate();
            }

            thisDataField = DataFields.arrival_date;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _arrivalDate = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeDate();
            }

            thisDataField = DataFields.is_foreign;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                // Kept unmodified, so the getter's "y"/"n" test is case-sensitive.
                _isForeign = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString();
            }

            thisDataField = DataFields.country_code;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                country_code = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.provider_type;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                // Lowercased here so the getter's codes match regardless of source casing; it is
                // not truncated.
                _provider_type = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().ToLowerInvariant();
            }

            thisDataField = DataFields.ZSR_number;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                ZSR_number = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.provider_name;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _provider_name = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.provider_first_name;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _provider_first_name = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.provider_title;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _provider_title = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }


            thisDataField = DataFields.provider_address;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _provider_address = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }


            thisDataField = DataFields.provider_zip_code;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _provider_zip_code = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }


            thisDataField = DataFields.facility_type;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _facilityType = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.ward_id;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _wardId = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.leukocytes;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                leukocytes = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.epithelial_cells;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                epithelial_cells = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString().Truncate(thisDataField.MaxLength);
            }

            thisDataField = DataFields.is_screening;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                // Kept unmodified, so the "y"/"n" check in the getter is case-sensitive.
                _isScreening = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString();
            }

            thisDataField = DataFields.is_reference;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                _isReference = measurementReader[readerDataFields[DataFields.is_reference.CALNEVIO_Name]].NullSafeString();
            }

            thisDataField = DataFields.time_to_positivity;
            if (readerDataFields.ContainsKey(thisDataField.CALNEVIO_Name))
            {
                // Kept as raw text; formatting happens in the getter through QuantityValue.
                _timeToPositivity = measurementReader[readerDataFields[thisDataField.CALNEVIO_Name]].NullSafeString();
            }
        }

        /// <summary>
        /// Call before starting a new output file: it re-enables the header, forgets the rows
        /// written so far so duplicates are judged per file again, and rebuilds the hasher from the
        /// current secret word.
        /// </summary>
        public static void Reset()
        {
            EmptyFile = true;

            s_exportedSamples.Clear();
            s_garrarixHasher = new Hashing(Globals.Laboratory.EncryptionSettings.SecretWord);
        }

        /// <summary>
        /// Returns true when the isolate yields a sample row, whether written now or skipped as a
        /// duplicate, and false when the specimen number column is missing, the number is blank, or
        /// SampleMicroorganism.ProcessIsolate returns false. The microorganism and resistance
        /// writers are handled by that call before the sample row is considered.
        /// </summary>
        public static bool ProcessIsolate(SQLiteDataReader measurementReader, SQLiteDataReader interpretationReader, Dictionary<string, int> readerDataFields,
            StreamWriter sampleWriter, StreamWriter sampleMicroorgWriter, StreamWriter resistanceWriter,
            bool humanExport, bool includeBacteremia, bool includeCDiff)
        {

            if (readerDataFields.ContainsKey(CommonFields.Specimen.SpecimenNumber))
            {
                // Reads the specimen number by column name instead of through the ordinal in
                // readerDataFields.
                var sampleId = measurementReader[CommonFields.Specimen.SpecimenNumber].NullSafeString();
                if (!string.IsNullOrWhiteSpace(sampleId))
                {
                    string sampleLocationID = SampleLocation.Read(measurementReader, readerDataFields);
                    bool arePhenotypesInRange = SampleMicroorganism.ProcessIsolate(measurementReader, interpretationReader, readerDataFields, sampleMicroorgWriter, resistanceWriter, sampleId, sampleLocationID, includeBacteremia, includeCDiff);
                    // The sample row depends on SampleMicroorganism's result; when it is false no
                    // Sample is built and nothing goes to sampleWriter.
                    if (arePhenotypesInRange)
                    {
                        string ageGroupOrAnimalID = string.Empty;
                        // Human exports put an age group in this column, others an animal ID; a
                        // human export without an age column leaves it empty.
                        if (humanExport)
                        {
                            if (readerDataFields.ContainsKey(CommonFields.Origin.Age))
                            {
                                var age = measurementReader[CommonFields.Origin.Age].NullSafeString();
                                ageGroupOrAnimalID = GetAgeGroupFromAge(age);
                            }
                        }
                        else
                        {
                            ageGroupOrAnimalID = Animal.Read(measurementReader, readerDataFields);
                        }

                        var newSample = new Sample(sampleId, ageGroupOrAnimalID, sampleLocationID, measurementReader, readerDataFields);
                        string thisLine = newSample.GenerateThisLine(humanExport);
                        // Duplicates are judged on the whole rendered line, so the same specimen
                        // number with any differing field yields a second row.
                        if (!s_exportedSamples.Contains(thisLine))
                        {
                            newSample.Save(thisLine, sampleWriter);
                            s_exportedSamples.Add(thisLine);
                        }

                        // True is returned even when the row was skipped as a duplicate.
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Opens the writer through Library using the "Sample-{0}.dat" pattern and the planned
        /// delivery date; how the placeholder is filled is up to Library.
        /// </summary>
        public static StreamWriter GetSharedWriter(string outputFilePath, DateTime plannedDeliveryDate)
        {
            return Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate);
        }

        /// <summary>
        /// Turns an age text into an age-group code. Unit suffixes are converted to whole years
        /// with integer division: "18m" gives 1, "729d" gives 1, "730d" gives 2, "104w" gives 2.
        /// Text without a suffix must parse as an integer or the result is empty. Years outside 0
        /// to 130 give empty, 0 or 1 give "0", 2 to 4 give "2", and higher ages round down to a
        /// multiple of five, e.g. 47 gives "45" and 130 gives "130".
        /// </summary>
        private static string GetAgeGroupFromAge(string rawAgeValue)
        {
            rawAgeValue = rawAgeValue.Trim();
            if (!string.IsNullOrWhiteSpace(rawAgeValue))
            {
                int age = 0;

                if (s_ageSuffixRegex.IsMatch(rawAgeValue))
                {
                    var suffix = s_ageSuffixRegex.Match(rawAgeValue).Value.ToLowerInvariant();
                    // The suffix is always one character, so this drops just the unit letter, e.g.
                    // "36m" becomes "36".
                    var strippedValue = rawAgeValue.Substring(0, rawAgeValue.Length - suffix.Length);
                    int value = strippedValue.ToInvariantInt();
                    switch (suffix)
                    {
                        case "d":
                            age = value / 365;
                            break;
                        case "w":
                            age = value / 52;
                            break;
                        case "m":
                            age = value / 12;
                            break;
                        case "y":
                            age = value;
                            break;
                    }
                }
                else if (!rawAgeValue.TryToInvariantInt(ref age))
                {
                    return string.Empty;
                }

                // Also catches values that parsed to a negative number or an implausibly large
                // age.
                if (age < 0 || age > 130)
                {
                    return string.Empty;
                }
                else if (age <= 1)
                {
                    return 0.ToInvariant();
                }
                else if (age <= 4)
                {
                    return 2.ToInvariant();
                }
                else
                {
                    // Subtracting the remainder rounds down to a multiple of five: 9 gives 5, 12
                    // gives 10.
                    return (age - (age % 5)).ToInvariant();
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Placeholder filled by Library.OutputFileStreamGenerator when the writer is opened.
        /// </summary>
        private const string FileNamePattern = "Sample-{0}.dat";

        /// <summary>
        /// The readonly fields below are set only by the constructor and hold raw values; the
        /// matching properties turn them into export values on each read.
        /// </summary>
        private readonly string _sex;
        private readonly string _cysticFibrosis;
        private readonly DateTime _hospitalizationDate;
        private readonly DateTime _samplingDate;
        private readonly DateTime _arrivalDate;
        private readonly string _isForeign;
        private readonly string _provider_type;
        private readonly string _provider_name;
        private readonly string _provider_first_name;
        private readonly string _provider_title;
        private readonly string _provider_address;
        private readonly string _provider_zip_code;
        private readonly string _facilityType;
        private readonly string _wardId;
        private readonly string _isScreening;
        private readonly string _isReference;
        private readonly string _timeToPositivity;
    }
}
