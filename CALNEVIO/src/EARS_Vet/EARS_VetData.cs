/*
 * Turns one database row per isolate into delimited EARS-Vet export lines, one line per antibiotic
 * measurement. The EarsVetRecord constructor fills its private string properties by reflection
 * from reader columns named through DataFields.PropertyLookup. It reads the testing date
 * separately and builds an Antibiotic for each lab drug whose column holds a non-blank value.
 * GenerateExportRowsForIsolate then maps the stored raw values to export codes through the
 * property getters and joins the isolate columns around each Antibiotic's Export output.
 * IsBacteria classifies the stored organism code through a lookup cached in a static dictionary
 * shared by all records.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Reflection;
using System.Data;
using TorroTec;

namespace CALNEVIO.EARS_Vet
{
    /// <summary>
    /// A drug measurement (an isolate can have many of these).
    /// </summary>
    public class Antibiotic
    {
        private readonly Drug.TestCodes _astTechnique;
        private readonly string _astStandard;
        private readonly string _astStandardOther;
        private readonly string _antimicrobialAgent;
        private readonly string _diskDiameterOrMicValue;
        /// <summary>
        /// Left unassigned unless the technique is disk diffusion, so for every other technique the
        /// getter receives null.
        /// </summary>
        private readonly string _diskConcentration;

        /// <summary>
        /// Drug measurement (AMN_AHD_ANTIBIOTIC)
        /// </summary>
        public Antibiotic(Drug drug, string measurement, string astStandardOther)
        {
            _astTechnique = drug.TestMethod;
            _astStandard = drug.DrugGuideline;
            _astStandardOther = astStandardOther;
            _antimicrobialAgent = drug.DrugNameEnglish;
            _diskDiameterOrMicValue = measurement;
            // Only disk diffusion carries a disk potency; for MIC and any other test code the
            // concentration field stays null.
            if (_astTechnique == Drug.TestCodes.DD)
            {
                _diskConcentration = drug.DiskPotency;
            }
        }

        /// <summary>
        /// Splits the measurement into two parts. The first is the technique label, which the
        /// record writes before the AST instrument column. The second is the five values that
        /// follow that column, in the order standard, standard other, agent, measurement and disk
        /// concentration.
        /// </summary>
        public Tuple<string, string[]> Export()
        {
            return new Tuple<string, string[]>(AST_Technique,
                new string[] { AST_Standard, AST_Standard_Other, AntimicrobialAgent, DiskDiameterOrMicValue, DiskConcentration });
        }

        private string AST_Technique
        {
            get
            {
                // Only DD and MIC have labels; any other test code exports an empty technique
                // column.
                switch (_astTechnique)
                {
                    case Drug.TestCodes.DD:
                        return "disk diffusion";
                    case Drug.TestCodes.MIC:
                        return "broth microdilution";
                    default:
                        return string.Empty;
                }
            }
        }
        private string AST_Standard
        {
            get
            {
                // A blank guideline exports empty rather than the Other code that the default
                // branch would give.
                if (string.IsNullOrWhiteSpace(_astStandard))
                {
                    return string.Empty;
                }
                // Exact, case-sensitive comparison against the engine's guideline names: CLSI and
                // EUCAST pass through unchanged and SFM is renamed. Any other non-blank name
                // exports Constants.OtherCode, with the record's AST_Standard_Other text exported
                // in the next column.
                switch (_astStandard ?? "")
                {
                    case var expression when expression == (AMR_Engine.Antibiotic.GuidelineNames.CLSI ?? ""):
                        return AMR_Engine.Antibiotic.GuidelineNames.CLSI;
                    case var expression when expression == (AMR_Engine.Antibiotic.GuidelineNames.EUCAST ?? ""):
                        return AMR_Engine.Antibiotic.GuidelineNames.EUCAST;
                    case var expression when expression == (AMR_Engine.Antibiotic.GuidelineNames.SFM ?? ""):
                        return "CA-SFM Vet"; // special EARS-Vet isolate naming convention
                    default:
                        return Constants.OtherCode;
                }
            }
        }

        private string AST_Standard_Other
        {
            // Comes from the isolate row, not the drug, so every Antibiotic of one record carries
            // the same value.
            get { return _astStandardOther.NullSafeString(); }
        }

        private string AntimicrobialAgent
        {
            get { return _antimicrobialAgent.NullSafeString(); }
        }

        private string DiskDiameterOrMicValue
        {
            get { return _diskDiameterOrMicValue.NullSafeString(); }
        }

        private string DiskConcentration
        {
            get { return _diskConcentration.NullSafeString(); }
        }

        /// <summary>
        /// Public static set of 47 three-letter antibiotic codes, compared case-sensitively by the
        /// default string comparer.
        /// </summary>
        public static readonly HashSet<string> ProtocolAntibiotics = new HashSet<string>()
        {
            "AMX", "AMC", "AMP", "LEX", "CEP",
            "CZO", "FEP", "CTX", "FOV", "FOX",
            "CPD", "CEQ", "CAZ", "CRO", "TIO",
            "CHL", "CIP", "COL", "DAP", "DOX",
            "ENR", "ETP", "ERY", "FLR", "FLM",
            "GEN", "IPM", "LIN", "LNZ", "MAR",
            "MEM", "MFX", "NAL", "NEO", "OXA",
            "OXY", "PEN", "TZP", "RIF", "STR",
            "SXT", "TCY", "TIA", "TGC", "TIL",
            "TUL", "VAN"
        };
    }

    /// <summary>
    /// Lab ID (1 to unlimited isolates to 1 lab ID)
    /// </summary>
    public class EarsVetRecord
    {
        private string _isolateNumber; // Laboratory ID (AMN_AHD_LABID)
        private string _countryOfAnimalThreeCharacters; // Country Of Animal (AMN_AHD_COUNTRY)
        private string _yearOfTesting; // Year Of Testing (AMN_AHD_YEAR)
        private string _animalSpecies; // Animal Species (AMN_AHD_ANIMAL)
        private string _ageCategory; // Age Category (AMN_AHD_AGE)
        private string _infectionType; // Infection Type (AMN_AHD_INFECTN)
        private string _specimenType; // Infection Site on Age Category (AMN_AHD_INF_SITE)
        private string _bacterialSpecies; // Bacterial Species (AMN_AHD_SPECIES)
        private string _astInstrument; // AST Instrument (AMN_AHD_AST_INST)
        private string _virulenceTestingTechnique; // Virulence Testing Technique (AMN_AHD_VIR_TEST)
        private string _virulenceTestingTechniqueOther; // Virulence Testing Technique Other (AMN_AHD_VIR_OTHER)
        private string _virulentStrain; // Virulent Strain (AMN_AHD_VIRULENCE)
        private string _esblConfirmationTechnique; // ESBL Confirmation Technique (AMN_AHD_ESBL_TEST)
        private string _esblConfirmationTechniqueOther; // ESBL Confirmation Technique Other (AMN_AHD_ESBL_OTHER)
        private string _esblProfile; // ESBL Profile (AMN_AHD_ESBL_PROF)
        private string _ampCConfirmationTechnique; // AmpC Confirmation Technique (AMN_AHD_AMPC_TEST)
        private string _ampCConfirmationTechniqueOther; // AmpC Confirmation Technique Other (AMN_AHD_AMPC_OTHER)
        private string _ampCPhenotype; // AmpC Phenotype (AMN_AHD_AMPC_PHEN)
        private string _pcrMecA; // PCR mecA (AMN_AHD_MECA)
        private string _pcrMecC; // PCR mecC (AMN_AHD_MECC)
        /// <summary>
        /// A DateTime rather than a string, so it is loaded through SetTestingDate instead of the
        /// reflective setter path; it stays DateTime.MinValue when never set.
        /// </summary>
        private DateTime _testingDate; // Testing Date (AMN_AHD_TEST_DATE)
        private string _micPanel; // MIC Panel (AMN_AHD_MIC_PANEL)

        /// <summary>
        /// Filled only by the constructor, in Globals.s_labDrugs order, which is also the order of
        /// the exported lines.
        /// </summary>
        private readonly List<Antibiotic> _antibiotics = new List<Antibiotic>();

        /// <summary>
        /// Loads one isolate row. Every writable non-public instance property is filled from the
        /// reader column whose CALNEVIO name DataFields.PropertyLookup gives for it. A new writable
        /// property without a lookup entry makes the indexer throw.
        /// </summary>
        public EarsVetRecord(IDataReader measurementReader, Dictionary<string, int> readerDataFields)
        {
            // Load.
            var properties = typeof(EarsVetRecord).GetProperties(BindingFlags.Instance | BindingFlags.DeclaredOnly | BindingFlags.NonPublic);
            // Only non-public properties declared on EarsVetRecord are visited, so the public
            // IsBacteria and the static fields are ignored; every private property with a setter
            // here takes a string.
            foreach (var p in properties)
            {
                if (p.CanWrite)
                {
                    var dbName = DataFields.PropertyLookup[p.Name].CALNEVIO_Name;
                    // A property whose column is not in this query keeps its null field, and its
                    // getter maps or truncates that null at export time.
                    if (readerDataFields.ContainsKey(dbName))
                    {
                        var val = measurementReader[readerDataFields[dbName]];
                        // SQL NULL leaves the field null; any other value goes to SetValue, which
                        // throws ArgumentException unless it is a string, since every setter here
                        // takes string.
                        if (!(val is DBNull))
                        {
                            p.SetValue(this, val);
                        }
                    }
                }
                else
                {
                    // special case for a property without a setter
                    switch (p.Name)
                    {
                        // TestingDate has no setter because its field is a DateTime; the column is
                        // converted with NullSafeDate and stored through SetTestingDate.
                        case nameof(TestingDate): // Here's that one special case.
                            if (readerDataFields.ContainsKey(DataFields.TestingDate.CALNEVIO_Name))
                            {
                                var date = measurementReader[readerDataFields[DataFields.TestingDate.CALNEVIO_Name]].NullSafeDate();
                                SetTestingDate(date);
                            }
                            break;
                        default:
                            // Any other getter-only private property stops loading here, so one
                            // added later needs its own case.
                            throw new System.Exception($"Missing case for: '{p.Name}'");
                    }
                }
            }

            // get astStandardOther out of measurement fields early, we have to pass it to Antibiotic creator when we run into the std
            string astStandardOther = string.Empty;
            // Read before the drug loop because every Antibiotic is built with it.
            if (readerDataFields.ContainsKey(VetFields.AST_Standard_Other))
            {
                astStandardOther = measurementReader[readerDataFields[VetFields.AST_Standard_Other]].NullSafeString();
            }

            // The first s_labDrugs entry is skipped, ED-coded drugs are excluded, and only drugs
            // whose complete code is a reader column are looked at.
            foreach (var d in Globals.s_labDrugs.Skip(1)
                .Where(d => d.TestMethod != Drug.TestCodes.ED && readerDataFields.ContainsKey(d.DrugCodeComplete)))
            {
                // Export a non-blank measurement value for an antibiotic
                var m = measurementReader[readerDataFields[d.DrugCodeComplete]].NullSafeString().Trim();
                // An empty or whitespace-only drug column creates no Antibiotic and so no export
                // line.
                if (!string.IsNullOrWhiteSpace(m))
                {
                    var antibiotic = new Antibiotic(d, m, astStandardOther);
                    _antibiotics.Add(antibiotic);
                }
            }
        }

        /// <summary>
        /// Returns one delimited line per Antibiotic, each ended by AppendLine, or an empty string
        /// when the isolate has no measurements. Each line has 29 columns: the nine isolate fields
        /// (partner third), the technique, the AST instrument, the five drug values, then the
        /// thirteen trailing fields.
        /// </summary>
        public string GenerateExportRowsForIsolate(string partner)
        {
            // Export rows, one for each antibiotic measurement of a lab result for an isolate.
            var row1 = new string[]
            {
                IsolateID,
                CountryOfAnimal,
                partner,
                YearOfTesting,
                AnimalSpecies,
                AgeCategory,
                InfectionType,
                SpecimenType,
                BacterialSpecies
            };
            // The isolate columns are mapped once here and reused for every drug line. Example: an
            // isolate with two results gives two lines that differ only in columns 10 and 12 to
            // 16.
            string row2 = AST_Instrument;
            var row3 = new string[]
            {
                VirulenceTestingTechnique,
                VirulenceTestingTechniqueOther,
                VirulentStrain,
                ESBL_ConfirmationTechnique,
                ESBL_ConfirmationTechniqueOther,
                ESBL_Profile,
                AmpC_ConfirmationTechnique,
                AmpC_ConfirmationTechniqueOther,
                AmpC_Phenotype,
                PCR_mecA,
                PCR_mecC,
                TestingDate,
                MIC_Panel
            };

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            foreach (var antibiotic in _antibiotics)
            {
                var drugData = antibiotic.Export();
                // Places the drug's technique between the isolate block and the instrument,
                // followed by its five values and then the trailing block, joined by ToLine with
                // Constants.Delimiter.
                var line = row1.Concat(new string[] { drugData.Item1, row2 }).Concat(drugData.Item2).Concat(row3).ToLine(Constants.Delimiter, false, "\"\"");
                sb.AppendLine(line);
            }
            return sb.ToString();
        }


        /// <summary>
        /// Is the 'Bacterial Species' classified as a bacteria, or some other microorganism.
        /// This value will be blank for non-bacteria, so we need to look the organism up
        /// to see if it's a bacteria (E. coli, S. aureus, ...) or some other kind of microorganism (C. albicans, A. fumigatus, ...).
        /// We'll save results in a dictionary for quicker lookups.
        /// </summary>
        public bool IsBacteria
        {
            get
            {
                // A blank species code is never looked up or cached and counts as not bacterial.
                if (!string.IsNullOrWhiteSpace(_bacterialSpecies))
                {
                    // The cache is static, so one organism lookup per distinct code serves every
                    // record; keys compare case-sensitively.
                    if (s_bacterialOrganisms.ContainsKey(_bacterialSpecies))
                    {
                        return s_bacterialOrganisms[_bacterialSpecies];
                    }
                    else
                    {
                        var bugx = new Organism() { Code = _bacterialSpecies };
                        // MatchOrganism receives the organism by ref and its TypeString is read
                        // afterwards; bacterial means that type is one of the five codes in
                        // s_bacterialOrganismTypeCodes.
                        if (CodeLookup.MatchOrganism(ref bugx, Globals.s_allOrganismsTable))
                        {
                            var result = s_bacterialOrganismTypeCodes.Contains(bugx.TypeString);
                            s_bacterialOrganisms.Add(_bacterialSpecies, result);
                            return result;
                        }
                        else
                        {
                            // An unmatched code is cached as false so it is not searched again,
                            // then falls through to the false return.
                            s_bacterialOrganisms.Add(_bacterialSpecies, false);
                        }

                    }
                }
                return false;
            }
        }

        #region export item properties

        /// <summary>
        /// Each export property pairs a raw setter, used by the reflective loader, with a getter
        /// that maps the raw value to an export code or passes it through Truncate with the field's
        /// MaxLength.
        /// </summary>
        private string IsolateID
        {
            get { return _isolateNumber.NullSafeString().Truncate(DataFields.IsolateID.MaxLength); }
            set { _isolateNumber = value; }
        }
        private string CountryOfAnimal
        {
            get { return DataFields.CountryOfAnimal.MapToExportCode(_countryOfAnimalThreeCharacters); }
            set { _countryOfAnimalThreeCharacters = value; }
        }
        private string YearOfTesting
        {
            get { return _yearOfTesting.NullSafeString().Truncate(DataFields.YearOfTesting.MaxLength) ; }
            set { _yearOfTesting = value; }
        }
        private string AnimalSpecies
        {
            get { return DataFields.AnimalSpecies.MapToExportCode(_animalSpecies); }
            set { _animalSpecies = value; }
        } 
        private string AgeCategory
        {
            get { return DataFields.AgeCategory.MapToExportCode(_ageCategory); }
            set { _ageCategory = value; }
        }
        private string InfectionType
        {
            get
            {
                // A blank infection type falls back to the specimen type's secondary export code,
                // and with both blank to the field's default. Example: infection blank and
                // specimen set gives MapToSecondaryExportCode(specimen) here, while SpecimenType
                // still exports its primary code.
                if (!string.IsNullOrWhiteSpace(_infectionType))
                {
                    return DataFields.InfectionType.MapToExportCode(_infectionType);
                }
                else if (!string.IsNullOrWhiteSpace(_specimenType))
                {
                    return DataFields.SpecimenType.MapToSecondaryExportCode(_specimenType);
                }
                else
                {
                    return DataFields.InfectionType.UnknownOrBlankCodeDefault;
                }
            }
            set { _infectionType = value; }
        }
        private string SpecimenType
        {
            get { return DataFields.SpecimenType.MapToExportCode(_specimenType); }
            set { _specimenType = value; }
        }
        private string BacterialSpecies
        {
            get { return DataFields.BacterialSpecies.MapToExportCode(_bacterialSpecies); }
            set { _bacterialSpecies = value; }
        }
        private string AST_Instrument
        {
            get { return DataFields.AST_Instrument.MapToExportCode(_astInstrument); }
            set { _astInstrument = value; }
        }
        private string VirulenceTestingTechnique
        {
            get { return DataFields.VirulenceTestingTechnique.MapToExportCode(_virulenceTestingTechnique); }
            set { _virulenceTestingTechnique = value; }
        }
        private string VirulenceTestingTechniqueOther
        {
            get { return _virulenceTestingTechniqueOther.NullSafeString().Truncate(DataFields.VirulenceTestingTechniqueOther.MaxLength); }
            set { _virulenceTestingTechniqueOther = value; }
        }
        private string VirulentStrain
        {
            get { return DataFields.VirulentStrain.MapToExportCode(_virulentStrain); }
            set { _virulentStrain = value; }
        }
        private string ESBL_ConfirmationTechnique
        {
            get { return DataFields.ESBL_ConfirmationTechnique.MapToExportCode(_esblConfirmationTechnique); }
            set { _esblConfirmationTechnique = value; }
        }
        private string ESBL_ConfirmationTechniqueOther
        {
            get { return _esblConfirmationTechniqueOther.NullSafeString().Truncate(DataFields.ESBL_ConfirmationTechniqueOther.MaxLength); }
            set { _esblConfirmationTechniqueOther = value; }
        }
        private string ESBL_Profile
        {
            get { return DataFields.ESBL_Profile.MapToExportCode(_esblProfile); }
            set { _esblProfile = value; }
        }
        private string AmpC_ConfirmationTechnique
        {
            get { return DataFields.AmpC_ConfirmationTechnique.MapToExportCode(_ampCConfirmationTechnique); }
            set { _ampCConfirmationTechnique = value; }
        }
        private string AmpC_ConfirmationTechniqueOther
        {
            get { return _ampCConfirmationTechniqueOther.NullSafeString().Truncate(DataFields.AmpC_ConfirmationTechniqueOther.MaxLength); }
            set { _ampCConfirmationTechniqueOther = value; }
        }
        private string AmpC_Phenotype
        {
            get { return DataFields.AmpC_Phenotype.MapToExportCode(_ampCPhenotype); }
            set { _ampCPhenotype = value; }
        }
        private string PCR_mecA
        {
            get { return DataFields.PCR_mecA.MapToExportCode(_pcrMecA); }
            set { _pcrMecA = value; }
        }
        private string PCR_mecC
        {
            get { return DataFields.PCR_mecC.MapToExportCode(_pcrMecC); }
            set { _pcrMecC = value; }
        }
        /// <summary>
        /// The only place _testingDate is assigned, called from the constructor for the getter-only
        /// TestingDate.
        /// </summary>
        private void SetTestingDate(DateTime testingDate)
        {
            _testingDate = testingDate;
        }
        private string TestingDate
        {
            get
            {
                // A date that was never loaded stays DateTime.MinValue and exports empty; any
                // later date is formatted with Constants.DateFormatString.
                if (_testingDate.NullSafeDate() > DateTime.MinValue)
                    return _testingDate.ToInvarientString(Constants.DateFormatString);
                else return string.Empty;
            }
        }
        private string MIC_Panel
        {
            get { return _micPanel.NullSafeString().Truncate(DataFields.MIC_Panel.MaxLength); }
            set { _micPanel = value; }
        }
        #endregion // end of export fields

        /// <summary>
        /// Case-insensitive, so an organism's TypeString matches whatever its letter case.
        /// </summary>
        private static readonly HashSet<string> s_bacterialOrganismTypeCodes = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase)
        {
            OrganismTypeCodes.GramPositiveOrganisms.Code,
            OrganismTypeCodes.GramNegativeOrganisms.Code,
            OrganismTypeCodes.Anaerobes.Code,
            OrganismTypeCodes.Mycobacteria.Code,
            OrganismTypeCodes.OtherBacteria.Code
        };

        /// <summary>
        /// Cache for IsBacteria keyed by raw species code; this class only adds entries, so they
        /// last as long as the type is loaded.
        /// </summary>
        private static readonly Dictionary<string, bool> s_bacterialOrganisms = new Dictionary<string, bool>(StringComparer.InvariantCulture);
    }
}
