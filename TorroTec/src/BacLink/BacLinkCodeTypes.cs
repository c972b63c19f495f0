
namespace TorroTec
{
    /// <summary>One antibiotic of the input file: where its name and results are and what it is in the output.</summary>
    public struct Type_ImportAntibioticFields
    {
        public string DrugCalnevioCode;
        public string DrugCalnevioPotency;
        /// <summary>Drug.TestCodes value, or -1 when the record says which method</summary>
        public int DrugTestMethod;
        public string DrugNameField;
        public int DrugNameFieldNumber;
        public int DrugNameStartPosition;
        public int DrugNameLength;
        public string DrugNameTwoField;
        public int DrugNameTwoFieldNumber;
        public string DrugNameThreeField;
        public int DrugNameThreeFieldNumber;
        public string DrugResultField;
        public int DrugResultFieldNumber;
        public int DrugResultStartPosition;
        public int DrugResultLength;
        public string DrugQualResultField;
        public int DrugQualResultFieldNumber;
        public int DrugQualResultStartPosition;
        public int DrugQualResultLength;
        public string DrugMicModifierFieldName;
        public int DrugMicModifierFieldNumber;
        public int DrugMicModifierStartPosition;
        public int DrugMicModifierLength;
    }

    /// <summary>One entry of a code dictionary: a local code and what it stands for.</summary>
    public struct DictionaryInfoEntry
    {
        public string DictLocalCode;
        public string DictCalnevioCode;
        public string DictFullText;
        public string DictCalnevioInstitutionCode;
        public string DictCalnevioDepartmentCode;
        public string DictCalnevioLocationType;
        public string DictCalnevioSpecimenNumber;
        public string DictCalnevioOrganismType;
        public string DictCalnevioOrganismFlags;
        public string DictCalnevioAntibioticName;
        public string DictCalnevioDiskPotency;
    }

    /// <summary>The position of each standard field in the BacLink field table.</summary>
    public struct Type_StandardFields
    {
        public int Laboratory, Country, Origin, IsolateNumber, PatientNumber, LastName, FirstName, FullName, Sex, DateOfBirth, Age, AgeCategory,
            Institution, Department, Location, LocationType, SpecimenNumber, SpecimenDate, SpecimenType, SpecimenTypeNumber, SpecimenTypeOriginal,
            SpecimenReason, DateAdmission, DateFinalized, Organism, OrganismOriginal, OrganismType, Serotype, Comment, Animal, SurveillanceProgram,
            DataYear, DateOfData, DataRepresentativeness, TestMethod, TestGuideline, Antibiotic, BetaLactamase, ESBL, Carbapenemase, MRSA,
            MRSAScreeningTest, InducibleClindamycin, VRE, AmpC, BLNAR;
    }

    /// <summary>A CALNEVIO organism code as the organism list gives it.</summary>
    public struct Type_CalnevioOrganism
    {
        public string CalnevioOrganismCode;
        public string CalnevioOrganismName;
        public string CalnevioOrganismType;
        /// <summary>"C": a current code</summary>
        public string CalnevioOrganismStatus;
        /// <summary>A common organism (shown in the short list)</summary>
        public bool CalnevioOrganismCommon;
    }
}
