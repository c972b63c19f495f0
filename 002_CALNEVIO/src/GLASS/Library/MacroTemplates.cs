using System.Collections.Generic;

namespace CALNEVIO.GLASS.Library
{
    /// <summary>
    /// The GLASS templates in MacroTemplates\GLASS\ (Globals.ApplicationGLASSMacroTemplatePath):
    /// the report that runs the macros, and the macros of the two GLASS tables (RIS and samples).
    /// </summary>
    internal static class MacroTemplates
    {
        public const string GLASS_Report = "GLASS.rpt";
        public const string GLASS_RIS = "GLASS-RIS.mcr";
        public const string GLASS_Samples = "GLASS-Samples.mcr";

        /// <summary>
        /// A new list on each call, because MacroPreparation.AnalysisFiles keeps the list it is given.
        /// </summary>
        public static List<string> AllMacros => new List<string> { GLASS_RIS, GLASS_Samples };
    }

    /// <summary>
    /// Markers in the GLASS templates. MacroList fills a whole line of the report (it becomes the
    /// list of generated macros); the others are replaced wherever they stand in a macro line.
    /// </summary>
    internal static class MacroTemplateKeys
    {
        public const string MacroList = "//GLASS macro list";
        public const string LabFile = "{GLASS laboratory file}";
        public const string DataFiles = "{GLASS data files}";
        public const string SQLiteFileFullPath = "{GLASS SQLite file}";
        public const string DateOfAdmission = "{GLASS date of admission}";
    }
}
