using System.Collections.Generic;

namespace TorroTec
{
    /// <summary>
    /// A BacLink configuration (.cfg file) in memory: where the configuration lives, the
    /// laboratory, the input and output files, the code lists and the four code dictionaries.
    /// </summary>
    public struct Type_BacLinkConfiguration
    {
        public string Version;
        public string ConfigurationFilePath;
        public string ConfigurationFileName;
        public string LaboratoryName;
        public string LaboratoryCode;
        public string CountryCode;
        public bool NhsnLaboratory;
        public string SupplementalDataFieldList;
        /// <summary>A repeated antibiotic in a record starts a new isolate</summary>
        public bool IfRepeatAntibioticThenNewIsolate;

        public Type_ImportFileStructure ImportFile;
        public Type_ExportFileStructure ExportFile;

        public Type_ImportDate BirthDate;
        public Type_ImportDate SpecimenDate;
        public Type_ImportDate DateAdmission;
        public Type_ImportDate DateFinalized;

        // Code lists: comma-separated local codes
        public string MaleCodes;
        public string FemaleCodes;
        public string OtherSexCodes;
        public string UnknownSexCodes;
        public string IgnoredSexCodes;
        public string ResistantCodes;
        public string IntermediateCodes;
        public string SusceptibleCodes;
        public string SusceptibleDoseDependentCodes;
        public string NonSusceptibleCodes;
        public string WildTypeCodes;
        public string NonWildTypeCodes;
        public string IgnoredInterpretationCodes;
        public string BetaPositiveCodes;
        public string BetaNegativeCodes;
        public string IgnoredBetaLactamaseCodes;
        public string DiskCodes;
        public string MicCodes;
        public string ETestCodes;
        public string IgnoredTestMethods;
        public bool DiskZeroIsSixMM;
        public List<string> CLSI_GuidelineCodes;
        public List<string> EUCAST_GuidelineCodes;
        public List<string> SFM_GuidelineCodes;
        public List<string> Ignored_GuidelineCodes;

        // Code dictionaries
        public bool UseAntibioticDictionary;
        public int DictionaryFileCodePage;
        public string DictionaryFileOrigin;
        public DictionaryInfo LocationDictionary;
        public DictionaryInfo SpecimenDictionary;
        public DictionaryInfo OrganismDictionary;
        public DictionaryInfo AntibioticDictionary;
    }

    /// <summary>The output data file a conversion writes.</summary>
    public struct Type_ExportFileStructure
    {
        public string DataFileLocation;
        public string DataFileName;
        /// <summary>false: the data filter (DataFilter) applies; true: the isolate criteria</summary>
        public bool FilterOrCriteria;
        public int DataFilter;
    }
}
