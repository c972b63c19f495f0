/*
 * Holds the fixed file names, CSV formatting values and field limits shared by the INFECT-AMR
 * export and record code.
 */
using TorroTec;

namespace CALNEVIO.INFECT_AMR
{
    internal class Constants
    {
        internal static string INFECT_AMR_MacroName_Measurements { get; private set; } = "INFECT-AMR-Measurements.mcr";
        internal static string INFECT_AMR_MacroName_Interpretations { get; private set; } = "INFECT-AMR-Interpretations.mcr";

        public static readonly string INFECT_AMR_Codes = "INFECT-AMR.sqlite";

        public static readonly char Delimiter = ',';
        public static readonly string DateFormatString = "yyyy-MM-dd";
        public static readonly char YearCharacter = 'y';

        public static readonly int OneHundredCharacterField = 100;
        public static readonly int FiftyCharacterField = 50;
        public static readonly int FiveFiftyCharacterField = 550;
        /// <summary>
        /// Keeps up to three decimals and drops trailing zeros, so 2.50 prints as 2.5.
        /// </summary>
        public static readonly string MIC_FormatString = "0.###";

        /// <summary>
        /// DrugResult clamps disc zone sizes to this range.
        /// </summary>
        public static readonly int MaximumDiskMeasurement = 60;
        public static readonly int MinimumDiskMeasurement = 6;
    }
}
