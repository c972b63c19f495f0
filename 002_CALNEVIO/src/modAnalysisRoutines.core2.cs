/*
 * core2's piece of modAnalysisRoutines: only the member the data protection settings need
 * (LaboratoryInfo -> DataProtectionConfiguration) while modAnalysisRoutines.11.cs, which holds the
 * same property, is not in the build yet. When .11 is built, this file goes (duplicate).
 */
namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        public static bool DataProtectionOptionsChanged { get; set; } = false;
    }
}
