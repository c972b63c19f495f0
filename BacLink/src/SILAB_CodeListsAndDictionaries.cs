namespace BacLink.SILAB_CodeListsAndDictionaries
{
    // Template code files of the SILAB format presets, installed in the machine folder
    // (Globals.ApplicationMachinePath); ImportRoutines.CreateCodeListDictInfo copies one into
    // the program folder as the laboratory's code list or code dictionary of a field.

    /// <summary>Lists: the valid CALNEVIO codes of each field.</summary>
    internal static class Lists
    {
        internal const string AnimalSpecies = "CodeList_SILAB_AnimalSpecies.txt";
    }

    /// <summary>Dictionaries: local SILAB codes with their CALNEVIO codes, for each field.</summary>
    internal static class Dictionaries
    {
        internal const string AnimalSpecies = "CodeDict_SILAB_AnimalSpecies.txt";
    }
}
