namespace BacLink.PrilaLia_CodeListsAndDictionaries
{
    // Template code files of the PrilaLia format presets, installed in the machine folder
    // (Globals.ApplicationMachinePath); ImportRoutines.CreateCodeListDictInfo copies one into
    // the program folder as the laboratory's code list or code dictionary of a field.

    /// <summary>Lists: the valid CALNEVIO codes of each field.</summary>
    internal static class Lists
    {
        internal const string LocationType = "CodeList_PrilaLia_LocationType.txt";
        internal const string SpecimenReason = "CodeList_PrilaLia_SpecimenReason.txt";
        internal const string Serotype = "CodeList_PrilaLia_Serotype.txt";
        internal const string AnimalSpecies = "CodeList_PrilaLia_AnimalSpecies.txt";
        internal const string AnimalType = "CodeList_PrilaLia_AnimalType.txt";
        internal const string MarketCategory = "CodeList_PrilaLia_MarketCategory.txt";
        internal const string FarmType = "CodeList_PrilaLia_FarmType.txt";
    }

    /// <summary>Dictionaries: local PrilaLia codes with their CALNEVIO codes, for each field.</summary>
    internal static class Dictionaries
    {
        internal const string LocationType = "CodeDict_PrilaLia_LocationType.txt";
        internal const string SpecimenReason = "CodeDict_PrilaLia_SpecimenReason.txt";
        internal const string Serotype = "CodeDict_PrilaLia_Serotype.txt";
        internal const string AnimalSpecies = "CodeDict_PrilaLia_AnimalSpecies.txt";
        internal const string AnimalType = "CodeDict_PrilaLia_AnimalType.txt";
        internal const string MarketCategory = "CodeDict_PrilaLia_MarketCategory.txt";
        internal const string FarmType = "CodeDict_PrilaLia_FarmType.txt";
    }
}
