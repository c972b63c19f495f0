using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Linq;
using static AMR_Engine.Constants;
using TorroTec;

namespace CALNEVIO.WelveTecExports
{
    internal abstract class WelveTecBase
    {
        /// <summary>
        /// Two digit ISO-3166-1-alpha-2 code defining the country of origin.  US is used as the code for the United States, and VI is used as the code for the Virgin Islands of the United States.
        /// </summary>
        private string _country;
        public string COUNTRY
        {
            get => _country;
            set { _country = value; }
        }

        /// <summary>
        /// Year of the report entered in the YYYY format
        /// </summary>
        private static int s_year;
        /// <summary>
        /// Static, set by GenerateCommonExport for the whole run, and formatted invariantly.
        /// </summary>
        public static string YEAR => s_year.ToInvariant();

        /// <summary>
        /// Health-care facility (HCF) ID code. Eight-digit ID code recorded with each isolate to describe exact ID number of the HCF in the country.
        /// </summary>
        private string _hcfId;
        public string HCF_ID
        {
            get 
            {
                if(string.IsNullOrWhiteSpace(_hcfId))
                {
                    return string.Empty;
                }

                // Blank input stays blank so that no hash is emitted for missing data. Output is
                // limited by the field's MaxLength.
                return LineListingHasher.HashString(_hcfId.NullSafeString(), LorneRia_DataFields.HCF_ID.MaxLength);
            }
            set { _hcfId = value; }
        }
        /// <summary>
        /// Type of HCF. Designation of the level of HCF generating the report.
        //  PH = Primary health care facility
        //  SH = Secondary health care facility
        //  TH = Tertiary Health care facility
        //  NA = Not applicable
        //  UK = Unknown type of Hospital (can only use for pre-2016 data).
        /// </summary>
        private string _hcfType;
        public string HCF_TYPE
        {
            get => LorneRia_DataFields.HCF_TYPE.MapToExportCode(_hcfType);
            set { _hcfType = value; }
        }

        /// <summary>
        /// Type of hospital unit. The data represents isolates from specimens collected from patients in a particular hospital unit (by HospitalUnitType). 
        /// ACT = Acute
        /// CRT = Critical care
        /// FPC = First point of care, emergency department, casualty department
        /// GST = Geriatrics
        /// LTC = Long-term care
        /// MIX = Mixture of hospital unit types
        /// NA = Not applicable
        /// OPT = Outpatient
        /// OGN = Obstetrics and Gynaecology
        /// PED = Paediatrics
        /// ICU = Intensive care unit (can only use for pre-2016 data)
        /// IND = Industrial (can only use for pre-2016 data)
        /// GEN = General (can only use for pre-2016 data)
        /// OBG = Obstetric and Gynaecology (can only use for pre-2016 data)
        /// SUR = Surgical (can only use for pre-2016 data)
        /// SPE = Special (can only use for pre-2016 data)
        /// </summary>
        private string _hospitalUnitType;
        public string HOSPITALUNITTYPE
        {
            get => LorneRia_DataFields.HOSPITALUNITTYPE.MapToExportCode(_hospitalUnitType);
            set { _hospitalUnitType = value; }
        }

        /// <summary>
        /// Patient ID code. A globally unique identifier for a patient in a single HCF.  Eight-digit ID code 
        /// is required for each patient in hospital settings; 
        /// is optional for patients in primary healthcare settings
        /// </summary>
        private string _patientIdFixed;
        public string PATIENT_ID(string antibioticCode)
        {
            if(string.IsNullOrEmpty(_patientIdFixed))
            {
                // Built once on the first call and reused for every antibiotic of this isolate. It
                // joins already mapped or hashed values, so an empty part still leaves its "_"
                // separator.
                _patientIdFixed = string.Join("_" , new [] { COUNTRY, PATIENTCOUNTER, GENDER, PATHOGEN, SPECIMEN, SAMPLE_DATE });
            }

            // Gives one ID per isolate and antibiotic, e.g. "<fixed part>_AMP".
            return string.Join("_", new [] { _patientIdFixed, antibioticCode });
        }

        /// <summary>
        /// Age of the patient in years. 85+ can be used to indicate age 85 years or above.
        /// </summary>
        private string _age;
        public string AGE
        {
            get
            {
                if(string.IsNullOrEmpty(_age))
                {
                    return string.Empty;
                }
                else if(int.TryParse(_age, out int age))
                {
                    // Whole-year ages are capped at "85+" and negative ages become blank, e.g.
                    // "90" -> "85+".
                    if(age >= 85)
                    {
                        return "85+";
                    }
                    if(age < 0)
                    {
                        return string.Empty;
                    }
                    return age.ToInvariant();
                }
                else if(Constants.NonYearAges.IsMatch(_age))
                {
                    // The last character is the unit: "m" months, "d" days, and any other unit
                    // that matches NonYearAges is treated as weeks.
                    var unit = _age.Last().ToString().ToLowerInvariant();
                    var intValue = int.Parse(_age.Remove(_age.Length - 1));

                    int fromYears;
                    switch (unit)
                    {
                        case "m":
                            // Integer division truncates, e.g. "18m" -> 1, "400d" -> 1, "104w" ->
                            // 2, "11m" -> 0.
                            fromYears = intValue / 12;
                            break;
                        case "d":
                            fromYears = intValue / 365;
                            break;
                        default:
                            fromYears = intValue / 52;
                            break;
                    }
                    if(fromYears >= 85)
                    {
                        return "85+";
                    }
                    if(fromYears < 0)
                    {
                        return string.Empty;
                    }
                    return fromYears.ToInvariant();
                }
                return string.Empty;
            }
            set
            {
                // Trim throws if the value is null.
                _age = value.Trim();
            }
        }

        /// <summary>
        /// Gender of the patient. Gender codes are defined using ICD-10:
        /// ‘M’: Male, ‘F’ Female, 'NK' Unknow
        /// </summary>
        private string _gender;
        public string GENDER
        {
            get => LorneRia_DataFields.GENDER.MapToExportCode(_gender);
            set { _gender = value; }
        }

        /// <summary>
        /// Type of patient. Blank field indicates that information was not available.
        /// C = Community-based patient (i.e. received outpatient care or primary care)
        /// H = Hospital patient (inpatient) who became infected before or after admission
        /// U = Hospital patient (inpatient), but origin of infection is unknown
        /// N = Nursing home
        /// </summary>
        private string _patientType;
        public string PATIENTTYPE
        {
            get => LorneRia_DataFields.PATIENTTYPE.MapToExportCode(_patientType);
            set { _patientType = value; }
        }

        /// <summary>
        /// Date of patient admission in the hospital (patient type= ‘H’) or date of doctor visit (Patient type= ‘C’) (YYYY-MM-01 for missing day).
        /// If month and day are missing, 3 dashes should be entered in Intervention_Code field.
        /// </summary>
        private DateTime _dateOfHospitalisationVisit;
        public string DATEOFHOSPITALISATION_VISIT
        {
            get
            {
                // An unset date (DateTime default) exports as an empty field rather than
                // 0001-01-01.
                if(_dateOfHospitalisationVisit == default)
                {
                    return string.Empty;
                }
                return _dateOfHospitalisationVisit.ToInvarientString("yyyy-MM-dd");
            }
        }

        /// <summary>
        /// Patient counter number. 10-digit number that is unique for each patient and isolate combination in the HCF for that year. 
        /// This may be created at a patient or isolate level in the HCF laboratory.
        /// </summary>
        private string _patientCounter;
        public string PATIENTCOUNTER
        {
            get 
            {
                if(string.IsNullOrWhiteSpace(_patientCounter))
                {
                    return string.Empty;
                }

                // Blank counters stay blank, and non-blank counters are hashed with the shared
                // line-listing seed.
                return LineListingHasher.HashString(_patientCounter.NullSafeString(), LorneRia_DataFields.PATIENTCOUNTER.MaxLength);
            }
            set { _patientCounter = value; }
        }

        /// <summary>
        /// Unique laboratory code. Character string of up to 20 characters that is unique for each laboratory
        /// </summary>
        private string _laboratoryCode;
        public string LABORATORYCODE 
        {
            get
            {
                if(string.IsNullOrWhiteSpace(_laboratoryCode))
                {
                    return string.Empty;
                }

                // Hashed like HCF_ID. Blank codes stay blank.
                return LineListingHasher.HashString(_laboratoryCode.NullSafeString(), LorneRia_DataFields.LABORATORYCODE.MaxLength);
            }
            set { _laboratoryCode = value; }
        }

        /// <summary>
        /// Date of specimen collection. Day of month is required, if unknown enter 1.
        /// </summary>
        private DateTime _sampleDate;
        public string SAMPLE_DATE
        {
            get
            {
                if(_sampleDate == default)
                {
                    return string.Empty;
                }
                return _sampleDate.ToInvarientString("yyyy-MM-dd");
            }
        }

        /// <summary>
        /// Isolate ID number for a single isolate. (10 characters)
        /// D followed by 4 digit laboratory ID (this is assigned by WHO and does not need to be entered by sites) followed by 5 digits isolate ID or Isolate_ID up to 30 characters
        /// </summary>
        private string _isolateId;
        private static bool s_hashSpecimenNumber;
        public string ISOLATEID
        {
            get 
            {
                if(string.IsNullOrWhiteSpace(_isolateId))
                {
                    return string.Empty;
                }

                // Hashing is switched per export run through a static flag, so all instances in a
                // run behave alike.
                if(s_hashSpecimenNumber)
                {
                    return LineListingHasher.HashString(_isolateId.NullSafeString(), LorneRia_DataFields.ISOLATEID.MaxLength);
                }
                return _isolateId.NullSafeString();
            }
            set { _isolateId = value; }
        }

        /// <summary>
        /// One-letter code to identify the specimen source category:
        /// B: Blood, U: Urine, S: Stool, G: Genital/reproductive tract, P:Pus, T: Throat (pharynx), N: Nasopharynx, O: Other specimen source K: Unknown
        /// </summary>
        private string _specimen;
        public string SPECIMEN
        {
            get => LorneRia_DataFields.SPECIMEN.MapToExportCode(_specimen);
            set { _specimen = value; }
        }

        /// <summary>
        /// Species of the microorganism, according to the Pathogen codes list maintained by WHO.
        /// </summary>
        private string _pathogen;
        public string PATHOGEN {
            get => LorneRia_DataFields.PATHOGEN.MapToExportCode(_pathogen);
            set { _pathogen = value; }
        }

        protected List<LineListingDrugResult> AntibioticResults = new List<LineListingDrugResult>();
        protected abstract void PopulateExportSpecificIsolateFields(
            IDataReader measurementReader,
            IDataReader interpretationReader,
            Dictionary<string, int> readerDataFields,
            Dictionary<string, Dictionary<string, Dictionary<Drug.TestCodes, List<string>>>> antibioticLookup,
            List<Tuple<string, string>> guidelineDrugCodeSets,
            string calnevioOrganismCode);

        private void PopulateIsolateFields(
            IDataReader measurementReader,
            IDataReader interpretationReader,
            Dictionary<string, int> readerDataFields,
            Dictionary<string, Dictionary<string, Dictionary<Drug.TestCodes, List<string>>>> antibioticLookup,
            List<Tuple<string, string>> guidelineDrugCodeSets)
        {
            //Go through all the calnevio shared fields that have processing rules for LL
            //Find and write the first one we can in order (for this export format)
            foreach (var pi in typeof(WelveTecBase).GetProperties(BindingFlags.DeclaredOnly | BindingFlags.Instance |
                                                          BindingFlags.Public))
            {
                if (LorneRia_DataFields.AllCommonFields.ContainsKey(pi.Name))
                {
                    // Rules are tried in their listed order, and the first column present in the
                    // reader wins.
                    foreach (var rule in LorneRia_DataFields.AllCommonFields[pi.Name])
                    {
                        //If the order is corect and we can find the property, then we are done
                        if (readerDataFields.ContainsKey(rule.CALNEVIO_Name))
                        {
                            var value = measurementReader[rule.CALNEVIO_Name];
                            // A present but null column ends the search for this property. Later
                            // rules are not tried, and the property keeps its default.
                            if (value == null || value == DBNull.Value)
                            {
                                break;
                            }

                            // Properties with setters take the raw reader value. The two read-only
                            // date properties are filled through their backing fields below.
                            if (pi.CanWrite)
                            {
                                pi.SetValue(this, value);
                            }
                            else if ((rule.CALNEVIO_Name ?? "") == (TorroTec.CommonFields.Specimen.SpecimenDate ?? ""))
                            {
                                _sampleDate = value.NullSafeDate();
                            }
                            else if ((rule.CALNEVIO_Name ?? "") == (TorroTec.CommonFields.Location.DateOfAdmission ?? ""))
                            {
                                _dateOfHospitalisationVisit = value.NullSafeDate();
                            }

                            break;
                        }
                    }
                }
            }

            // Receives the unmapped pathogen code, not the mapped PATHOGEN value.
            PopulateExportSpecificIsolateFields(
                measurementReader, 
                interpretationReader, 
                readerDataFields, 
                antibioticLookup, 
                guidelineDrugCodeSets, 
                _pathogen);
        }

        public abstract override string ToString();

        /// <summary>
        /// Static, so the seed of secret word, laboratory code and country is read once, when the
        /// type is first used. Every hashed identifier in a run shares this seed.
        /// </summary>
        protected static Hashing LineListingHasher = new Hashing(Globals.Laboratory.EncryptionSettings.SecretWord + Globals.Laboratory.LaboratoryCode + Globals.Laboratory.CountryCode);

        protected class LineListingDrugResult
        {
            /// <summary>
            /// Thirteen empties, one per entry of GetCommonExportValues, in the same order.
            /// </summary>
            public static readonly IEnumerable<string> EmptyCommonExportValueTemplate = [string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty];
            /// <summary>
            /// Matches runs of digits and dots, so "&lt;=0.5" gives value "0.5" and sign "&lt;=".
            /// </summary>
            private static Regex NumericRegex { get; set; } = new Regex(@"(\.|\d)+", RegexOptions.Compiled | RegexOptions.CultureInvariant);

            public LineListingDrugResult(
                IDataReader measurementsReader, 
                IDataReader interpretationsReader,
                string antibioticCode, 
                string guideline, 
                bool applyFungalRestrictions,
                string calnevioOrganismCode,
                Dictionary<string, Dictionary<string, Dictionary<Drug.TestCodes, List<string>>>> antibioticLookup)
            {
                REFERENCEGUIDELINESSIR = guideline;
                ANTIBIOTIC = antibioticCode;

                //Etest
                if(antibioticLookup.ContainsKey(guideline) && antibioticLookup[guideline].ContainsKey(antibioticCode) && antibioticLookup[guideline][antibioticCode].ContainsKey(TorroTec.Drug.TestCodes.ETest))
                {
                    var etKey = antibioticLookup[guideline][antibioticCode][TorroTec.Drug.TestCodes.ETest].First();
                    var etResult = measurementsReader[etKey].NullSafeString();
                    // Blank results and values in IgnoredMeasurements leave value and sign unset.
                    if(!string.IsNullOrWhiteSpace(etResult) && !ExportLibrary.IgnoredMeasurements.Contains(etResult))
                    {
                        var matches = NumericRegex.Matches(etResult);
                        if(matches.Count > 0)
                        {
                            RESULTETESTVALUE = matches[0].Value;
                            // The sign is everything left after removing the first numeric run,
                            // e.g. ">256" -> ">". If the number repeats, every occurrence is
                            // removed.
                            RESULTETESTSIGN = etResult.Replace(matches[0].Value, string.Empty);
                        }
                    }

                    // With fungal restrictions on, an interpretation is read only for organism and
                    // drug pairs listed in DrugBugInterpretationRestrictions. Otherwise the SIR
                    // stays null.
                    if (!applyFungalRestrictions || (FungalExportType.DrugBugInterpretationRestrictions.ContainsKey(calnevioOrganismCode) && FungalExportType.DrugBugInterpretationRestrictions[calnevioOrganismCode].Contains(antibioticCode)))
                    {
                        var result = interpretationsReader[etKey].NullSafeString();
                        RESULTETESTSIR = FormatInterpretation(etResult, result);
                    }
                }

                //MIC
                if (antibioticLookup.ContainsKey(guideline) && antibioticLookup[guideline].ContainsKey(antibioticCode) && antibioticLookup[guideline][antibioticCode].ContainsKey(TorroTec.Drug.TestCodes.MIC))
                {
                    var micKey = antibioticLookup[guideline][antibioticCode][TorroTec.Drug.TestCodes.MIC].First();
                    var micResult = measurementsReader[micKey].NullSafeString();
                    if(!string.IsNullOrWhiteSpace(micResult) && !ExportLibrary.IgnoredMeasurements.Contains(micResult))
                    {
                        var matches = NumericRegex.Matches(micResult);
                        if(matches.Count > 0)
                        {
                            RESULTMICVALUE = matches[0].Value;
                            RESULTMICSIGN = micResult.Replace(matches[0].Value, string.Empty);
                        }
                    }

                    if (!applyFungalRestrictions || (FungalExportType.DrugBugInterpretationRestrictions.ContainsKey(calnevioOrganismCode) && FungalExportType.DrugBugInterpretationRestrictions[calnevioOrganismCode].Contains(antibioticCode)))
                    {
                        var result = interpretationsReader[micKey].NullSafeString();
                        RESULTMICSIR = FormatInterpretation(micResult, result);
                    }
                }

                //Zone
                if(antibioticLookup.ContainsKey(guideline) && antibioticLookup[guideline].ContainsKey(antibioticCode) && antibioticLookup[guideline][antibioticCode].ContainsKey(TorroTec.Drug.TestCodes.Disk))
                {
                    // Each disk potency column is tried in lookup order, and the first that yields
                    // a value or an interpretation is kept.
                    foreach(var potency in antibioticLookup[guideline][antibioticCode][TorroTec.Drug.TestCodes.Disk])
                    {
                        var zoneResult = measurementsReader[potency].NullSafeString();
                        if(!string.IsNullOrWhiteSpace(zoneResult) && !ExportLibrary.IgnoredMeasurements.Contains(zoneResult))
                        {
                            var matches = NumericRegex.Matches(zoneResult);
                            if(matches.Count > 0)
                            {
                                RESULTZONEVALUE = matches[0].Value;
                            }
                        }

                        if (!applyFungalRestrictions || (FungalExportType.DrugBugInterpretationRestrictions.ContainsKey(calnevioOrganismCode) && FungalExportType.DrugBugInterpretationRestrictions[calnevioOrganismCode].Contains(antibioticCode)))
                        {
                            var result = interpretationsReader[potency].NullSafeString();
                            RESULTZONESIR = FormatInterpretation(zoneResult, result);
                        }

                        // A potency with nothing recorded is skipped, and the first one with a
                        // value or an interpretation stops the loop.
                        if(!string.IsNullOrWhiteSpace(RESULTZONEVALUE) || !string.IsNullOrWhiteSpace(RESULTZONESIR))
                        {
                            // Skip(1) matches the lookup build, which also skips element 0. First
                            // throws if no lab drug has this complete code.
                            DISKLOAD = Globals.s_labDrugs.Skip(1).First(d => d.DrugCodeComplete == potency).DiskPotency;
                            break;
                        }
                    }
                }

                // Priority is Etest, then MIC, then zone. SIR is null when none of them produced
                // an interpretation.
                SIR = new [] {RESULTETESTSIR, RESULTMICSIR, RESULTZONESIR}.FirstOrDefault(v =>
                    !string.IsNullOrWhiteSpace(v));
            }

            /// <summary>
            /// Exact S, I, R and SDD pass through unchanged. A trailing question mark is dropped,
            /// NS and NS? become R, and anything else, including empty, becomes Uninterpretable.
            /// A method column with neither a measurement nor an interpretation was not tested
            /// this way, so it gives no interpretation at all (null).
            /// </summary>
            private static string FormatInterpretation(string measurement, string interpretation)
            {
                if (string.IsNullOrWhiteSpace(measurement) && string.IsNullOrWhiteSpace(interpretation))
                {
                    return null;
                }

                var unqualifiedInterpretation = interpretation ?? "";
                if (unqualifiedInterpretation == (InterpretationCodes.Susceptible ?? "") ||
                    unqualifiedInterpretation == (InterpretationCodes.Intermediate ?? "") ||
                    unqualifiedInterpretation == (InterpretationCodes.Resistant ?? "") ||
                    unqualifiedInterpretation == (InterpretationCodes.SusceptibleDoseDependent ?? "") //So perhaps a decided omission from CALNEVIO, but late in analysis they determined had to be added as requested by WHO
                ) {
                    return interpretation;
                }

                if (unqualifiedInterpretation == InterpretationCodes.Susceptible + InterpretationCodes.QuestionMark)
                {
                    return InterpretationCodes.Susceptible;
                }

                if (unqualifiedInterpretation == (InterpretationCodes.NonSusceptible ?? "") ||
                    unqualifiedInterpretation == InterpretationCodes.NonSusceptible + InterpretationCodes.QuestionMark ||
                    unqualifiedInterpretation == InterpretationCodes.Resistant + InterpretationCodes.QuestionMark)
                {
                    return InterpretationCodes.Resistant;
                }

                if (unqualifiedInterpretation == InterpretationCodes.Intermediate + InterpretationCodes.QuestionMark)
                {
                    return InterpretationCodes.Intermediate;
                }

                if (unqualifiedInterpretation == InterpretationCodes.SusceptibleDoseDependent + InterpretationCodes.QuestionMark)
                {
                    return InterpretationCodes.SusceptibleDoseDependent;
                }
                
                return InterpretationCodes.Uninterpretable;
            }
            
            /// <summary>
            /// Only an SIR equal to the Uninterpretable code excludes a result. A null SIR still
            /// counts as exportable.
            /// </summary>
            public bool IsExportable()
            { 
                return (SIR ?? "") != (InterpretationCodes.Uninterpretable ?? "");
            }
            private string _antibiotic;
            public string ANTIBIOTIC
            {
                get => _antibiotic;
                set { _antibiotic = value; }
            }
            private string _sir;
            public string SIR
            {
                get => _sir;
                set { _sir = value; }
            }
            private string _referenceGuidelinesSir;
            public string REFERENCEGUIDELINESSIR {
                get => _referenceGuidelinesSir;
                set { _referenceGuidelinesSir = value; }
            }
            private string _diskLoad;
            public string DISKLOAD {
                get => _diskLoad;
                set { _diskLoad = value; }
            }
            private string _resultEtestSign;
            public string RESULTETESTSIGN {
                get => _resultEtestSign;
                set { _resultEtestSign = value; }
            }
            private string _resultEtestValue;
            public string RESULTETESTVALUE {
                get => _resultEtestValue;
                set { _resultEtestValue = value; }
            }
            private string _resultEtestSir;
            public string RESULTETESTSIR {
                get => _resultEtestSir;
                set { _resultEtestSir = value; }
            }
            private string _resultZoneValue;
            public string RESULTZONEVALUE {
                get => _resultZoneValue;
                set { _resultZoneValue = value; }
            }
            private string _resultZoneSign;
            public string RESULTZONESIGN {
                get => _resultZoneSign;
                set { _resultZoneSign = value; }
            }
            private string _resultZoneSir;
            public string RESULTZONESIR {
                get => _resultZoneSir;
                set { _resultZoneSir = value; }
            }
            private string _resultMicSign;
            public string RESULTMICSIGN
            {
                get => _resultMicSign;
                set { _resultMicSign = value; }
            }
            private string _resultMicValue;
            public string RESULTMICVALUE {
                get => _resultMicValue;
                set { _resultMicValue = value; }
            }
            private string _resultMicSir;
            public string RESULTMICSIR {
                get => _resultMicSir;
                set { _resultMicSir = value; }
            }
            /// <summary>
            /// Codes are listed in the fixed order Z, M, E and joined by "#", e.g. zone and MIC
            /// give "Z#M". No test gives "".
            /// </summary>
            public string PERFORMED_TEST
            {
                get
                {
                    var tableData = new List<string>();
                    if(!string.IsNullOrEmpty(RESULTZONESIR) || !string.IsNullOrEmpty(RESULTZONEVALUE))
                    {
                        tableData.Add("Z");
                    }

                    if (!string.IsNullOrEmpty(RESULTMICSIR) || !string.IsNullOrEmpty(RESULTMICVALUE))
                    {
                        tableData.Add("M");
                    }

                    if (!string.IsNullOrEmpty(RESULTETESTSIR) || !string.IsNullOrEmpty(RESULTETESTVALUE))
                    {
                        tableData.Add("E");
                    }

                    return string.Join("#", tableData);
                }
            }
            /// <summary>
            /// The order must match the export header and EmptyCommonExportValueTemplate.
            /// </summary>
            public IEnumerable<string> GetCommonExportValues()
            {
                return [
                    ANTIBIOTIC,
                    SIR,
                    REFERENCEGUIDELINESSIR,
                    DISKLOAD,
                    RESULTETESTSIGN,
                    RESULTETESTVALUE,
                    RESULTETESTSIR,
                    RESULTZONEVALUE,
                    RESULTZONESIGN,
                    RESULTZONESIR,
                    RESULTMICSIGN,
                    RESULTMICVALUE,
                    RESULTMICSIR];
            }
        }

        protected abstract List<string> GetHeader();

        /// <summary>
        /// The first and second repeated column sets, in header order. Subclasses place antibiotic
        /// values around them.
        /// </summary>
        protected IEnumerable<string> GetRepetedNonAntibioticValues_FirstSet() => [COUNTRY, YEAR, HCF_ID, HCF_TYPE, HOSPITALUNITTYPE];
        protected IEnumerable<string> GetRepetedNonAntibioticValues_SecondSet() => [AGE, GENDER, PATIENTTYPE, DATEOFHOSPITALISATION_VISIT, PATIENTCOUNTER, LABORATORYCODE, SAMPLE_DATE, ISOLATEID, SPECIMEN, PATHOGEN];
        
        /// <summary>
        /// Exports the data to a test export
        /// </summary>
        /// <param name="exportFilePath"></param>
        /// <param name="exportFileName"></param>
        /// <param name="startDate"></param>
        /// <param name="endDate"></param>
        protected static void GenerateCommonExport<T>(
            FileNameInfo[] inputFiles,
            bool encryptSpecimenNumber_,
            int dataYear,
            string reportFilePath,
            string reportFileName,
            string exportFilePath,
            string exportFileName,
            DateTime startDate = default, 
            DateTime endDate = default) where T: WelveTecBase, new()
        {

            // Statics are shared by all instances, so concurrent exports with different settings
            // would interfere.
            s_hashSpecimenNumber = encryptSpecimenNumber_;
            s_year = dataYear;


            // {{0}} survives interpolation as {0}, so string.Format can later insert the table
            // number.
            string qry = $"SELECT * FROM [{{0}} - {TorroTec.TorroTec_Resources.Resources.IsolateListing}] ORDER BY [ROW_IDX]";

            // A random file name keeps runs from colliding. Registering it as a temp file lets it
            // be cleaned up later.
            var ll_Source = Guid.NewGuid() + ".sqlite";
            FileHelper.AddTempFile(ll_Source, Globals.s_tempFiles, Globals.TemporaryFilesPath);

            AnalysisExportFiles ll_AnalysisExport = new AnalysisExportFiles
            {
                NumExportFiles = 1,
                OutputFileFormat = TorroTec.DataFileFormats.SQLite,
                FirstExportFilePath = Globals.TemporaryFilesPath,
                FirstExportFileName = ll_Source,
                SecondExportFileName = string.Empty,
                SecondExportFilePath = string.Empty
            };
            if (RunReport(reportFilePath, reportFileName, inputFiles, ll_AnalysisExport, startDate, endDate))
            {

                // The path is built by concatenation, so TemporaryFilesPath is expected to end
                // with a separator.
                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + ll_Source, false)))
                {
                    connection.Open();
                    var tables = SQLite_Database.GetTables(connection);
                    var isolateReportTables = DatabaseHelper.GetTablesMatchingPattern(tables, TorroTec.TorroTec_Resources.Resources.IsolateListing);

                    using (var sourceFile = new StreamWriter(exportFilePath + exportFileName))
                    {
                        // The header comes from a throwaway instance because GetHeader is an
                        // instance member.
                        sourceFile.WriteLine(((IEnumerable<string>)Activator.CreateInstance<T>().GetHeader()).ToLine(","));

                        // Report tables come in pairs named "{n} - IsolateListing": odd n holds
                        // measurements and n+1 holds the matching interpretations. That is why the
                        // loop steps by 2 and starts at 1.
                        for (int i = 1; i <= isolateReportTables.Count; i += 2)
                        {
                            using (var cmd = new SQLiteCommand(string.Format(qry, i), connection))
                            using (var measurementReader = cmd.ExecuteReader())
                            {
                                var readerDataFields = new Dictionary<string, int>();
                                // Maps column names to ordinals. A duplicate column name would
                                // make Add throw.
                                for (int x = 0; x < measurementReader.FieldCount; x++)
                                    readerDataFields.Add(measurementReader.GetName(x), x);

                                //Going to build a lookup table here for future processing.
                                var antibioticLookup = new Dictionary<string, Dictionary<string, Dictionary<TorroTec.Drug.TestCodes, List<string>>>>();
                                // Only drugs that have a column in this table enter the lookup,
                                // keyed guideline -> drug -> test method -> column names.
                                foreach (var drug in Globals.s_labDrugs.Skip(1))
                                {
                                    if (readerDataFields.ContainsKey(drug.DrugCodeComplete))
                                    {
                                        if (antibioticLookup.ContainsKey(drug.DrugGuideline))
                                        {
                                            if (antibioticLookup[drug.DrugGuideline].ContainsKey(drug.DrugCode))
                                            {
                                                //we have the guideline, drug, now add the test method if not already there
                                                if (antibioticLookup[drug.DrugGuideline][drug.DrugCode].ContainsKey(drug.TestMethod))
                                                {
                                                    antibioticLookup[drug.DrugGuideline][drug.DrugCode][drug.TestMethod].Add(drug.DrugCodeComplete);
                                                }
                                                else
                                                {
                                                    var dList = new List<string>() { drug.DrugCodeComplete };
                                                    antibioticLookup[drug.DrugGuideline][drug.DrugCode].Add(drug.TestMethod, dList);
                                                }
                                            }
                                            else
                                            {
                                                var dList = new List<string>() { drug.DrugCodeComplete };
                                                var tm = new Dictionary<TorroTec.Drug.TestCodes, List<string>>() { { drug.TestMethod, dList } };
                                                antibioticLookup[drug.DrugGuideline].Add(drug.DrugCode, tm);
                                            }
                                        }
                                        else
                                        {
                                            var dList = new List<string>() { drug.DrugCodeComplete };
                                            var tm = new Dictionary<TorroTec.Drug.TestCodes, List<string>>() { { drug.TestMethod, dList } };
                                            var attr = new Dictionary<string, Dictionary<TorroTec.Drug.TestCodes, List<string>>>() { { drug.DrugCode, tm } };
                                            antibioticLookup.Add(drug.DrugGuideline, attr);
                                        }
                                    }
                                }

                                // Flattened guideline and drug pairs, one per antibiotic to export
                                // for each isolate.
                                var guidelineDrugCodeSets = antibioticLookup.Keys.SelectMany(guideline => antibioticLookup[guideline].Keys.Select(drugCode => new Tuple<string, string>(guideline, drugCode))).ToList();

                                using (var interpretationCmd = new SQLiteCommand(string.Format(qry, i + 1), connection))
                                using (var interpretationReader = interpretationCmd.ExecuteReader())
                                {
                                    // Both readers advance together and are paired only by
                                    // position, which both queries take from ORDER BY [ROW_IDX].
                                    // Reading stops as soon as either table runs out.
                                    while (measurementReader.Read() && interpretationReader.Read())
                                    {
                                        var export = Activator.CreateInstance<T>();
                                        export.PopulateIsolateFields(measurementReader, interpretationReader, readerDataFields, antibioticLookup, guidelineDrugCodeSets);

                                        var isolateValue = export.ToString();

                                        sourceFile.WriteLine(isolateValue);
                                    }
                                }
                            }
                        }
                    }
                }
            }

        }

        private static bool RunReport(
            string reportFilePath,
            string reportFileName,
            FileNameInfo[] inputFiles,
            AnalysisExportFiles outputFileInfo,
            DateTime startDate = default,
            DateTime endDate = default)
        {
            // Load the report components
            var reportComponents = new ReportComponent[2];
            // Only index 1 is filled, so these arrays are used 1-based.
            var componentIndices = new bool[2];
            {
                
                reportComponents[1].ComponentFilePath = reportFilePath;
                reportComponents[1].ComponentFileName = reportFileName;
                componentIndices[1] = true;
            }

            if (!Globals.CancelAnalysis)
            {


                // Setup the options for the analysis
                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                Globals.s_saTScanClusterCount = 0;

                Criteria[] analysisFilters = new Criteria[1];

                // The date filter applies only when both dates are set and start is not after end.
                // Otherwise analysisFilters keeps one empty slot.
                if(startDate != DateTime.MinValue && (startDate != DateTime.MinValue && endDate != DateTime.MinValue) && startDate <= endDate)
                {
                    Criteria[] analysisFiltersDefined = new Criteria[2];
                    analysisFiltersDefined[1] = new Criteria()
                    {
                        StartDate = startDate,
                        EndDate = endDate,
                        FieldName = TorroTec.CommonFields.Specimen.SpecimenDate,
                        VariableFieldNumber = Array.FindIndex(Globals.s_labDataFields.Skip(1).ToArray(), (DataField f) => f.dbName == TorroTec.CommonFields.Specimen.SpecimenDate) + 1
                    };
                    analysisFilters = analysisFiltersDefined;
                }
                
                var analysisName = "QUICK_ANALYSIS";
                OutputModes outputMode = OutputModes.File;
                // Run the analysis
                bool reportGeneratedOK = true;
                bool ExecuteAsTask = true;
                int analysisSessionID = 0;

                modAnalysisRoutines.MacroAnalyses.ReadRunReport(
                    ref analysisName,
                    ref reportFilePath,
                    reportFileName,
                    ref reportComponents,
                    ref componentIndices,
                    ref inputFiles,
                    ref analysisFilters,
                    ref outputMode,
                    ref outputFileInfo,
                    ref reportGeneratedOK,
                    ref ExecuteAsTask,
                    ref analysisSessionID);

                // Success is judged by whether the SQLite output file exists, not by
                // reportGeneratedOK.
                return File.Exists(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName);
            }

            // Reached only when the analysis was cancelled before it started.
            return false; //user cancelled actual export
        }
    }
}
