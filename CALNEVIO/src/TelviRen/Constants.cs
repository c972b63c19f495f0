/*
 * Holds the fixed values the export code shares: 57 drug codes, the names of a SQLite code
 * database, two macro files and two temporary tables, field sizes, the date format and delimiter,
 * accepted interpretation codes, macro filter keys and the permitted codes for two filter
 * categories. Each property has a private setter, so only this class could reassign it, and
 * nothing shown does.
 */
using System.Collections.Generic;

namespace CALNEVIO.TelviRen
{
    public class Constants
    {
        /// <summary>
        /// The initial capacity of 57 equals the number of codes listed, so the list is filled
        /// without resizing.
        /// </summary>
        internal static List<string> DrugCodeList { get; private set; } = new List<string>(57) { "AMC", "AMX", "AMP", "AVI", "AZM", "BAC", "PEN", "CHL", "CIP", "CLI", "COL", "FEP", "CTX", "TIO", "CRO", "CAZ", "LEX", "CZO", "FOX", "DAN", "DAP", "DOX", "ENR", "ETP", "ERY", "FLR", "FLM", "FOS", "GEN", "IPM", "KAN", "LVX", "LNZ", "MAR", "MEM", "NAL", "NEO", "NOR", "OXA", "OXO", "OXY", "QDA", "RIF", "SOX", "SMX", "SPT", "STR", "TEC", "TCY", "TIA", "TGC", "TIL", "TMP", "SXT", "TUL", "TYL", "VAN" };

        /// <summary>
        /// Passed as the code database argument of the coded field maps in DataFields.
        /// </summary>
        internal static string PrilaLia_Code_Database { get; private set; } = "QUARIVAN-PrilaLia.sqlite";

        internal static string CodeFieldName { get; private set; } = "Exported_Code";

        internal static string OriginalDataFieldsSuffix { get; private set; } = "_Original";

        /// <summary>
        /// Each member has an explicit number, so reordering the members does not change the value
        /// a caller receives.
        /// </summary>
        public enum ReturnCodes
        {
            Success = 0,
            NoIsolatesFound = 1,
            UnableToGenerateOutputFile = 2
        }

        internal static string PrilaLia_MacroName_Measurements { get; private set; } = "QUARIVAN-PrilaLia-Measurements.mcr";

        internal static string PrilaLia_MacroName_Interpretations { get; private set; } = "QUARIVAN-PrilaLia-Interpretations.mcr";

        /// <summary>
        /// Suppression reads this table with SELECT * when writing the Model A file, and reads the
        /// Model B name below the same way.
        /// </summary>
        internal static string ModelA_TempTableName { get; private set; } = "PrilaLia_ModelA";

        internal static string ModelB_TempTableName { get; private set; } = "PrilaLia_ModelB";

        /// <summary>
        /// Day first, then month, then a four-digit year, separated by slashes, with day and month
        /// padded to two digits.
        /// </summary>
        internal static string DateFormatString { get; private set; } = "dd/MM/yyyy";

        /// <summary>
        /// Suppression uses this comma both to split input lines and to join output lines.
        /// </summary>
        internal static char Delimiter { get; private set; } = ',';

        /// <summary>
        /// These three sizes are passed as the third argument of ExportDataFieldMap in DataFields,
        /// while coded, coordinate and date maps pass 1 instead.
        /// </summary>
        internal static int FiveCharField { get; private set; } = 5;

        internal static int TwentyCharField { get; private set; } = 20;

        internal static int TwoFiftyFiveField { get; private set; } = 255;

        internal static string ClinicalBreakpointsCode { get; private set; } = "CLIN";
        internal static string ECOFF_Code { get; private set; } = "EC";

        /// <summary>
        /// Built with a culture-invariant, case-insensitive comparer, so a code that differs only
        /// in letter case still counts as acceptable.
        /// </summary>
        internal static HashSet<string> AcceptableInterpretations { get; private set; } = new HashSet<string>(System.StringComparer.InvariantCultureIgnoreCase) { AMR_Engine.Constants.InterpretationCodes.Susceptible, AMR_Engine.Constants.InterpretationCodes.Intermediate, AMR_Engine.Constants.InterpretationCodes.Resistant, AMR_Engine.Constants.InterpretationCodes.NonSusceptible, AMR_Engine.Constants.InterpretationCodes.WildType, AMR_Engine.Constants.InterpretationCodes.NonWildType };

        /// <summary>
        /// Fallback code for most coded maps in DataFields; the full-text form below is the
        /// fallback only for the resistance phenotype map.
        /// </summary>
        internal static string OtherCode { get; private set; } = "O";

        internal static string OtherCodeFullText { get; private set; } = "Other";

        internal static string NoGrowthCode { get; private set; } = "ND";

        internal static string NoInterpretation { get; private set; } = "NI";

        internal static string PrilaLia_DataYear_MacroKey { get; private set; } = "//PrilaLia_DataYearFilter";

        internal static string PrilaLia_DataRepresentativeness_MacroKey { get; private set; } = "//PrilaLia_DataRepresentativenessFilter";

        internal static string PrilaLia_SurveillanceProgram_MacroKey { get; private set; } = "//PrilaLia_SurveillanceProgramFilter";

        /// <summary>
        /// AllTypes is built from the three properties above it, and static initializers run in
        /// text order, so moving AllTypes above them would leave the set holding only null; the
        /// same holds in SurveillanceProgram.
        /// </summary>
        public class DataRepresentativeness
        {
            public static string LocalPilot { get; private set; } = "PILOTLOC";
            public static string NationalPilot { get; private set; } = "PILOTNAT";
            public static string Systematic { get; private set; } = "SYSTEMATIC";
            public static HashSet<string> AllTypes { get; private set; } = new HashSet<string> { LocalPilot, NationalPilot, Systematic };
        }

        public class SurveillanceProgram
        {
            public static string HealthyTerrestrialAnimals_ANIMPH { get; private set; } = "ANIMPH";
            public static string HealthyAquaticAnimals_AQUAPH { get; private set; } = "AQUAPH";
            public static string FoodCommodities_FOODPH { get; private set; } = "FOODPH";
            public static string DiseasedTerrestrialAnimals_ANIMAH { get; private set; } = "ANIMAH";
            public static string DiseasedAquaticAnimals_AQUAAH { get; private set; } = "AQUAAH";
            public static HashSet<string> AllTypes { get; private set; } = new HashSet<string> { HealthyTerrestrialAnimals_ANIMPH, HealthyAquaticAnimals_AQUAPH, FoodCommodities_FOODPH, DiseasedTerrestrialAnimals_ANIMAH, DiseasedAquaticAnimals_AQUAAH };
        }
    }
}
