namespace TorroTec.TorroTec_Resources
{
    public partial class Resources
    {

        public static string OptionalSelectTheFieldsToIncludeInYourDataFiles
        {
            get { return ResourceManager.GetString("OptionalSelectTheFieldsToIncludeInYourDataFiles", resourceCulture); }
        }

        public static string OptionB
        {
            get { return ResourceManager.GetString("OptionB", resourceCulture); }
        }

        public static string Options
        {
            get { return ResourceManager.GetString("Options", resourceCulture); }
        }

        public static string Options1
        {
            get { return ResourceManager.GetString("Options1", resourceCulture); }
        }

        public static string Org
        {
            get { return ResourceManager.GetString("Org", resourceCulture); }
        }

        public static string Organism
        {
            get { return ResourceManager.GetString("Organism", resourceCulture); }
        }

        public static string OrganismAndSampleStatistics
        {
            get { return ResourceManager.GetString("OrganismAndSampleStatistics", resourceCulture); }
        }

        public static string OrganismCode
        {
            get { return ResourceManager.GetString("OrganismCode", resourceCulture); }
        }

        public static string OrganismCodes
        {
            get { return ResourceManager.GetString("OrganismCodes", resourceCulture); }
        }

        public static string OrganismFrequencies
        {
            get { return ResourceManager.GetString("OrganismFrequencies", resourceCulture); }
        }

        public static string OrganismGroups
        {
            get { return ResourceManager.GetString("OrganismGroups", resourceCulture); }
        }

        public static string OrganismGroups1
        {
            get { return ResourceManager.GetString("OrganismGroups1", resourceCulture); }
        }

        public static string OrganismGroups2
        {
            get { return ResourceManager.GetString("OrganismGroups2", resourceCulture); }
        }

        public static string OrganismList
        {
            get { return ResourceManager.GetString("OrganismList", resourceCulture); }
        }

        public static string OrganismResistanceAndPublicHealthAlertFindingsByFacility
        {
            get { return ResourceManager.GetString("OrganismResistanceAndPublicHealthAlertFindingsByFacility", resourceCulture); }
        }

        public static string OrganismResults
        {
            get { return ResourceManager.GetString("OrganismResults", resourceCulture); }
        }

        public static string Organisms
        {
            get { return ResourceManager.GetString("Organisms", resourceCulture); }
        }

        public static string Organisms1
        {
            get { return ResourceManager.GetString("Organisms1", resourceCulture); }
        }

        public static string OrganismStatistics
        {
            get { return ResourceManager.GetString("OrganismStatistics", resourceCulture); }
        }

        public static string OrganismType
        {
            get { return ResourceManager.GetString("OrganismType", resourceCulture); }
        }

        public static string Orientation
        {
            get { return ResourceManager.GetString("Orientation", resourceCulture); }
        }

        public static string Origin
        {
            get { return ResourceManager.GetString("Origin", resourceCulture); }
        }

        public static string OriginalCode
        {
            get { return ResourceManager.GetString("OriginalCode", resourceCulture); }
        }

        public static string OriginalDataFile
        {
            get { return ResourceManager.GetString("OriginalDataFile", resourceCulture); }
        }

        public static string OrIntermediate
        {
            get { return ResourceManager.GetString("OrIntermediate", resourceCulture); }
        }

        public static string Other
        {
            get { return ResourceManager.GetString("Other", resourceCulture); }
        }

        public static string OtherAlert
        {
            get { return ResourceManager.GetString("OtherAlert", resourceCulture); }
        }

        public static string OtherAminoglycosides
        {
            get { return ResourceManager.GetString("OtherAminoglycosides", resourceCulture); }
        }

        public static string OtherAntibiograms
        {
            get { return ResourceManager.GetString("OtherAntibiograms", resourceCulture); }
        }

        public static string OtherAntibioticTreatmentDescriptionWasProvidedButNotIndicated
        {
            get { return ResourceManager.GetString("OtherAntibioticTreatmentDescriptionWasProvidedButNotIndicated", resourceCulture); }
        }

        public static string OtherBacteria
        {
            get { return ResourceManager.GetString("OtherBacteria", resourceCulture); }
        }

        public static string OtherDates
        {
            get { return ResourceManager.GetString("OtherDates", resourceCulture); }
        }

        public static string OtherDiagnosisDescriptionWasProvidedButNotIndicated
        {
            get { return ResourceManager.GetString("OtherDiagnosisDescriptionWasProvidedButNotIndicated", resourceCulture); }
        }

        public static string OtherDiagnosisWasNotProvided
        {
            get { return ResourceManager.GetString("OtherDiagnosisWasNotProvided", resourceCulture); }
        }

        public static string OtherImportantOrganisms
        {
            get { return ResourceManager.GetString("OtherImportantOrganisms", resourceCulture); }
        }

        public static string OtherOrganisms
        {
            get { return ResourceManager.GetString("OtherOrganisms", resourceCulture); }
        }

        public static string OtherProblem
        {
            get { return ResourceManager.GetString("OtherProblem", resourceCulture); }
        }

        public static string OtherResults
        {
            get { return ResourceManager.GetString("OtherResults", resourceCulture); }
        }

        public static string OtherSpecimenTypeDescriptionWasProvidedButNotIndicated
        {
            get { return ResourceManager.GetString("OtherSpecimenTypeDescriptionWasProvidedButNotIndicated", resourceCulture); }
        }

        public static string OtherSTIDescriptionWasProvidedButNotIndicated
        {
            get { return ResourceManager.GetString("OtherSTIDescriptionWasProvidedButNotIndicated", resourceCulture); }
        }

        public static string OtherSymptomDescriptionWasProvidedButOntIndicated
        {
            get { return ResourceManager.GetString("OtherSymptomDescriptionWasProvidedButOntIndicated", resourceCulture); }
        }

        public static string OtherSymptomWasNotProvided
        {
            get { return ResourceManager.GetString("OtherSymptomWasNotProvided", resourceCulture); }
        }

        public static string OtherTreatment1DescriptionWasProvidedButNotIndicated
        {
            get { return ResourceManager.GetString("OtherTreatment1DescriptionWasProvidedButNotIndicated", resourceCulture); }
        }

        public static string OtherTreatment1WasNotProvided
        {
            get { return ResourceManager.GetString("OtherTreatment1WasNotProvided", resourceCulture); }
        }

        public static string OtherTreatment2DescriptionWasProvidedButNotIndicated
        {
            get { return ResourceManager.GetString("OtherTreatment2DescriptionWasProvidedButNotIndicated", resourceCulture); }
        }

        public static string OtherTreatment2WasNotProvided
        {
            get { return ResourceManager.GetString("OtherTreatment2WasNotProvided", resourceCulture); }
        }

        public static string OtherTreatmentIndicatedButNotSpecified
        {
            get { return ResourceManager.GetString("OtherTreatmentIndicatedButNotSpecified", resourceCulture); }
        }

        public static string Outpatient
        {
            get { return ResourceManager.GetString("Outpatient", resourceCulture); }
        }

        public static string Output1
        {
            get { return ResourceManager.GetString("Output1", resourceCulture); }
        }

        public static string OutputDataFile
        {
            get { return ResourceManager.GetString("OutputDataFile", resourceCulture); }
        }

        public static string OutputFileName
        {
            get { return ResourceManager.GetString("OutputFileName", resourceCulture); }
        }

        public static string OutputFiles
        {
            get { return ResourceManager.GetString("OutputFiles", resourceCulture); }
        }

        public static string OutputTitle
        {
            get { return ResourceManager.GetString("OutputTitle", resourceCulture); }
        }

        public static string Overall
        {
            get { return ResourceManager.GetString("Overall", resourceCulture); }
        }

        public static string OverallCompletenessOfCoreDataFields
        {
            get { return ResourceManager.GetString("OverallCompletenessOfCoreDataFields", resourceCulture); }
        }

        public static string OverallDataCompleteness
        {
            get { return ResourceManager.GetString("OverallDataCompleteness", resourceCulture); }
        }

        public static string OverallDataValidity
        {
            get { return ResourceManager.GetString("OverallDataValidity", resourceCulture); }
        }

        public static string OverallOrganismFindings
        {
            get { return ResourceManager.GetString("OverallOrganismFindings", resourceCulture); }
        }

        public static string OverallValidityOfCoreDataFields
        {
            get { return ResourceManager.GetString("OverallValidityOfCoreDataFields", resourceCulture); }
        }

        public static string Overview
        {
            get { return ResourceManager.GetString("Overview", resourceCulture); }
        }

        public static string OverwriteExistingInterpretations
        {
            get { return ResourceManager.GetString("OverwriteExistingInterpretations", resourceCulture); }
        }

        public static string OverwriteTheFollowingOutputFiles
        {
            get { return ResourceManager.GetString("OverwriteTheFollowingOutputFiles", resourceCulture); }
        }

        public static string OxacillinScreenTest
        {
            get { return ResourceManager.GetString("OxacillinScreenTest", resourceCulture); }
        }

        public static string Page
        {
            get { return ResourceManager.GetString("Page", resourceCulture); }
        }

        public static string Pages1
        {
            get { return ResourceManager.GetString("Pages1", resourceCulture); }
        }

        public static string PahoReportNotDefined
        {
            get { return ResourceManager.GetString("PahoReportNotDefined", resourceCulture); }
        }

        public static string Panels1
        {
            get { return ResourceManager.GetString("Panels1", resourceCulture); }
        }

        public static string Paper
        {
            get { return ResourceManager.GetString("Paper", resourceCulture); }
        }

        public static string Parasites
        {
            get { return ResourceManager.GetString("Parasites", resourceCulture); }
        }

        public static string ParityBits
        {
            get { return ResourceManager.GetString("ParityBits", resourceCulture); }
        }

        public static string Partner
        {
            get { return ResourceManager.GetString("Partner", resourceCulture); }
        }

        public static string Password
        {
            get { return ResourceManager.GetString("Password", resourceCulture); }
        }

        public static string Paste1
        {
            get { return ResourceManager.GetString("Paste1", resourceCulture); }
        }

        public static string Pathogen
        {
            get { return ResourceManager.GetString("Pathogen", resourceCulture); }
        }

        public static string Patient
        {
            get { return ResourceManager.GetString("Patient", resourceCulture); }
        }

        public static string PatientAgeMustBeBetween0And120
        {
            get { return ResourceManager.GetString("PatientAgeMustBeBetween0And120", resourceCulture); }
        }

        public static string PatientAndSampleDetails
        {
            get { return ResourceManager.GetString("PatientAndSampleDetails", resourceCulture); }
        }

        public static string PatientCharacteristics
        {
            get { return ResourceManager.GetString("PatientCharacteristics", resourceCulture); }
        }

        public static string PatientDemographics
        {
            get { return ResourceManager.GetString("PatientDemographics", resourceCulture); }
        }

        public static string PatientHealthInformationData
        {
            get { return ResourceManager.GetString("PatientHealthInformationData", resourceCulture); }
        }

        public static string PatientName
        {
            get { return ResourceManager.GetString("PatientName", resourceCulture); }
        }

        public static string PatientNumber
        {
            get { return ResourceManager.GetString("PatientNumber", resourceCulture); }
        }

        public static string PatientNumberAndSpecimenNumber
        {
            get { return ResourceManager.GetString("PatientNumberAndSpecimenNumber", resourceCulture); }
        }

        public static string Patients
        {
            get { return ResourceManager.GetString("Patients", resourceCulture); }
        }

        public static string PatientSummary
        {
            get { return ResourceManager.GetString("PatientSummary", resourceCulture); }
        }

        public static string PBP2agglutination
        {
            get { return ResourceManager.GetString("PBP2agglutination", resourceCulture); }
        }

        public static string PBP2aLatexAgglutination
        {
            get { return ResourceManager.GetString("PBP2aLatexAgglutination", resourceCulture); }
        }

        public static string PCRforMecA
        {
            get { return ResourceManager.GetString("PCRforMecA", resourceCulture); }
        }

        public static string Pediatric
        {
            get { return ResourceManager.GetString("Pediatric", resourceCulture); }
        }

        public static string PediatricLocations
        {
            get { return ResourceManager.GetString("PediatricLocations", resourceCulture); }
        }

        public static string PenicillinNonSusceptible
        {
            get { return ResourceManager.GetString("PenicillinNonSusceptible", resourceCulture); }
        }

        public static string PercentageOfIsolates
        {
            get { return ResourceManager.GetString("PercentageOfIsolates", resourceCulture); }
        }

        public static string PercentageOfIsolatesBySpecimenCategory
        {
            get { return ResourceManager.GetString("PercentageOfIsolatesBySpecimenCategory", resourceCulture); }
        }

        public static string PercentageOfIsolatesBySpecimenCategoryAmongFemales
        {
            get { return ResourceManager.GetString("PercentageOfIsolatesBySpecimenCategoryAmongFemales", resourceCulture); }
        }

        public static string PercentageOfIsolatesBySpecimenCategoryAmongMales
        {
            get { return ResourceManager.GetString("PercentageOfIsolatesBySpecimenCategoryAmongMales", resourceCulture); }
        }

        public static string PercentageOfQuantitativeTestResults
        {
            get { return ResourceManager.GetString("PercentageOfQuantitativeTestResults", resourceCulture); }
        }

        public static string PercentageOrNumber
        {
            get { return ResourceManager.GetString("PercentageOrNumber", resourceCulture); }
        }

        public static string PercentCompleted
        {
            get { return ResourceManager.GetString("PercentCompleted", resourceCulture); }
        }

        public static string PercentI
        {
            get { return ResourceManager.GetString("PercentI", resourceCulture); }
        }

        public static string PercentIntermediate
        {
            get { return ResourceManager.GetString("PercentIntermediate", resourceCulture); }
        }

        public static string PercentInvalid
        {
            get { return ResourceManager.GetString("PercentInvalid", resourceCulture); }
        }

        public static string PercentIsolates
        {
            get { return ResourceManager.GetString("PercentIsolates", resourceCulture); }
        }

        public static string PercentNoAntimicrobialSusceptibilityTesting
        {
            get { return ResourceManager.GetString("PercentNoAntimicrobialSusceptibilityTesting", resourceCulture); }
        }

        public static string PercentNoInterpretation
        {
            get { return ResourceManager.GetString("PercentNoInterpretation", resourceCulture); }
        }

        public static string PercentNonresistant
        {
            get { return ResourceManager.GetString("PercentNonresistant", resourceCulture); }
        }

        public static string PercentNonsusceptible
        {
            get { return ResourceManager.GetString("PercentNonsusceptible", resourceCulture); }
        }

        public static string PercentOfTestsRecordedWithZoneDiametersOrMicValues
        {
            get { return ResourceManager.GetString("PercentOfTestsRecordedWithZoneDiametersOrMicValues", resourceCulture); }
        }

        public static string PercentPat
        {
            get { return ResourceManager.GetString("PercentPat", resourceCulture); }
        }

        public static string PercentPatients
        {
            get { return ResourceManager.GetString("PercentPatients", resourceCulture); }
        }

        public static string PercentR
        {
            get { return ResourceManager.GetString("PercentR", resourceCulture); }
        }

        public static string PercentR95PercentCI
        {
            get { return ResourceManager.GetString("PercentR95PercentCI", resourceCulture); }
        }

        public static string PercentResistant
        {
            get { return ResourceManager.GetString("PercentResistant", resourceCulture); }
        }

        public static string PercentRIS
        {
            get { return ResourceManager.GetString("PercentRIS", resourceCulture); }
        }

        public static string PercentRisAndTestMeasurements
        {
            get { return ResourceManager.GetString("PercentRisAndTestMeasurements", resourceCulture); }
        }

        public static string PercentRisAndTestMeasurements1
        {
            get { return ResourceManager.GetString("PercentRisAndTestMeasurements1", resourceCulture); }
        }

        public static string PercentS
        {
            get { return ResourceManager.GetString("PercentS", resourceCulture); }
        }

        public static string PercentSusceptible
        {
            get { return ResourceManager.GetString("PercentSusceptible", resourceCulture); }
        }

        public static string PercentTested
        {
            get { return ResourceManager.GetString("PercentTested", resourceCulture); }
        }

        public static string PercentTotalResults
        {
            get { return ResourceManager.GetString("PercentTotalResults", resourceCulture); }
        }

        public static string PercentUseOfStandardCodes
        {
            get { return ResourceManager.GetString("PercentUseOfStandardCodes", resourceCulture); }
        }

        public static string PeriodTotal
        {
            get { return ResourceManager.GetString("PeriodTotal", resourceCulture); }
        }

        public static string PertussisProject
        {
            get { return ResourceManager.GetString("PertussisProject", resourceCulture); }
        }

        public static string Pharyngeal
        {
            get { return ResourceManager.GetString("Pharyngeal", resourceCulture); }
        }

        public static string Piglet
        {
            get { return ResourceManager.GetString("Piglet", resourceCulture); }
        }

        public static string PlannedDeliveryDate
        {
            get { return ResourceManager.GetString("PlannedDeliveryDate", resourceCulture); }
        }

        public static string PleaseAttachTheseFiles
        {
            get { return ResourceManager.GetString("PleaseAttachTheseFiles", resourceCulture); }
        }

        public static string PleaseAttachTheseFilesIfYouReportThisErrorByEmail
        {
            get { return ResourceManager.GetString("PleaseAttachTheseFilesIfYouReportThisErrorByEmail", resourceCulture); }
        }

        public static string PleaseBackupYourCurrentLaboratoryConfigurationBeforeProceeding
        {
            get { return ResourceManager.GetString("PleaseBackupYourCurrentLaboratoryConfigurationBeforeProceeding", resourceCulture); }
        }

        public static string PleaseChangeYourSelectionCriteria
        {
            get { return ResourceManager.GetString("PleaseChangeYourSelectionCriteria", resourceCulture); }
        }

        public static string PleaseChooseADifferentFileName
        {
            get { return ResourceManager.GetString("PleaseChooseADifferentFileName", resourceCulture); }
        }

        public static string PleaseChooseAnEmptyDirectory
        {
            get { return ResourceManager.GetString("PleaseChooseAnEmptyDirectory", resourceCulture); }
        }

        public static string PleaseChooseAnEmptyDirectoryYouMayAlsoCreateANewDirectoryToUse
        {
            get { return ResourceManager.GetString("PleaseChooseAnEmptyDirectoryYouMayAlsoCreateANewDirectoryToUse", resourceCulture); }
        }

        public static string PleaseChooseAnImageFileInOneOfTheSupportedFormats
        {
            get { return ResourceManager.GetString("PleaseChooseAnImageFileInOneOfTheSupportedFormats", resourceCulture); }
        }

        public static string PleaseChooseAnotherOutputFileType
        {
            get { return ResourceManager.GetString("PleaseChooseAnotherOutputFileType", resourceCulture); }
        }

        public static string PleaseChooseAtLeastOneOption
        {
            get { return ResourceManager.GetString("PleaseChooseAtLeastOneOption", resourceCulture); }
        }

        public static string PleaseConfigureTheDocumentationPath
        {
            get { return ResourceManager.GetString("PleaseConfigureTheDocumentationPath", resourceCulture); }
        }

        public static string PleaseDefineTheCodesUsedInYourDataToIdentifyEachAntibioticGuideline
        {
            get { return ResourceManager.GetString("PleaseDefineTheCodesUsedInYourDataToIdentifyEachAntibioticGuideline", resourceCulture); }
        }

        public static string PleaseEnsureYouHaveSelectedTheYearCorrespondingToYourData
        {
            get { return ResourceManager.GetString("PleaseEnsureYouHaveSelectedTheYearCorrespondingToYourData", resourceCulture); }
        }

        public static string PleaseEnterAValidDate
        {
            get { return ResourceManager.GetString("PleaseEnterAValidDate", resourceCulture); }
        }

        public static string PleaseEnterTheFilenameToBeDownloaded_TheDownloadedFileWillBeSaveInYourDownloadsFolderByDefault
        {
            get { return ResourceManager.GetString("PleaseEnterTheFilenameToBeDownloaded.TheDownloadedFileWillBeSaveInYourDownloadsFolderByDefault", resourceCulture); }
        }

        public static string PleaseIndicateWhetherYouWouldLikeARelativelyShortListOfDataFields
        {
            get { return ResourceManager.GetString("PleaseIndicateWhetherYouWouldLikeARelativelyShortListOfDataFields", resourceCulture); }
        }

        public static string PleaseMatchThisFieldBeforeDefiningTheAntibiotic
        {
            get { return ResourceManager.GetString("PleaseMatchThisFieldBeforeDefiningTheAntibiotic", resourceCulture); }
        }

        public static string PleaseReEnter
        {
            get { return ResourceManager.GetString("PleaseReEnter", resourceCulture); }
        }

        public static string PleaseRememberToCloseCALNEVIOBeforeUpdating
        {
            get { return ResourceManager.GetString("PleaseRememberToCloseCALNEVIOBeforeUpdating", resourceCulture); }
        }

        public static string PleaseRemoveTheSQLiteFilesFromYourSelection
        {
            get { return ResourceManager.GetString("PleaseRemoveTheSQLiteFilesFromYourSelection", resourceCulture); }
        }

        public static string PleaseReviewTheAntibioticProfileSuggestionsBelow
        {
            get { return ResourceManager.GetString("PleaseReviewTheAntibioticProfileSuggestionsBelow", resourceCulture); }
        }

        public static string PleaseSelectARow
        {
            get { return ResourceManager.GetString("PleaseSelectARow", resourceCulture); }
        }

        public static string PleaseSelectAWorksheet
        {
            get { return ResourceManager.GetString("PleaseSelectAWorksheet", resourceCulture); }
        }

        public static string PleaseUseTheSectionAboveToCreateOrSelectAUserDefinedTable
        {
            get { return ResourceManager.GetString("PleaseUseTheSectionAboveToCreateOrSelectAUserDefinedTable", resourceCulture); }
        }

        public static string PleaseWait
        {
            get { return ResourceManager.GetString("PleaseWait", resourceCulture); }
        }

        public static string Polymyxins
        {
            get { return ResourceManager.GetString("Polymyxins", resourceCulture); }
        }

        public static string Portrait1
        {
            get { return ResourceManager.GetString("Portrait1", resourceCulture); }
        }

        public static string Positive
        {
            get { return ResourceManager.GetString("Positive", resourceCulture); }
        }

        public static string PositiveWithGlassIsolates
        {
            get { return ResourceManager.GetString("PositiveWithGlassIsolates", resourceCulture); }
        }

        public static string PossiblePdr
        {
            get { return ResourceManager.GetString("PossiblePdr", resourceCulture); }
        }

        public static string PossibleXdr
        {
            get { return ResourceManager.GetString("PossibleXdr", resourceCulture); }
        }

        public static string PreDefinedAlertsCannotBeModified
        {
            get { return ResourceManager.GetString("PreDefinedAlertsCannotBeModified", resourceCulture); }
        }

        public static string PreparingBacTrackDictionary
        {
            get { return ResourceManager.GetString("PreparingBacTrackDictionary", resourceCulture); }
        }

        public static string PressOkToCreateTheFolderOrPressCancelToReturn
        {
            get { return ResourceManager.GetString("PressOkToCreateTheFolderOrPressCancelToReturn", resourceCulture); }
        }

        public static string PreviousPage
        {
            get { return ResourceManager.GetString("PreviousPage", resourceCulture); }
        }

        public static string PrimaryTestMethod
        {
            get { return ResourceManager.GetString("PrimaryTestMethod", resourceCulture); }
        }

        public static string Print
        {
            get { return ResourceManager.GetString("Print", resourceCulture); }
        }

        public static string Print1
        {
            get { return ResourceManager.GetString("Print1", resourceCulture); }
        }

        public static string PrintAllSecondLineAntibioticsIfTheIsolateIsResistantToMultipleFirstLineAntibiotics
        {
            get { return ResourceManager.GetString("PrintAllSecondLineAntibioticsIfTheIsolateIsResistantToMultipleFirstLineAntibiotics", resourceCulture); }
        }

        public static string PrintAllSecondLineAntibioticsWithAResultOfResistantOrIntermediate
        {
            get { return ResourceManager.GetString("PrintAllSecondLineAntibioticsWithAResultOfResistantOrIntermediate", resourceCulture); }
        }

        public static string PrintAndReviewTheAntibioticBreakpoints
        {
            get { return ResourceManager.GetString("PrintAndReviewTheAntibioticBreakpoints", resourceCulture); }
        }

        public static string PrintClinicalMessage
        {
            get { return ResourceManager.GetString("PrintClinicalMessage", resourceCulture); }
        }

        public static string Printer
        {
            get { return ResourceManager.GetString("Printer", resourceCulture); }
        }

        public static string PrinterSetup1
        {
            get { return ResourceManager.GetString("PrinterSetup1", resourceCulture); }
        }

        public static string PrintExample
        {
            get { return ResourceManager.GetString("PrintExample", resourceCulture); }
        }

        public static string PrintGraph
        {
            get { return ResourceManager.GetString("PrintGraph", resourceCulture); }
        }

        public static string Printgraph1
        {
            get { return ResourceManager.GetString("Printgraph1", resourceCulture); }
        }

        public static string PrintRange
        {
            get { return ResourceManager.GetString("PrintRange", resourceCulture); }
        }

        public static string PrintResults
        {
            get { return ResourceManager.GetString("PrintResults", resourceCulture); }
        }

        public static string PrintSetup
        {
            get { return ResourceManager.GetString("PrintSetup", resourceCulture); }
        }

        public static string PrintTable1
        {
            get { return ResourceManager.GetString("PrintTable1", resourceCulture); }
        }

        public static string PrintToFile1
        {
            get { return ResourceManager.GetString("PrintToFile1", resourceCulture); }
        }

        public static string Priority
        {
            get { return ResourceManager.GetString("Priority", resourceCulture); }
        }

        public static string PriorityWhoGlassKeyOrganismAntimicrobialCombinations
        {
            get { return ResourceManager.GetString("PriorityWhoGlassKeyOrganismAntimicrobialCombinations", resourceCulture); }
        }

        public static string Profile
        {
            get { return ResourceManager.GetString("Profile", resourceCulture); }
        }

        public static string ProfileAntibioticRestrictions
        {
            get { return ResourceManager.GetString("ProfileAntibioticRestrictions", resourceCulture); }
        }

        public static string ProfileAntibiotics
        {
            get { return ResourceManager.GetString("ProfileAntibiotics", resourceCulture); }
        }

        public static string ProfileAntibiotics1
        {
            get { return ResourceManager.GetString("ProfileAntibiotics1", resourceCulture); }
        }

        public static string ProfileListing
        {
            get { return ResourceManager.GetString("ProfileListing", resourceCulture); }
        }

        public static string Profiles1
        {
            get { return ResourceManager.GetString("Profiles1", resourceCulture); }
        }

        public static string ProfileSummary
        {
            get { return ResourceManager.GetString("ProfileSummary", resourceCulture); }
        }

        public static string Properties1
        {
            get { return ResourceManager.GetString("Properties1", resourceCulture); }
        }

        public static string Prospective
        {
            get { return ResourceManager.GetString("Prospective", resourceCulture); }
        }

        public static string ProspectiveAnalysis
        {
            get { return ResourceManager.GetString("ProspectiveAnalysis", resourceCulture); }
        }

        public static string ProspectiveAndSimulatedProspective
        {
            get { return ResourceManager.GetString("ProspectiveAndSimulatedProspective", resourceCulture); }
        }

        public static string Protect
        {
            get { return ResourceManager.GetString("Protect", resourceCulture); }
        }

        public static string Protozoa
        {
            get { return ResourceManager.GetString("Protozoa", resourceCulture); }
        }

        public static string PublicHealthAlerts
        {
            get { return ResourceManager.GetString("PublicHealthAlerts", resourceCulture); }
        }

        public static string PValue
        {
            get { return ResourceManager.GetString("PValue", resourceCulture); }
        }

        public static string PValueThreshold
        {
            get { return ResourceManager.GetString("PValueThreshold", resourceCulture); }
        }

        public static string QCRange
        {
            get { return ResourceManager.GetString("QCRange", resourceCulture); }
        }

        public static string QualityAlerts
        {
            get { return ResourceManager.GetString("QualityAlerts", resourceCulture); }
        }

        public static string QualityControl
        {
            get { return ResourceManager.GetString("QualityControl", resourceCulture); }
        }

        public static string QualityControlAlert
        {
            get { return ResourceManager.GetString("QualityControlAlert", resourceCulture); }
        }

        public static string QualityControlAlerts
        {
            get { return ResourceManager.GetString("QualityControlAlerts", resourceCulture); }
        }

        public static string QualityControlTesting
        {
            get { return ResourceManager.GetString("QualityControlTesting", resourceCulture); }
        }

        public static string Quarter
        {
            get { return ResourceManager.GetString("Quarter", resourceCulture); }
        }

        public static string QuickAnalysis
        {
            get { return ResourceManager.GetString("QuickAnalysis", resourceCulture); }
        }

        public static string QuickAnalysis1
        {
            get { return ResourceManager.GetString("QuickAnalysis1", resourceCulture); }
        }

        public static string QuickAnalysisReport
        {
            get { return ResourceManager.GetString("QuickAnalysisReport", resourceCulture); }
        }

        public static string R
        {
            get { return ResourceManager.GetString("R", resourceCulture); }
        }

        public static string Radius
        {
            get { return ResourceManager.GetString("Radius", resourceCulture); }
        }

        public static string Re_upload
        {
            get { return ResourceManager.GetString("Re-upload", resourceCulture); }
        }

        public static string Re_uploadFile
        {
            get { return ResourceManager.GetString("Re-uploadFile", resourceCulture); }
        }

        public static string Re_uploadThisLaboratoryFile_
        {
            get { return ResourceManager.GetString("Re-uploadThisLaboratoryFile?", resourceCulture); }
        }

        public static string ReadingCodeDictionaries
        {
            get { return ResourceManager.GetString("ReadingCodeDictionaries", resourceCulture); }
        }

        public static string ReadingFile
        {
            get { return ResourceManager.GetString("ReadingFile", resourceCulture); }
        }

        public static string ReadingSelectedIsolates
        {
            get { return ResourceManager.GetString("ReadingSelectedIsolates", resourceCulture); }
        }

        public static string ReadingTheAntibioticList
        {
            get { return ResourceManager.GetString("ReadingTheAntibioticList", resourceCulture); }
        }

        public static string ReadingTheConfigurationFile
        {
            get { return ResourceManager.GetString("ReadingTheConfigurationFile", resourceCulture); }
        }

        public static string ReadOnly1
        {
            get { return ResourceManager.GetString("ReadOnly1", resourceCulture); }
        }

        public static string Reason
        {
            get { return ResourceManager.GetString("Reason", resourceCulture); }
        }

        public static string RecentDates
        {
            get { return ResourceManager.GetString("RecentDates", resourceCulture); }
        }

        public static string Recommended
        {
            get { return ResourceManager.GetString("Recommended", resourceCulture); }
        }
    }
}
