namespace BacLink.QUARIVAN_CodeListsAndDictionaries
{
    // Template code files of the QUARIVAN format presets, installed in the machine folder
    // (Globals.ApplicationMachinePath); ImportRoutines.CreateCodeListDictInfo copies one into
    // the program folder as the laboratory's code list or code dictionary of a field.

    /// <summary>Lists: the valid CALNEVIO codes of each field.</summary>
    internal static class Lists
    {
        internal const string AnimalSpecies = "CodeList_QUARIVAN_AnimalSpecies.txt";
        internal const string AnimalType = "CodeList_QUARIVAN_AnimalType.txt";
        internal const string FarmType = "CodeList_QUARIVAN_FarmType.txt";
        internal const string HealthStatus = "CodeList_QUARIVAN_HealthStatus.txt";
        internal const string IsolationPrimaryMedium = "CodeList_QUARIVAN_IsolationPrimaryMedium.txt";
        internal const string LocationType = "CodeList_QUARIVAN_LocationType.txt";
        internal const string MarketCategory = "CodeList_QUARIVAN_MarketCategory.txt";
        internal const string PatientType = "CodeList_QUARIVAN_PatientType.txt";
        internal const string SpecimenQuality = "CodeList_QUARIVAN_SpecimenQuality.txt";
        internal const string SpecimenReason = "CodeList_QUARIVAN_SpecimenReason.txt";
        internal const string TransportConditions = "CodeList_QUARIVAN_TransportConditions.txt";
    }

    /// <summary>Dictionaries: local QUARIVAN codes with their CALNEVIO codes, for each field.</summary>
    internal static class Dictionaries
    {
        internal const string AnimalSpecies = "CodeDict_QUARIVAN_AnimalSpecies.txt";
        internal const string AnimalType = "CodeDict_QUARIVAN_AnimalType.txt";
        internal const string FarmType = "CodeDict_QUARIVAN_FarmType.txt";
        internal const string HealthStatus = "CodeDict_QUARIVAN_HealthStatus.txt";
        internal const string IsolationPrimaryMedium = "CodeDict_QUARIVAN_IsolationPrimaryMedium.txt";
        internal const string LocationType = "CodeDict_QUARIVAN_LocationType.txt";
        internal const string MarketCategory = "CodeDict_QUARIVAN_MarketCategory.txt";
        internal const string PatientType = "CodeDict_QUARIVAN_PatientType.txt";
        internal const string SpecimenQuality = "CodeDict_QUARIVAN_SpecimenQuality.txt";
        internal const string SpecimenReason = "CodeDict_QUARIVAN_SpecimenReason.txt";
        internal const string TransportConditions = "CodeDict_QUARIVAN_TransportConditions.txt";
    }
}
