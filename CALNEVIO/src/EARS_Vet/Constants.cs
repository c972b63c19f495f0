/*
 * Fixed values of the EARS-Vet export: its code database (partner list), the file layout
 * (comma-separated, ISO dates), the code for a value outside the list, the macro that makes the
 * export's analysis, and the export's result.
 */
namespace CALNEVIO.EARS_Vet
{
    public static class Constants
    {
        public const string EARS_Vet_Database = "EARS-Vet.sqlite";
        public const string Delimiter = ",";
        public const string DateFormatString = "yyyy-MM-dd";
        public const string OtherCode = "Other";
        public const string EARS_Vet_MacroName = "EARS-Vet.mcr";

        public enum ReturnCodes
        {
            Success = 0,
            AnalysisProducedNoResults = 1,
            OtherErrorDuringProcessing = 2
        }
    }
}
