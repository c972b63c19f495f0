using System.Collections.Generic;

namespace CALNEVIO.GLASS.Library
{
    /// <summary>
    /// The GLASS templates in MacroTemplates\GLASS\ (Globals.ApplicationGLASSMacroTemplatePath):
    /// the report that runs the chosen macros, and one macro per GLASS table (RIS or samples) and
    /// specimen type. Genital is the older specimen group, kept for the older combine form.
    /// </summary>
    internal static class MacroTemplates
    {
        public const string GLASS_Report = "GLASS.rpt";

        public const string GLASS_RIS_Anorectal = "GLASS-RIS-Anorectal.mcr";
        public const string GLASS_RIS_Blood = "GLASS-RIS-Blood.mcr";
        public const string GLASS_RIS_CerebrospinalFluid = "GLASS-RIS-CSF.mcr";
        public const string GLASS_RIS_Genital = "GLASS-RIS-Genital.mcr";
        public const string GLASS_RIS_LowerRespiratoryTract = "GLASS-RIS-LowerRespiratoryTract.mcr";
        public const string GLASS_RIS_Pharyngeal = "GLASS-RIS-Pharyngeal.mcr";
        public const string GLASS_RIS_Stool = "GLASS-RIS-Stool.mcr";
        public const string GLASS_RIS_Urine = "GLASS-RIS-Urine.mcr";
        public const string GLASS_RIS_Urogenital = "GLASS-RIS-Urogenital.mcr";

        public const string GLASS_Samples_Anorectal = "GLASS-Samples-Anorectal.mcr";
        public const string GLASS_Samples_Blood = "GLASS-Samples-Blood.mcr";
        public const string GLASS_Samples_CerebrospinalFluid = "GLASS-Samples-CSF.mcr";
        public const string GLASS_Samples_Genital = "GLASS-Samples-Genital.mcr";
        public const string GLASS_Samples_LowerRespiratoryTract = "GLASS-Samples-LowerRespiratoryTract.mcr";
        public const string GLASS_Samples_Pharyngeal = "GLASS-Samples-Pharyngeal.mcr";
        public const string GLASS_Samples_Stool = "GLASS-Samples-Stool.mcr";
        public const string GLASS_Samples_Urine = "GLASS-Samples-Urine.mcr";
        public const string GLASS_Samples_Urogenital = "GLASS-Samples-Urogenital.mcr";

        public const string Fungal_Samples_Blood = "GLASS-Fungal-Samples-Blood.mcr";

        /// <summary>
        /// Every RIS macro, then every samples macro, of the eight current specimen types (what the
        /// combine form selects with all boxes ticked). A new list on each call, because
        /// MacroPreparation.AnalysisFiles keeps the list it is given.
        /// </summary>
        public static List<string> AllMacros => new List<string>
        {
            GLASS_RIS_Anorectal, GLASS_RIS_Blood, GLASS_RIS_CerebrospinalFluid, GLASS_RIS_LowerRespiratoryTract,
            GLASS_RIS_Pharyngeal, GLASS_RIS_Stool, GLASS_RIS_Urine, GLASS_RIS_Urogenital,
            GLASS_Samples_Anorectal, GLASS_Samples_Blood, GLASS_Samples_CerebrospinalFluid, GLASS_Samples_LowerRespiratoryTract,
            GLASS_Samples_Pharyngeal, GLASS_Samples_Stool, GLASS_Samples_Urine, GLASS_Samples_Urogenital
        };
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
        public const string Age = "{GLASS age}";
        public const string DateOfAdmission = "{GLASS date of admission}";
    }
}
