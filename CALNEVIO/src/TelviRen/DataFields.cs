/*
 * Declares how each exported column is filled: every ExportDataFieldMap pairs a source field,
 * given as a CommonFields or VetFields entry or as a plain string, with the output column name, a
 * size argument and, for coded columns, the code database plus a fallback code. The maps are
 * static properties initialized in text order, and the two collections at the end are built from
 * them, so those collections must stay below the declarations. AllFields is produced by handing
 * this type to GenerateAllFieldsDictionary, while SamplesTableFields is a fixed list of the maps
 * it names.
 */
using System.Collections.Generic;
using TorroTec;

namespace CALNEVIO.TelviRen
{
    public class DataFields : ExportDataFieldsBase
    {
        #region FIELD DEFINITIONS

        // Required and Model A and/or B fields

        public static ExportDataFieldMap YCOORD { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Latitude, "YCOORD", 1);
        /// <summary>
        /// The coordinate maps pass 1 as the size argument, like every coded map and the date map,
        /// while identifier and notes maps pass one of the Constants sizes.
        /// </summary>
        public static ExportDataFieldMap XCOORD { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Longitude, "XCOORD", 1);
        /// <summary>
        /// ID_SITE is the only map given the 20-character size.
        /// </summary>
        public static ExportDataFieldMap ID_SITE { get; private set; } = new ExportDataFieldMap(CommonFields.Location.Ward, "ID_SITE", Constants.TwentyCharField);
        /// <summary>
        /// Coded maps name the code database and Constants.OtherCode as the fallback; ORIGIN and
        /// several other coded maps are followed by a matching notes map at the 255 size.
        /// </summary>
        public static ExportDataFieldMap ORIGIN { get; private set; } = new ExportDataFieldMap(CommonFields.Location.WardType, "ORIGIN", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap ORIGIN_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.OriginNotes, "ORIGIN_NOTES", Constants.TwoFiftyFiveField);
        public static ExportDataFieldMap SPECIES { get; private set; } = new ExportDataFieldMap(VetFields.AnimalSpecies, "SPECIES", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap SPECIES_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.SpeciesNotes, "SPECIES_NOTES", Constants.TwoFiftyFiveField);
        public static ExportDataFieldMap SPECIES_SCALE { get; private set; } = new ExportDataFieldMap(CommonFields.Location.FarmType, "SPECIES_SCALE", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap SPECIES_SCALE_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.SpeciesScaleNotes, "SPECIES_SCALE_NOTES", Constants.TwoFiftyFiveField);

        public static ExportDataFieldMap SPECIES_PROD { get; private set; } = new ExportDataFieldMap(VetFields.AnimalType, "SPECIES_PROD", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap SPECIES_PROD_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.ProductionNotes, "SPECIES_PROD_NOTES", Constants.TwoFiftyFiveField);
        public static ExportDataFieldMap MARKET_CAT { get; private set; } = new ExportDataFieldMap(VetFields.MarketCategory, "MARKET_CAT", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap MARKET_CAT_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.MarketCategoryNotes, "MARKET_CAT_NOTES", Constants.TwoFiftyFiveField);


        /// <summary>
        /// REASON and SPECIMEN take their source from the Specimen and Hidden groups, but their
        /// notes, like every notes map here, come from the CommonFields.PrilaLia group.
        /// </summary>
        public static ExportDataFieldMap REASON { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.Reason, "REASON", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap REASON_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.SpecimenReasonNotes, "REASON_NOTES", Constants.TwoFiftyFiveField);
        /// <summary>
        /// Identifier maps pass no code database argument, only the 255 size.
        /// </summary>
        public static ExportDataFieldMap ID_LAB { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.Laboratory, "ID_LAB", Constants.TwoFiftyFiveField);
        public static ExportDataFieldMap ID_ANIMAL { get; private set; } = new ExportDataFieldMap(CommonFields.Origin.PatientID, "ID_ANIMAL", Constants.TwoFiftyFiveField);
        public static ExportDataFieldMap ID_SAMPLE { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenNumber, "ID_SAMPLE", Constants.TwoFiftyFiveField);
        public static ExportDataFieldMap ID_ISOLATE { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.IsolateNumber, "ID_ISOLATE", Constants.TwoFiftyFiveField);
        public static ExportDataFieldMap SPECIMEN_DATE { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.SpecimenDate, "SPECIMEN_DATE", 1);
        /// <summary>
        /// SPECIMEN reads the numeric specimen type from the Hidden group.
        /// </summary>
        public static ExportDataFieldMap SPECIMEN { get; private set; } = new ExportDataFieldMap(CommonFields.Hidden.SpecimenTypeNumeric, "SPECIMEN", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap SPECIMEN_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.SpecimenNotes, "SPECIMEN_NOTES", Constants.TwoFiftyFiveField);
        /// <summary>
        /// POOLED_SAMPLE names the code database but gives no fallback code, and it is the only map
        /// using the 5-character size.
        /// </summary>
        public static ExportDataFieldMap POOLED_SAMPLE { get; private set; } = new ExportDataFieldMap(CommonFields.Specimen.PooledSampling, "POOLED_SAMPLE", Constants.FiveCharField, Constants.PrilaLia_Code_Database);
        public static ExportDataFieldMap MICROORG { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Organism, "MICROORG", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap MICROORG_SEROTYPE { get; private set; } = new ExportDataFieldMap(CommonFields.Microbiology.Serotype, "MICROORG_SEROTYPE", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        /// <summary>
        /// RES_PHENOTYPE falls back to the full word from Constants.OtherCodeFullText, not the
        /// short code the other coded maps use.
        /// </summary>
        public static ExportDataFieldMap RES_PHENOTYPE { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.ResistancePhenotype, "RES_PHENOTYPE", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCodeFullText);
        public static ExportDataFieldMap CLONE_STRAIN { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.StrainCode, "CLONE_STRAIN", 1, Constants.PrilaLia_Code_Database, TelviRen.Constants.OtherCode);
        public static ExportDataFieldMap STRAIN_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.StrainNotes, "STRAIN_NOTES", Constants.TwoFiftyFiveField);
        public static ExportDataFieldMap GUIDELINE_NOTES { get; private set; } = new ExportDataFieldMap(CommonFields.PrilaLia.GuidelineNotes, "GUIDELINE_NOTES", Constants.TwoFiftyFiveField);

        #region Special Fields Only

        /// <summary>
        /// These maps have no CommonFields source: the first argument is a plain string equal to
        /// the output name, except GUIDELINE_VERSION, whose source is string.Empty.
        /// </summary>
        public class SpecialFields : ExportDataFieldsBase
        {
            /// <summary>
            /// GUIDELINE, MET_AST and INT_CRITERIA name the code database without a fallback code,
            /// while GUIDELINE_VERSION is free text at the 255 size.
            /// </summary>
            public static ExportDataFieldMap GUIDELINE { get; private set; } = new ExportDataFieldMap("GUIDELINE", "GUIDELINE", 1, Constants.PrilaLia_Code_Database);
            public static ExportDataFieldMap GUIDELINE_VERSION { get; private set; } = new ExportDataFieldMap(string.Empty, "GUIDELINE_VERSION", Constants.TwoFiftyFiveField);
            public static ExportDataFieldMap MET_AST { get; private set; } = new ExportDataFieldMap("MET_AST", "MET_AST", 1, Constants.PrilaLia_Code_Database);
            public static ExportDataFieldMap INT_CRITERIA { get; private set; } = new ExportDataFieldMap("INT_CRITERIA", "INT_CRITERIA", 1, Constants.PrilaLia_Code_Database);

            /// <summary>
            /// Model_B_Only does not derive from ExportDataFieldsBase, unlike its enclosing class,
            /// and all of its maps pass 1 and no code database.
            /// </summary>
            public class Model_B_Only
            {
                public static ExportDataFieldMap ANTIBIOTIC { get; private set; } = new ExportDataFieldMap("ANTIBIOTIC", "ANTIBIOTIC", 1);
                public static ExportDataFieldMap CONCG { get; private set; } = new ExportDataFieldMap("CONCG", "CONCG", 1);
                public static ExportDataFieldMap BREAKPOINT { get; private set; } = new ExportDataFieldMap("BREAKPOINT", "BREAKPOINT", 1);
                public static ExportDataFieldMap S { get; private set; } = new ExportDataFieldMap("S", "S", 1);
                public static ExportDataFieldMap I { get; private set; } = new ExportDataFieldMap("I", "I", 1);
                public static ExportDataFieldMap R { get; private set; } = new ExportDataFieldMap("R", "R", 1);
                public static ExportDataFieldMap WILD { get; private set; } = new ExportDataFieldMap("WILD", "WILD", 1);
                public static ExportDataFieldMap NON_WILD { get; private set; } = new ExportDataFieldMap("NON_WILD", "NON_WILD", 1);
                public static ExportDataFieldMap UNK_NO_AST { get; private set; } = new ExportDataFieldMap("UNK_NO_AST", "UNK_NO_AST", 1);
                public static ExportDataFieldMap UNK_NO_BP { get; private set; } = new ExportDataFieldMap("UNK_NO_BP", "UNK_NO_BP", 1);
                public static ExportDataFieldMap N_SAMPLES { get; private set; } = new ExportDataFieldMap("N_SAMPLES", "N_SAMPLES", 1);
                public static ExportDataFieldMap N_POSITIVE { get; private set; } = new ExportDataFieldMap("N_POSITIVE", "N_POSITIVE", 1);
                public static ExportDataFieldMap N_AST { get; private set; } = new ExportDataFieldMap("N_AST", "N_AST", 1);
            }
        }
        #endregion

        #endregion

        #region FIELD COLLECTIONS/SUBSETS

        /// <summary>
        /// Placed after every map property above because static initializers run in text order;
        /// moved above them, it would be built while those properties are still null.
        /// </summary>
        public static readonly Dictionary<string, List<ExportDataFieldMap>> AllFields = GenerateAllFieldsDictionary(typeof(DataFields));

        /// <summary>
        /// Holds 16 maps, matching its capacity, in a fixed order that differs from the declaration
        /// order; the notes maps, ID_SITE, ID_ISOLATE, POOLED_SAMPLE and CLONE_STRAIN are left out.
        /// Each listed property must be declared above this line, or its slot would hold null.
        /// </summary>
        public static readonly List<ExportDataFieldMap> SamplesTableFields = new List<ExportDataFieldMap>(16)
            { YCOORD, XCOORD, ORIGIN, SPECIES, SPECIES_SCALE, SPECIES_PROD, MARKET_CAT, REASON, SPECIMEN, MICROORG, MICROORG_SEROTYPE, RES_PHENOTYPE, ID_SAMPLE, ID_LAB, ID_ANIMAL, SPECIMEN_DATE };

        #endregion
    }
}
