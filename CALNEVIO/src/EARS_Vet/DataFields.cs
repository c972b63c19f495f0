/*
 * Static definitions for the EARS-Vet export, with one ExportDataFieldMap per exported isolate
 * field, each pairing a CALNEVIO field with an export column name and a maximum length. Coded maps
 * also name the EARS-Vet database and the code for unlisted values, while free-text maps (isolate
 * ID, year, testing date, panel and the three Other technique fields) carry only name and length.
 * PropertyLookup finds a map by the name of the property that holds it. ColumnHeaderNames builds
 * the header from the maps' Export_Name values and adds the partner, technique, standard,
 * antibiotic, value and disk concentration columns, which have no map here.
 */
using System.Collections.Generic;
using TorroTec;

/*
 * The EARS-Vet columns: which CALNEVIO field fills each EarsVetRecord property, its export name
 * (the AMN_AHD_ names noted on the record's fields), its length, and for coded fields the map
 * table in EARS-Vet.sqlite ([<CALNEVIO field>_Map]). Codes not in a map export as "Other".
 */
namespace CALNEVIO.EARS_Vet
{
    /// <summary>
    /// Static initializers run in textual order, so the map properties must stay above
    /// PropertyLookup and ColumnHeaderNames; moving either of those above the maps would make them
    /// read null maps.
    /// </summary>
    public class DataFields : ExportDataFieldsBase
    {
        /// <summary>
        /// Shared maximum width for the free-text and coded columns; fields whose values have a
        /// fixed shape give their own lengths below.
        /// </summary>
        private const int TextFieldLength = 50;

        /// <summary>
        /// The isolate ID comes from the specimen number and is given no database, so it has no
        /// code list and is never replaced by the Other code.
        /// </summary>
        public static ExportDataFieldMap IsolateID { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenNumber, "AMN_AHD_LABID", TextFieldLength);
        /// <summary>
        /// A length of 2 allows only two characters, unlike the 50 used for the text columns, so
        /// the mapped country value has to fit that width.
        /// </summary>
        public static ExportDataFieldMap CountryOfAnimal { get; private set; } = new ExportDataFieldMap(VetFields.CountryOfAnimal, "AMN_AHD_COUNTRY", 2, Constants.EARS_Vet_Database, Constants.OtherCode);
        /// <summary>
        /// A length of 4 fits a four-digit year and nothing longer.
        /// </summary>
        public static ExportDataFieldMap YearOfTesting { get; private set; } = new ExportDataFieldMap(VetFields.DataYear, "AMN_AHD_YEAR", 4);
        /// <summary>
        /// Species, age, infection type and specimen type each look up their own map table in the
        /// same database, keyed by their own CALNEVIO field.
        /// </summary>
        public static ExportDataFieldMap AnimalSpecies { get; private set; } = new ExportDataFieldMap(VetFields.AnimalSpecies, "AMN_AHD_ANIMAL", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        /// <summary>
        /// Age group is a common origin field rather than a vet field, so it works in any lab that
        /// defines the standard fields.
        /// </summary>
        public static ExportDataFieldMap AgeCategory { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.AgeGroup, "AMN_AHD_AGE", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        public static ExportDataFieldMap InfectionType { get; private set; } = new ExportDataFieldMap(VetFields.InfectionType, "AMN_AHD_INFECTN", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        /// <summary>
        /// Its map also gives the infection type of a specimen (column Infection_Type), used when
        /// the isolate has no infection type of its own.
        /// </summary>
        public static ExportDataFieldMap SpecimenType { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenType, "AMN_AHD_INF_SITE", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode, "", "Infection_Type");
        /// <summary>
        /// The organism field supplies the bacterial species, and organisms absent from its map
        /// fall under the Other code like any other coded field.
        /// </summary>
        public static ExportDataFieldMap BacterialSpecies { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Organism, "AMN_AHD_SPECIES", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        public static ExportDataFieldMap AST_Instrument { get; private set; } = new ExportDataFieldMap(VetFields.AST_Instrument, "AMN_AHD_AST_INST", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        public static ExportDataFieldMap VirulenceTestingTechnique { get; private set; } = new ExportDataFieldMap(VetFields.VirulenceTestingTechnique, "AMN_AHD_VIR_TEST", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        /// <summary>
        /// The free-text companion of the technique above: it is given no database or Other code,
        /// so it has no code list to match against.
        /// </summary>
        public static ExportDataFieldMap VirulenceTestingTechniqueOther { get; private set; } = new ExportDataFieldMap(VetFields.VirulenceTestingTechnique_Other, "AMN_AHD_VIR_OTHER", TextFieldLength);
        public static ExportDataFieldMap VirulentStrain { get; private set; } = new ExportDataFieldMap(VetFields.VirulentStrain, "AMN_AHD_VIRULENCE", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        /// <summary>
        /// The ESBL and AmpC techniques follow the same pattern: a coded field, then an uncoded
        /// Other field holding free text.
        /// </summary>
        public static ExportDataFieldMap ESBL_ConfirmationTechnique { get; private set; } = new ExportDataFieldMap(VetFields.ESBL_ConfirmationTechnique, "AMN_AHD_ESBL_TEST", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        public static ExportDataFieldMap ESBL_ConfirmationTechniqueOther { get; private set; } = new ExportDataFieldMap(VetFields.ESBL_ConfirmationTechnique_Other, "AMN_AHD_ESBL_OTHER", TextFieldLength);
        /// <summary>
        /// The ESBL profile and the AmpC phenotype come from the common microbiology fields, not
        /// from the vet fields.
        /// </summary>
        public static ExportDataFieldMap ESBL_Profile { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.ESBL, "AMN_AHD_ESBL_PROF", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        public static ExportDataFieldMap AmpC_ConfirmationTechnique { get; private set; } = new ExportDataFieldMap(VetFields.AmpC_ConfirmationTechnique, "AMN_AHD_AMPC_TEST", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        public static ExportDataFieldMap AmpC_ConfirmationTechniqueOther { get; private set; } = new ExportDataFieldMap(VetFields.AmpC_ConfirmationTechnique_Other, "AMN_AHD_AMPC_OTHER", TextFieldLength);
        public static ExportDataFieldMap AmpC_Phenotype { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.AmpC, "AMN_AHD_AMPC_PHEN", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        /// <summary>
        /// The mecA and mecC PCR results each get their own column and their own map table.
        /// </summary>
        public static ExportDataFieldMap PCR_mecA { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.MecA_PCR, "AMN_AHD_MECA", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        public static ExportDataFieldMap PCR_mecC { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.MecC_PCR, "AMN_AHD_MECC", TextFieldLength, Constants.EARS_Vet_Database, Constants.OtherCode);
        /// <summary>
        /// A length of 10 equals the width of the yyyy-MM-dd format in Constants (four-digit year,
        /// two hyphens, two-digit month and day), so a full date fits exactly.
        /// </summary>
        public static ExportDataFieldMap TestingDate { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.AST_Date, "AMN_AHD_TEST_DATE", 10);
        /// <summary>
        /// No standard CALNEVIO field holds the panel; a laboratory field named MIC_PANEL does.
        /// </summary>
        public static ExportDataFieldMap MIC_Panel { get; private set; } = new ExportDataFieldMap("MIC_PANEL", "AMN_AHD_MIC_PANEL", TextFieldLength);

        /// <summary>
        /// The map of each EarsVetRecord property, by property name.
        /// </summary>
        public static readonly Dictionary<string, ExportDataFieldMap> PropertyLookup = new Dictionary<string, ExportDataFieldMap>
        {
            { nameof(IsolateID), IsolateID },
            { nameof(CountryOfAnimal), CountryOfAnimal },
            { nameof(YearOfTesting), YearOfTesting },
            { nameof(AnimalSpecies), AnimalSpecies },
            { nameof(AgeCategory), AgeCategory },
            { nameof(InfectionType), InfectionType },
            { nameof(SpecimenType), SpecimenType },
            { nameof(BacterialSpecies), BacterialSpecies },
            { nameof(AST_Instrument), AST_Instrument },
            { nameof(VirulenceTestingTechnique), VirulenceTestingTechnique },
            { nameof(VirulenceTestingTechniqueOther), VirulenceTestingTechniqueOther },
            { nameof(VirulentStrain), VirulentStrain },
            { nameof(ESBL_ConfirmationTechnique), ESBL_ConfirmationTechnique },
            { nameof(ESBL_ConfirmationTechniqueOther), ESBL_ConfirmationTechniqueOther },
            { nameof(ESBL_Profile), ESBL_Profile },
            { nameof(AmpC_ConfirmationTechnique), AmpC_ConfirmationTechnique },
            { nameof(AmpC_ConfirmationTechniqueOther), AmpC_ConfirmationTechniqueOther },
            { nameof(AmpC_Phenotype), AmpC_Phenotype },
            { nameof(PCR_mecA), PCR_mecA },
            { nameof(PCR_mecC), PCR_mecC },
            { nameof(TestingDate), TestingDate },
            { nameof(MIC_Panel), MIC_Panel }
        };

        /// <summary>
        /// The header, in the column order of EarsVetRecord.GenerateExportRowsForIsolate: isolate
        /// fields, partner, technique, instrument, the drug fields, then the remaining isolate fields.
        /// </summary>
        public static readonly string[] ColumnHeaderNames =
        {
            IsolateID.Export_Name, CountryOfAnimal.Export_Name, "AMN_AHD_PARTNER", YearOfTesting.Export_Name,
            AnimalSpecies.Export_Name, AgeCategory.Export_Name, InfectionType.Export_Name, SpecimenType.Export_Name,
            BacterialSpecies.Export_Name,
            "AMN_AHD_AST_TECH", AST_Instrument.Export_Name,
            "AMN_AHD_AST_STD", "AMN_AHD_AST_STD_OTHER", "AMN_AHD_ANTIBIOTIC", "AMN_AHD_VALUE", "AMN_AHD_DISK_CONC",
            VirulenceTestingTechnique.Export_Name, VirulenceTestingTechniqueOther.Export_Name, VirulentStrain.Export_Name,
            ESBL_ConfirmationTechnique.Export_Name, ESBL_ConfirmationTechniqueOther.Export_Name, ESBL_Profile.Export_Name,
            AmpC_ConfirmationTechnique.Export_Name, AmpC_ConfirmationTechniqueOther.Export_Name, AmpC_Phenotype.Export_Name,
            PCR_mecA.Export_Name, PCR_mecC.Export_Name, TestingDate.Export_Name, MIC_Panel.Export_Name
        };
    }
}
