/*
 * Builds one INFECT-AMR isolate record from a pair of data reader rows and turns it into CSV
 * lines, one per drug result. The constructor uses reflection to copy reader columns into the
 * public properties, then collects drug results through ReadAntibioticResults. The property
 * getters do the export formatting. Coded values are turned into names through static
 * case-insensitive caches shared by all records, the patient identifier is hashed, and ages and
 * measurements are normalized. ToString writes the fields in the order GetHeader lists them, so
 * the two must change together.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;

using static AMR_Engine.Constants;

using TorroTec;
using TorroTec.TorroTec_Resources;

using static CALNEVIO.Globals;
using static CALNEVIO.INFECT_AMR.INFECT_AMR_DataFields;

namespace CALNEVIO.INFECT_AMR
{
    internal class INFECT_AMR_Record
    {
        #region Static Variables
        /// <summary>
        /// Created once when the class is first used, from the laboratory's encryption settings and
        /// codes; every record's patient identifier goes through it.
        /// </summary>
        private static readonly Hashing s_infectAmrHasher = new Hashing(Laboratory.EncryptionSettings.SecretWord + Laboratory.LaboratoryCode + Laboratory.CountryCode);
        /// <summary>
        /// Code-to-name caches, filled on first lookup and shared by all records; keys ignore case,
        /// so 'ABC' and 'abc' share one entry.
        /// </summary>
        private static readonly Dictionary<string, string> s_organismLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        private static readonly Dictionary<string, string> s_specimenLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        private static readonly Dictionary<string, string> s_departmentLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        private static readonly Dictionary<string, string> s_institutionLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        #endregion Static Variables

        #region Internal Classes
        /// <summary>
        /// Holds one drug's raw measurement and interpretation and formats them into the four
        /// antibiotic columns of an export line.
        /// </summary>
        public class DrugResult
        {
            /// <summary>
            /// Caches the interpretation-to-letter mapping across all DrugResult instances.
            /// </summary>
            private static readonly Dictionary<string, string> s_interpretationLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);

            private readonly string _substance;
            private readonly Drug.TestCodes _testMethod;
            private readonly string _measurement;
            private readonly string _interpretation;

            public DrugResult(string antibioticName_, Drug.TestCodes testMethod_, string measurement_, string interpretation_)
            {
                _substance = antibioticName_;
                _testMethod = testMethod_;
                _measurement = measurement_;
                _interpretation = interpretation_;
            }

            /// <summary>
            /// The drug name is passed through Truncate with the 100-character field limit.
            /// </summary>
            public string substance => _substance.NullSafeString().Truncate(Constants.OneHundredCharacterField);
            public string resistance_quantitative_mic
            {
                get
                {
                    // Only MIC and gradient diffusion results produce a value here; other methods
                    // leave this column empty.
                    if (_testMethod == Drug.TestCodes.MIC || _testMethod == Drug.TestCodes.GradientDiffusion)
                    {
                        if (!string.IsNullOrWhiteSpace(_measurement))
                        {
                            // Strips '<=' and '>' before parsing, and a value that had '>' is
                            // doubled. For example, '>8' exports as 16 and '<=0.5' as 0.5. Zero,
                            // negative or unparsable values give an empty string.
                            var measurement = _measurement.Replace("<=", string.Empty ).Replace(">", string.Empty);
                            decimal value = default(decimal);
                            if (measurement.TryToInvariantDecimal(ref value) && value > decimal.Zero)
                            {
                                if (_measurement.StartsWith(">"))
                                {
                                    return (value * 2).ToString(Constants.MIC_FormatString);
                                }
                                else
                                {
                                    return value.ToString(Constants.MIC_FormatString);
                                }
                            }
                        }
                    }
                    return string.Empty;
                }
            }
            public string resistance_quantitative_disc_diffusion
            {
                get
                {
                    // Disc diffusion values come only from Kirby-Bauer results.
                    if (_testMethod == Drug.TestCodes.KirbyBauer && !string.IsNullOrWhiteSpace(_measurement))
                    {
                        int measurement = 0;
                        // Zero, negative values or text that TryToInvariantInt rejects give an
                        // empty column.
                        if (_measurement.TryToInvariantInt(ref measurement) && measurement > 0)
                        {
                            // Clamps to the 6 to 60 range: 4 becomes 6, 80 becomes 60, and 22
                            // stays 22.
                            measurement = Math.Max(Math.Min(measurement, Constants.MaximumDiskMeasurement), Constants.MinimumDiskMeasurement);
                            return measurement.ToInvariant();
                        }
                    }
                    return string.Empty;
                }
            }
            public string resistance_qualitative
            {
                get
                {
                    // A blank interpretation returns empty without touching the cache.
                    if (string.IsNullOrWhiteSpace(_interpretation))
                    {
                        return string.Empty;
                    }

                    // Resistant and non-susceptible map to 'r', intermediate and
                    // susceptible-dose-dependent to 'i', and susceptible to 's'; anything else is
                    // cached as empty.
                    if (!s_interpretationLookup.ContainsKey(_interpretation))
                    {
                        string code;
                        string interpretation = _interpretation ?? "";
                        if (interpretation == (AMR_Engine.Constants.InterpretationCodes.Resistant ?? "")) { code = "r"; }
                        else if (interpretation == (AMR_Engine.Constants.InterpretationCodes.Intermediate ?? "")) { code = "i"; }
                        else if (interpretation == (AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent ?? "")) { code = "i"; }
                        else if (interpretation == (AMR_Engine.Constants.InterpretationCodes.Susceptible ?? "")) { code = "s"; }
                        else if (interpretation == (AMR_Engine.Constants.InterpretationCodes.NonSusceptible ?? "")) { code = "r"; }
                        else { code = string.Empty; }
                        s_interpretationLookup.Add(_interpretation, code);
                    }
                    return s_interpretationLookup[_interpretation];
                }
            }
        }
        #endregion Internal Classes

        #region Private Variables
        private string _patientIdentifier;
        /// <summary>
        /// Filled only when no patient identifier was mapped; used as hash input by
        /// patient_identifier.
        /// </summary>
        private readonly string _patientName;
        private readonly DateTime _patientDOB;

        /// <summary>
        /// Raw organism code; microorganism converts it to a name, and IsExportable requires it.
        /// </summary>
        private string _organismCode;

        /// <summary>
        /// sample_collection_date has no setter, so the constructor writes this field directly.
        /// </summary>
        private readonly DateTime _sampleCollectionDate;
        private string _patientAge;

        private string _sampleSources;
        private string _patientSetting;
        private string _region;
        private string _department;
        private string _institution;
        private string _patientSex;

        /// <summary>
        /// Drug results gathered in the constructor; ToString emits one line per entry.
        /// </summary>
        protected List<DrugResult> AntibioticResults = new List<DrugResult>();
        #endregion Private Variables

        #region Constructor
        /// <summary>
        /// Both readers must be positioned on rows for the same isolate. readerDataFields maps
        /// column names to the ordinals used against both readers.
        /// </summary>
        public INFECT_AMR_Record(
            IDataReader measurementReader,
            IDataReader interpretationReader,
            Dictionary<string, int> readerDataFields,
            Dictionary<Drug.TestCodes, Dictionary<string, string>> antibioticLookup,
            string regionDataFieldName)
        {
            // Map fields from the input reader to properties.
            const BindingFlags reflectionFlags = BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly;
            // Public, declared instance properties are matched to mapping entries by replacing '_'
            // with '-', so patient_age is looked up as 'patient-age'.
            foreach (var readerProperty in typeof(INFECT_AMR_Record).GetProperties(reflectionFlags))
            {
                string calnevioName = readerProperty.Name.Replace("_", "-");
                if (INFECT_AMR_DataFields.AllCommonFields.ContainsKey(calnevioName))
                {
                    // Mapping entries are tried in order, and the first one whose column exists in
                    // the reader supplies the value.
                    foreach (ExportDataFieldMap dataField in AllCommonFields[calnevioName])
                    {
                        if (readerDataFields.ContainsKey(dataField.CALNEVIO_Name))
                        {
                            object value = measurementReader[readerDataFields[dataField.CALNEVIO_Name]];
                            if (value != null && value != DBNull.Value)
                            {
                                if (readerProperty.CanWrite)
                                {
                                    // Writable properties go through their setters, so values land
                                    // in the backing fields that the getters read later.
                                    readerProperty.SetValue(this, value);
                                }
                                else if (dataField.CALNEVIO_Name == CommonFields.Specimen.SpecimenDate)
                                {
                                    // There isn't a write path because it is derived from parsing the input field
                                    _sampleCollectionDate = value.NullSafeDate();
                                }
                            }
                            // The break is reached whenever the column exists, even when its value
                            // is null or DBNull, so later mapping entries are not consulted.
                            break;
                        }
                        else if ((dataField.Export_Name ?? "") == (INFECT_AMR_DataFields.region.Export_Name ?? "") && !string.IsNullOrWhiteSpace(regionDataFieldName) && readerDataFields.ContainsKey(regionDataFieldName))
                        {
                            // Region fallback: when a region entry's own column is absent, the
                            // caller-chosen column is read instead. The loop continues, so a later
                            // entry whose column exists can still overwrite it.
                            object value = measurementReader[readerDataFields[regionDataFieldName]];
                            if (value != null && value != DBNull.Value && readerProperty.CanWrite)
                            {
                                readerProperty.SetValue(this, value);
                            }
                        }
                    }
                }
            }

            // Runs after mapping, so _patientIdentifier already reflects the reader; name and
            // birth date are collected only when it is blank.
            if (string.IsNullOrWhiteSpace(_patientIdentifier))
            {
                // We will need to generate a code from the input
                _patientName = string.Empty;
                if (readerDataFields.ContainsKey(CommonFields.Origin.FullName))
                {
                    // Reads by column name rather than by ordinal.
                    _patientName = measurementReader[CommonFields.Origin.FullName].NullSafeString();
                }
                else
                {
                    if (readerDataFields.ContainsKey(CommonFields.Origin.FirstName))
                    {
                        _patientName = measurementReader[CommonFields.Origin.FirstName].NullSafeString();
                    }
                    if (readerDataFields.ContainsKey(CommonFields.Origin.LastName))
                    {
                        // First and last names are joined without a separator, so 'First' and
                        // 'Last' give 'FirstLast'.
                        _patientName += measurementReader[CommonFields.Origin.LastName].NullSafeString();
                    }
                }

                // DateTime.MinValue marks an unknown birth date, which patient_identifier checks
                // for.
                _patientDOB = DateTime.MinValue;
                if (readerDataFields.ContainsKey(CommonFields.Origin.DateOfBirth))
                {
                    _patientDOB = measurementReader[CommonFields.Origin.DateOfBirth].NullSafeDate();
                }
            }

            ReadAntibioticResults(measurementReader, interpretationReader, readerDataFields, antibioticLookup);
        }

        /// <summary>
        /// Every drug in the lookup must have a column in readerDataFields, which holds for the
        /// lookup built by GenerateExport. The same ordinal reads the measurement from one reader
        /// and the interpretation from the other.
        /// </summary>
        private void ReadAntibioticResults(
            IDataReader measurementReader,
            IDataReader interpretationReader,
            Dictionary<string, int> readerDataFields,
            Dictionary<Drug.TestCodes, Dictionary<string, string>> antibioticLookup)
        {
            foreach (Drug.TestCodes testMethod in antibioticLookup.Keys)
            {
                foreach (string antibioticName in antibioticLookup[testMethod].Keys)
                {
                    string antibioticCode = antibioticLookup[testMethod][antibioticName];
                    string measurement = measurementReader[readerDataFields[antibioticCode]].NullSafeString().Trim();
                    // Question mark, exclamation point and asterisk markers are removed so that
                    // only the interpretation code remains for resistance_qualitative.
                    string interpretation = interpretationReader[readerDataFields[antibioticCode]].NullSafeString()
                        .Replace(InterpretationCodes.QuestionMark, string.Empty)
                        .Replace(InterpretationCodes.ExclamationPoint, string.Empty)
                        .Replace(InterpretationCodes.Asterisk, string.Empty)
                        .Trim();

                    // A result is kept if it has a non-blank measurement other than '0', or any
                    // interpretation. Measurement '0' with interpretation 'S' is kept; '0' with no
                    // interpretation is dropped.
                    if ((!string.IsNullOrWhiteSpace(measurement) && measurement != "0") || !string.IsNullOrWhiteSpace(interpretation))
                    {
                        AntibioticResults.Add(new DrugResult(antibioticName, testMethod, measurement, interpretation));
                    }
                }
            }
        }
        #endregion Constructor

        #region Stringification
        /// <summary>
        /// patient_identifier and microorganism lead each line, the drug columns follow, then the
        /// remaining fields, matching GetHeader.
        /// </summary>
        public override string ToString()
        {
            var fixedFields = new Tuple<IEnumerable<string>, IEnumerable<string>>(
                new[] { patient_identifier, microorganism },
                new[] {
                    sample_collection_date, patient_age, sample_sources, patient_setting,
                    region, department, institution,
                    patient_sex});
            return GenerateAntibioticRows(fixedFields);
        }

        internal static List<string> GetHeader()
        {
            // The 14 names fill the capacity. The numbered comments count only the fixed fields;
            // the four antibiotic columns sit between fields 1 and 2.
            return new List<string>(14)
            {
                /*  0 */ INFECT_AMR_DataFields.patient_identifier.Export_Name,
                /*  1 */ INFECT_AMR_DataFields.microorganism.Export_Name,

                AntibioticDescriptorFields.substance,
                AntibioticDescriptorFields.resistance_qualitative,
                AntibioticDescriptorFields.resistance_quantitative_mic,
                AntibioticDescriptorFields.resistance_quantitative_disc_diffusion,

                /*  2 */ INFECT_AMR_DataFields.sample_collection_date.Export_Name,
                /*  3 */ INFECT_AMR_DataFields.patient_age.Export_Name,
                /*  4 */ INFECT_AMR_DataFields.sample_sources.Export_Name,
                /*  5 */ INFECT_AMR_DataFields.patient_setting.Export_Name,

                /*  6 */ INFECT_AMR_DataFields.region.Export_Name,
                /*  7 */ INFECT_AMR_DataFields.department.Export_Name,
                /*  8 */ INFECT_AMR_DataFields.institution.Export_Name,

                /*  9 */ INFECT_AMR_DataFields.patient_sex.Export_Name
            };
        }

        /// <summary>
        /// Produces one delimited line per drug result, ordered by substance name and joined with
        /// Environment.NewLine. It throws when there are no results, so GenerateExport checks
        /// IsExportable first.
        /// </summary>
        protected string GenerateAntibioticRows(Tuple<IEnumerable<string>, IEnumerable<string>> fixedFields)
        {
            var antibioticRows = new List<string>();

            if (!AntibioticResults.Any())
            {
                throw new Exception(Resources.AntimicrobialTestResults);
            }
            foreach (var result in AntibioticResults.OrderBy(r => r.substance))
            {
                var antibioticFields = new List<string>(4)
                {
                    result.substance,
                    result.resistance_qualitative,
                    result.resistance_quantitative_mic,
                    result.resistance_quantitative_disc_diffusion,
                };
                // Each line repeats all fixed fields, so an isolate tested against five drugs
                // yields five lines with the same identifier and organism.
                var antibioticRow = Enumerable.Concat(Enumerable.Concat(fixedFields.Item1, antibioticFields), fixedFields.Item2)
                    .ToLine(Constants.Delimiter.ToString(), false, "\"\"");

                antibioticRows.Add(antibioticRow);
            }
            return string.Join(Environment.NewLine, antibioticRows);
        }
        #endregion Stringification


        #region Helper Methods
        /// <summary>
        /// Requires both an organism code and at least one kept drug result.
        /// </summary>
        public bool IsExportable { get => !string.IsNullOrWhiteSpace(_organismCode) && AntibioticResults.Any(); }
        #endregion Helper Methods


        #region Exported Property Getters/Setters

        public string patient_identifier
        {
            get
            {
                // Without a mapped identifier, one is derived from the name, the birth date as
                // yyyy-MM-dd, the raw sex code and the raw institution code, then hashed.
                if (string.IsNullOrWhiteSpace(_patientIdentifier))
                {
                    // We need to generate a patient code
                    var nameIdentifier = _patientName.NullSafeString()
                        + _patientDOB.NullSafeDate().ToInvarientString(Constants.DateFormatString)
                        + _patientSex.NullSafeString()
                        + _institution.NullSafeString();
                    // Returns empty only when name, sex and institution are all blank and the
                    // birth date is unknown; a lone birth date still produces a hash.
                    if (!string.IsNullOrWhiteSpace(_patientName.NullSafeString() + _patientSex.NullSafeString() + _institution.NullSafeString()) || _patientDOB != DateTime.MinValue)
                    {
                        return s_infectAmrHasher.HashString(nameIdentifier, 32, '0', false, true);
                    }
                    else
                    {
                        return string.Empty;
                    }
                }
                else
                {
                    // A mapped identifier is hashed with the same settings as a derived one, so
                    // this column holds either a hash or nothing.
                    return s_infectAmrHasher.HashString(_patientIdentifier, 32, '0', false, true);
                }
            }
            set => _patientIdentifier = value;
        }

        public string microorganism
        {
            get
            {
                // Resolves each code against the global organism table once. Unmatched codes are
                // cached and exported as the code itself.
                if (!s_organismLookup.ContainsKey(_organismCode))
                {
                    var org = new Organism() { Code = _organismCode };
                    if (CodeLookup.MatchOrganism(ref org, Globals.s_allOrganismsTable))
                    {
                        s_organismLookup.Add(_organismCode, org.Name.Truncate(INFECT_AMR_DataFields.microorganism.MaxLength));
                    }
                    else
                    {
                        s_organismLookup.Add(_organismCode, _organismCode);
                    }
                }
                return s_organismLookup[_organismCode];
            }
            set => _organismCode = value;
        }


        public string sample_collection_date
        {
            get
            {
                // DateTime.MinValue means no date was mapped, which gives an empty column.
                if (_sampleCollectionDate == DateTime.MinValue)
                {
                    return string.Empty;
                }
                return _sampleCollectionDate.ToInvarientString(Constants.DateFormatString);
            }
        }

        public string patient_age
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_patientAge))
                {
                    // Ages already ending in d, w, m or y, in either case, pass through unchanged,
                    // so '3M' stays '3M'. A bare number gets 'y', so '45' becomes '45y'.
                    if (_patientAge.EndsWith("d", StringComparison.InvariantCultureIgnoreCase)
                        || _patientAge.EndsWith("w", StringComparison.InvariantCultureIgnoreCase)
                        || _patientAge.EndsWith("m", StringComparison.InvariantCultureIgnoreCase)
                        || _patientAge.EndsWith($"{Constants.YearCharacter}", StringComparison.InvariantCultureIgnoreCase))
                    {
                        return _patientAge.NullSafeString();
                    }
                    else
                    { 
                        return _patientAge.NullSafeString() + Constants.YearCharacter;
                    }
                }
                else
                {
                    return string.Empty;
                }
            }
            set => _patientAge = value;
        }

        public string sample_sources
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_sampleSources))
                {
                    if (!s_specimenLookup.ContainsKey(_sampleSources))
                    {
                        // Skips the first specimen entry and matches the type number exactly.
                        // Specimens with no English name are cached as empty, so the search isn't
                        // repeated.
                        var specimen = Globals.s_specimens.Skip(1).FirstOrDefault(s => (s.SpecimenTypeNumber ?? "") ==  (_sampleSources ?? ""));
                        if (!string.IsNullOrWhiteSpace(specimen.SpecimenNameEnglish))
                        { 
                            s_specimenLookup.Add(_sampleSources, specimen.SpecimenNameEnglish);
                        }
                        else
                        {
                            s_specimenLookup.Add(_sampleSources, string.Empty);
                        }
                    }
                    return s_specimenLookup[_sampleSources];
                }
                return string.Empty;
            }
            set => _sampleSources = value;
        }

        public string patient_setting
        {
            // The raw setting code is translated by the field map's MapToExportCode.
            get => INFECT_AMR_DataFields.patient_setting.MapToExportCode(_patientSetting);
            set => _patientSetting = value;
        }

        public string region
        {
            // Region is free text and is only passed through Truncate with the field's maximum
            // length.
            get => _region.NullSafeString().Truncate(INFECT_AMR_DataFields.region.MaxLength);
            set => _region = value;
        }

        public string department
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_department))
                {
                    if (!s_departmentLookup.ContainsKey(_department))
                    {
                        // Follows the sample_sources pattern: first entry skipped, exact code
                        // match, name truncated to the field limit, and empty cached when there is
                        // no text.
                        var specialty = Globals.s_departments.Skip(1).FirstOrDefault(d => (d.Code ?? "") == (_department ?? ""));
                        if (!string.IsNullOrWhiteSpace(specialty.Text))
                        {
                            s_departmentLookup.Add(_department, specialty.Text.Truncate(INFECT_AMR_DataFields.department.MaxLength));
                        }
                        else
                        {
                            s_departmentLookup.Add(_department, string.Empty);
                        }
                    }
                    return s_departmentLookup[_department];
                }
                return string.Empty;
            }
            set => _department = value;
        }

        public string institution
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_institution))
                {
                    if (!s_institutionLookup.ContainsKey(_institution))
                    {
                        // patient_identifier hashes the raw _institution code, not the name
                        // produced here.
                        var hospital = Globals.s_institutions.Skip(1).FirstOrDefault(i => (i.Code ?? "") == (_institution ?? ""));
                        if (!string.IsNullOrWhiteSpace(hospital.Text))
                        {
                            s_institutionLookup.Add(_institution, hospital.Text.Truncate(INFECT_AMR_DataFields.institution.MaxLength));
                        }
                        else
                        {
                            s_institutionLookup.Add(_institution, string.Empty);
                        }
                    }
                    return s_institutionLookup[_institution];
                }
                return string.Empty;
            }
            set => _institution = value;
        }

        public string patient_sex
        {
            // The sex code is mapped for export, while patient_identifier uses the unmapped value.
            get => INFECT_AMR_DataFields.patient_sex.MapToExportCode(_patientSex);
            set => _patientSex = value;
        }
        #endregion Exported Property Getters/Setter
    }
}
