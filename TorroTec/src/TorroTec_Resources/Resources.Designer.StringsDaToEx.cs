namespace TorroTec.TorroTec_Resources {
    using System;
    
    
    public partial class Resources {
        
        public static string DataValidationReport {
            get {
                return ResourceManager.GetString("DataValidationReport", resourceCulture);
            }
        }
        
        public static string DataVolume {
            get {
                return ResourceManager.GetString("DataVolume", resourceCulture);
            }
        }
        
        public static string DataVolumeAndDataFieldStatistics {
            get {
                return ResourceManager.GetString("DataVolumeAndDataFieldStatistics", resourceCulture);
            }
        }
        
        public static string DataVolumeByFacilityAndByYear {
            get {
                return ResourceManager.GetString("DataVolumeByFacilityAndByYear", resourceCulture);
            }
        }
        
        public static string DataWereSubmittedForTheFollowingPeriod {
            get {
                return ResourceManager.GetString("DataWereSubmittedForTheFollowingPeriod", resourceCulture);
            }
        }
        
        public static string DataWereSubmittedFromTheFollowingLaboratories {
            get {
                return ResourceManager.GetString("DataWereSubmittedFromTheFollowingLaboratories", resourceCulture);
            }
        }
        
        public static string DataYear {
            get {
                return ResourceManager.GetString("DataYear", resourceCulture);
            }
        }
        
        public static string Date_ {
            get {
                return ResourceManager.GetString("Date_", resourceCulture);
            }
        }
        
        public static string DateASTWasNotProvided {
            get {
                return ResourceManager.GetString("DateASTWasNotProvided", resourceCulture);
            }
        }
        
        public static string DateFieldCouldNotBeLocated {
            get {
                return ResourceManager.GetString("DateFieldCouldNotBeLocated", resourceCulture);
            }
        }
        
        public static string DateFormat {
            get {
                return ResourceManager.GetString("DateFormat", resourceCulture);
            }
        }
        
        public static string DateOfAdmission {
            get {
                return ResourceManager.GetString("DateOfAdmission", resourceCulture);
            }
        }
        
        public static string DateOfBirth {
            get {
                return ResourceManager.GetString("DateOfBirth", resourceCulture);
            }
        }
        
        public static string DateOfDataEntry {
            get {
                return ResourceManager.GetString("DateOfDataEntry", resourceCulture);
            }
        }
        
        public static string DateOfFirstSignal {
            get {
                return ResourceManager.GetString("DateOfFirstSignal", resourceCulture);
            }
        }
        
        public static string DateOfLastSignal {
            get {
                return ResourceManager.GetString("DateOfLastSignal", resourceCulture);
            }
        }
        
        public static string DateRange {
            get {
                return ResourceManager.GetString("DateRange", resourceCulture);
            }
        }
        
        public static string Dates {
            get {
                return ResourceManager.GetString("Dates", resourceCulture);
            }
        }
        
        public static string Dates1 {
            get {
                return ResourceManager.GetString("Dates1", resourceCulture);
            }
        }
        
        public static string Day {
            get {
                return ResourceManager.GetString("Day", resourceCulture);
            }
        }
        
        public static string Days {
            get {
                return ResourceManager.GetString("Days", resourceCulture);
            }
        }
        
        public static string DaysToFirstSignal {
            get {
                return ResourceManager.GetString("DaysToFirstSignal", resourceCulture);
            }
        }
        
        public static string dBASE {
            get {
                return ResourceManager.GetString("dBASE", resourceCulture);
            }
        }
        
        public static string dBASEFiles {
            get {
                return ResourceManager.GetString("dBASEFiles", resourceCulture);
            }
        }
        
        public static string December {
            get {
                return ResourceManager.GetString("December", resourceCulture);
            }
        }
        
        public static string DecideLater1 {
            get {
                return ResourceManager.GetString("DecideLater1", resourceCulture);
            }
        }
        
        public static string Default_ {
            get {
                return ResourceManager.GetString("Default_", resourceCulture);
            }
        }
        
        public static string Define1 {
            get {
                return ResourceManager.GetString("Define1", resourceCulture);
            }
        }
        
        public static string DefineAntibioticPanelsforDataEntryAndAntibioticProfilesforDataAnalysis {
            get {
                return ResourceManager.GetString("DefineAntibioticPanelsforDataEntryAndAntibioticProfilesforDataAnalysis", resourceCulture);
            }
        }
        
        public static string DefineCode {
            get {
                return ResourceManager.GetString("DefineCode", resourceCulture);
            }
        }
        
        public static string DefineCode1 {
            get {
                return ResourceManager.GetString("DefineCode1", resourceCulture);
            }
        }
        
        public static string DefineCodes {
            get {
                return ResourceManager.GetString("DefineCodes", resourceCulture);
            }
        }
        
        public static string DefineCodes1 {
            get {
                return ResourceManager.GetString("DefineCodes1", resourceCulture);
            }
        }
        
        public static string DefineCriteria1 {
            get {
                return ResourceManager.GetString("DefineCriteria1", resourceCulture);
            }
        }
        
        public static string DefineTheActionOfTheAlert {
            get {
                return ResourceManager.GetString("DefineTheActionOfTheAlert", resourceCulture);
            }
        }
        
        public static string DefineTheAlerts {
            get {
                return ResourceManager.GetString("DefineTheAlerts", resourceCulture);
            }
        }
        
        public static string DefineTheRelationshipBetweenYourDataFieldsAndCALNEVIODataFields {
            get {
                return ResourceManager.GetString("DefineTheRelationshipBetweenYourDataFieldsAndCALNEVIODataFields", resourceCulture);
            }
        }
        
        public static string DefineTheSelectionCriteria {
            get {
                return ResourceManager.GetString("DefineTheSelectionCriteria", resourceCulture);
            }
        }
        
        public static string DeIdentifiedData {
            get {
                return ResourceManager.GetString("DeIdentifiedData", resourceCulture);
            }
        }
        
        public static string Delete {
            get {
                return ResourceManager.GetString("Delete", resourceCulture);
            }
        }
        
        public static string Delete1 {
            get {
                return ResourceManager.GetString("Delete1", resourceCulture);
            }
        }
        
        public static string Delete2 {
            get {
                return ResourceManager.GetString("Delete2", resourceCulture);
            }
        }
        
        public static string DeleteField {
            get {
                return ResourceManager.GetString("DeleteField", resourceCulture);
            }
        }
        
        public static string DeleteFormat1 {
            get {
                return ResourceManager.GetString("DeleteFormat1", resourceCulture);
            }
        }
        
        public static string DeleteIsolate {
            get {
                return ResourceManager.GetString("DeleteIsolate", resourceCulture);
            }
        }
        
        public static string DeleteLaboratory1 {
            get {
                return ResourceManager.GetString("DeleteLaboratory1", resourceCulture);
            }
        }
        
        public static string DeleteLocation {
            get {
                return ResourceManager.GetString("DeleteLocation", resourceCulture);
            }
        }
        
        public static string DeleteTheCurrentLaboratory {
            get {
                return ResourceManager.GetString("DeleteTheCurrentLaboratory", resourceCulture);
            }
        }
        
        public static string DeleteThisFile_ {
            get {
                return ResourceManager.GetString("DeleteThisFile?", resourceCulture);
            }
        }
        
        public static string DeleteThisLaboratoryFile_ {
            get {
                return ResourceManager.GetString("DeleteThisLaboratoryFile?", resourceCulture);
            }
        }
        
        public static string DeleteThisUserProfile_ {
            get {
                return ResourceManager.GetString("DeleteThisUserProfile?", resourceCulture);
            }
        }
        
        public static string Delimited {
            get {
                return ResourceManager.GetString("Delimited", resourceCulture);
            }
        }
        
        public static string DeliveryNumber {
            get {
                return ResourceManager.GetString("DeliveryNumber", resourceCulture);
            }
        }
        
        public static string Denmark {
            get {
                return ResourceManager.GetString("Denmark", resourceCulture);
            }
        }
        
        public static string Department {
            get {
                return ResourceManager.GetString("Department", resourceCulture);
            }
        }
        
        public static string Department1 {
            get {
                return ResourceManager.GetString("Department1", resourceCulture);
            }
        }
        
        public static string DepartmentOfMedicineDivisionOfInfectiousDiseases {
            get {
                return ResourceManager.GetString("DepartmentOfMedicineDivisionOfInfectiousDiseases", resourceCulture);
            }
        }
        
        public static string Departments {
            get {
                return ResourceManager.GetString("Departments", resourceCulture);
            }
        }
        
        public static string Departments1 {
            get {
                return ResourceManager.GetString("Departments1", resourceCulture);
            }
        }
        
        public static string Descending {
            get {
                return ResourceManager.GetString("Descending", resourceCulture);
            }
        }
        
        public static string DescribeTheStructureOfYourDataFiles {
            get {
                return ResourceManager.GetString("DescribeTheStructureOfYourDataFiles", resourceCulture);
            }
        }
        
        public static string Description {
            get {
                return ResourceManager.GetString("Description", resourceCulture);
            }
        }
        
        public static string DescriptionsAreNotRequired {
            get {
                return ResourceManager.GetString("DescriptionsAreNotRequired", resourceCulture);
            }
        }
        
        public static string DescriptiveStatistics {
            get {
                return ResourceManager.GetString("DescriptiveStatistics", resourceCulture);
            }
        }
        
        public static string DeselectAll {
            get {
                return ResourceManager.GetString("DeselectAll", resourceCulture);
            }
        }
        
        public static string Desktop {
            get {
                return ResourceManager.GetString("Desktop", resourceCulture);
            }
        }
        
        public static string Details {
            get {
                return ResourceManager.GetString("Details", resourceCulture);
            }
        }
        
        public static string DilutionsTested {
            get {
                return ResourceManager.GetString("DilutionsTested", resourceCulture);
            }
        }
        
        public static string Direction {
            get {
                return ResourceManager.GetString("Direction", resourceCulture);
            }
        }
        
        public static string Discard {
            get {
                return ResourceManager.GetString("Discard", resourceCulture);
            }
        }
        
        public static string DiscordantSexAndSpecimenType {
            get {
                return ResourceManager.GetString("DiscordantSexAndSpecimenType", resourceCulture);
            }
        }
        
        public static string Disease {
            get {
                return ResourceManager.GetString("Disease", resourceCulture);
            }
        }
        
        public static string DiseasedAnimals {
            get {
                return ResourceManager.GetString("DiseasedAnimals", resourceCulture);
            }
        }
        
        public static string DiseasedAquaticAnimals {
            get {
                return ResourceManager.GetString("DiseasedAquaticAnimals", resourceCulture);
            }
        }
        
        public static string DiseasedTerrestrialAnimals {
            get {
                return ResourceManager.GetString("DiseasedTerrestrialAnimals", resourceCulture);
            }
        }
        
        public static string Disk {
            get {
                return ResourceManager.GetString("Disk", resourceCulture);
            }
        }
        
        public static string Disk1 {
            get {
                return ResourceManager.GetString("Disk1", resourceCulture);
            }
        }
        
        public static string DiskContent {
            get {
                return ResourceManager.GetString("DiskContent", resourceCulture);
            }
        }
        
        public static string DiskDiffusion {
            get {
                return ResourceManager.GetString("DiskDiffusion", resourceCulture);
            }
        }
        
        public static string DiskDiffusion1 {
            get {
                return ResourceManager.GetString("DiskDiffusion1", resourceCulture);
            }
        }
        
        public static string DiskDiffusionBreakpoints {
            get {
                return ResourceManager.GetString("DiskDiffusionBreakpoints", resourceCulture);
            }
        }
        
        public static string DiskDiffusionIsNotRecommendedForThisOrganismAndAntibiotic {
            get {
                return ResourceManager.GetString("DiskDiffusionIsNotRecommendedForThisOrganismAndAntibiotic", resourceCulture);
            }
        }
        
        public static string DiskDiffusionSpeciesSpecificBreakpoints {
            get {
                return ResourceManager.GetString("DiskDiffusionSpeciesSpecificBreakpoints", resourceCulture);
            }
        }
        
        public static string DisplayInFieldList {
            get {
                return ResourceManager.GetString("DisplayInFieldList", resourceCulture);
            }
        }
        
        public static string DisplayingResultsFor_ {
            get {
                return ResourceManager.GetString("DisplayingResultsFor:", resourceCulture);
            }
        }
        
        public static string DisplayTheHistogramsLegend {
            get {
                return ResourceManager.GetString("DisplayTheHistogramsLegend", resourceCulture);
            }
        }
        
        public static string DistinctCount {
            get {
                return ResourceManager.GetString("DistinctCount", resourceCulture);
            }
        }
        
        public static string DistributionOfAnimalsBySpecies {
            get {
                return ResourceManager.GetString("DistributionOfAnimalsBySpecies", resourceCulture);
            }
        }
        
        public static string DistributionOfIsolatesBySpecimenCategory {
            get {
                return ResourceManager.GetString("DistributionOfIsolatesBySpecimenCategory", resourceCulture);
            }
        }
        
        public static string DistributionOfMalePatientsByAgeGroup {
            get {
                return ResourceManager.GetString("DistributionOfMalePatientsByAgeGroup", resourceCulture);
            }
        }
        
        public static string DistributionOfPatientsByAgeGroup {
            get {
                return ResourceManager.GetString("DistributionOfPatientsByAgeGroup", resourceCulture);
            }
        }
        
        public static string Documentation {
            get {
                return ResourceManager.GetString("Documentation", resourceCulture);
            }
        }
        
        public static string Documents {
            get {
                return ResourceManager.GetString("Documents", resourceCulture);
            }
        }
        
        public static string DoesTheFirstRowOfTheDataFileHaveTheNamesOfTheDataFields_ {
            get {
                return ResourceManager.GetString("DoesTheFirstRowOfTheDataFileHaveTheNamesOfTheDataFields?", resourceCulture);
            }
        }
        
        public static string DoesYourFileIncludeAntibioticsResults_ {
            get {
                return ResourceManager.GetString("DoesYourFileIncludeAntibioticsResults?", resourceCulture);
            }
        }
        
        public static string DoNotMoveTheOriginalFiles {
            get {
                return ResourceManager.GetString("DoNotMoveTheOriginalFiles", resourceCulture);
            }
        }
        
        public static string DoNotPrint {
            get {
                return ResourceManager.GetString("DoNotPrint", resourceCulture);
            }
        }
        
        public static string DoNotRoundUp {
            get {
                return ResourceManager.GetString("DoNotRoundUp", resourceCulture);
            }
        }
        
        public static string DoubleClickToRemoveFiles {
            get {
                return ResourceManager.GetString("DoubleClickToRemoveFiles", resourceCulture);
            }
        }
        
        public static string Down1 {
            get {
                return ResourceManager.GetString("Down1", resourceCulture);
            }
        }
        
        public static string DownloadData {
            get {
                return ResourceManager.GetString("DownloadData", resourceCulture);
            }
        }
        
        public static string DownloadError {
            get {
                return ResourceManager.GetString("DownloadError", resourceCulture);
            }
        }
        
        public static string DoYouWantToAddTheMissingFieldsToTheDataFile {
            get {
                return ResourceManager.GetString("DoYouWantToAddTheMissingFieldsToTheDataFile", resourceCulture);
            }
        }
        
        public static string DoYouWantToCancelTheAnalysis {
            get {
                return ResourceManager.GetString("DoYouWantToCancelTheAnalysis", resourceCulture);
            }
        }
        
        public static string DoYouWantToCancelTheConversion {
            get {
                return ResourceManager.GetString("DoYouWantToCancelTheConversion", resourceCulture);
            }
        }
        
        public static string DoYouWantToClearAllOfTheSelectionCriteria {
            get {
                return ResourceManager.GetString("DoYouWantToClearAllOfTheSelectionCriteria", resourceCulture);
            }
        }
        
        public static string DoYouWantToClearTheCurrentInformation {
            get {
                return ResourceManager.GetString("DoYouWantToClearTheCurrentInformation", resourceCulture);
            }
        }
        
        public static string DoYouWantToClearThisSelectionCriteria {
            get {
                return ResourceManager.GetString("DoYouWantToClearThisSelectionCriteria", resourceCulture);
            }
        }
        
        public static string DoYouWantToContinue {
            get {
                return ResourceManager.GetString("DoYouWantToContinue", resourceCulture);
            }
        }
        
        public static string DoYouWantToContinueReadingTheDataFiles {
            get {
                return ResourceManager.GetString("DoYouWantToContinueReadingTheDataFiles", resourceCulture);
            }
        }
        
        public static string DoYouWantToCopyThisRule_ {
            get {
                return ResourceManager.GetString("DoYouWantToCopyThisRule?", resourceCulture);
            }
        }
        
        public static string DoYouWantToCreateANewConfigurationFile {
            get {
                return ResourceManager.GetString("DoYouWantToCreateANewConfigurationFile", resourceCulture);
            }
        }
        
        public static string DoYouWantToCreateANewDictionary {
            get {
                return ResourceManager.GetString("DoYouWantToCreateANewDictionary", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteTheseRows {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteTheseRows", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteThisConfigurationFile {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteThisConfigurationFile", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteThisIsolate {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteThisIsolate", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteThisLaboratory {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteThisLaboratory", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteThisMacro {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteThisMacro", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteThisProfile {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteThisProfile", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteThisReport {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteThisReport", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteThisRow {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteThisRow", resourceCulture);
            }
        }
        
        public static string DoYouWantToDeleteThisRule {
            get {
                return ResourceManager.GetString("DoYouWantToDeleteThisRule", resourceCulture);
            }
        }
        
        public static string DoYouWantToFindAnotherIsolate {
            get {
                return ResourceManager.GetString("DoYouWantToFindAnotherIsolate", resourceCulture);
            }
        }
        
        public static string DoYouWantToIndicateTheLocationOfTheCodeFiles {
            get {
                return ResourceManager.GetString("DoYouWantToIndicateTheLocationOfTheCodeFiles", resourceCulture);
            }
        }
        
        public static string DoYouWantToModifyTheLengthsOfTheFieldsInTheDataFile {
            get {
                return ResourceManager.GetString("DoYouWantToModifyTheLengthsOfTheFieldsInTheDataFile", resourceCulture);
            }
        }
        
        public static string DoYouWantToMoveTheFollowingDataFilesIntoTheNewDataFolder_ {
            get {
                return ResourceManager.GetString("DoYouWantToMoveTheFollowingDataFilesIntoTheNewDataFolder?", resourceCulture);
            }
        }
        
        public static string DoYouWantToOpenTheFileNow {
            get {
                return ResourceManager.GetString("DoYouWantToOpenTheFileNow", resourceCulture);
            }
        }
        
        public static string DoYouWantToOpenTheValidationReportNow {
            get {
                return ResourceManager.GetString("DoYouWantToOpenTheValidationReportNow", resourceCulture);
            }
        }
        
        public static string DoYouWantToOverrideIt {
            get {
                return ResourceManager.GetString("DoYouWantToOverrideIt", resourceCulture);
            }
        }
        
        public static string DoYouWantToRemoveTheFieldsFromTheDataFile {
            get {
                return ResourceManager.GetString("DoYouWantToRemoveTheFieldsFromTheDataFile", resourceCulture);
            }
        }
        
        public static string DoYouWantToReviewTheLaboratoryConfigurationNow {
            get {
                return ResourceManager.GetString("DoYouWantToReviewTheLaboratoryConfigurationNow", resourceCulture);
            }
        }
        
        public static string DoYouWantToReviewTheNewCodes {
            get {
                return ResourceManager.GetString("DoYouWantToReviewTheNewCodes", resourceCulture);
            }
        }
        
        public static string DoYouWantToSaveAllOfTheCodesToTheDictionary {
            get {
                return ResourceManager.GetString("DoYouWantToSaveAllOfTheCodesToTheDictionary", resourceCulture);
            }
        }
        
        public static string DoYouWantToSaveTheChanges {
            get {
                return ResourceManager.GetString("DoYouWantToSaveTheChanges", resourceCulture);
            }
        }
        
        public static string DoYouWantToSaveThisIsolate {
            get {
                return ResourceManager.GetString("DoYouWantToSaveThisIsolate", resourceCulture);
            }
        }
        
        public static string DoYouWantToUpdateTheAntibioticBreakpoints {
            get {
                return ResourceManager.GetString("DoYouWantToUpdateTheAntibioticBreakpoints", resourceCulture);
            }
        }
        
        public static string DoYouWantToUpdateTheAntibiotics {
            get {
                return ResourceManager.GetString("DoYouWantToUpdateTheAntibiotics", resourceCulture);
            }
        }
        
        public static string DoYouWantToUpdateTheBreakpointsWithTheMostRecentGuidelinesInTheCALNEVIOAntibioticList_ {
            get {
                return ResourceManager.GetString("DoYouWantToUpdateTheBreakpointsWithTheMostRecentGuidelinesInTheCALNEVIOAntibioticList?", resourceCulture);
            }
        }
        
        public static string DoYouWantToUpdateTheFileNow {
            get {
                return ResourceManager.GetString("DoYouWantToUpdateTheFileNow", resourceCulture);
            }
        }
        
        public static string DoYouWantToUpdateThisLaboratoryWithTheMostRecentDataFieldsAndCodes {
            get {
                return ResourceManager.GetString("DoYouWantToUpdateThisLaboratoryWithTheMostRecentDataFieldsAndCodes", resourceCulture);
            }
        }
        
        public static string DoYouWantToUpdateThisLaboratoryWithTheMostRecentEARSNetCAESARDataFieldsAndCodes {
            get {
                return ResourceManager.GetString("DoYouWantToUpdateThisLaboratoryWithTheMostRecentEARSNetCAESARDataFieldsAndCodes", resourceCulture);
            }
        }
        
        public static string DoYouWantToUpdateThisLaboratoryWithTheMostRecentWhoBloodCulture {
            get {
                return ResourceManager.GetString("DoYouWantToUpdateThisLaboratoryWithTheMostRecentWhoBloodCulture", resourceCulture);
            }
        }
        
        public static string DoYouWishToContinueReadingTheFiles {
            get {
                return ResourceManager.GetString("DoYouWishToContinueReadingTheFiles", resourceCulture);
            }
        }
        
        public static string DraftVersion {
            get {
                return ResourceManager.GetString("DraftVersion", resourceCulture);
            }
        }
        
        public static string Drives1 {
            get {
                return ResourceManager.GetString("Drives1", resourceCulture);
            }
        }
        
        public static string EarsNetDataCheckAndSummary {
            get {
                return ResourceManager.GetString("EarsNetDataCheckAndSummary", resourceCulture);
            }
        }
        
        public static string Edit {
            get {
                return ResourceManager.GetString("Edit", resourceCulture);
            }
        }
        
        public static string Edit1 {
            get {
                return ResourceManager.GetString("Edit1", resourceCulture);
            }
        }
        
        public static string Edit2 {
            get {
                return ResourceManager.GetString("Edit2", resourceCulture);
            }
        }
        
        public static string EditAntibioticProfile {
            get {
                return ResourceManager.GetString("EditAntibioticProfile", resourceCulture);
            }
        }
        
        public static string EditAntibioticProfiles {
            get {
                return ResourceManager.GetString("EditAntibioticProfiles", resourceCulture);
            }
        }
        
        public static string EditClinicalReport {
            get {
                return ResourceManager.GetString("EditClinicalReport", resourceCulture);
            }
        }
        
        public static string EditFormat1 {
            get {
                return ResourceManager.GetString("EditFormat1", resourceCulture);
            }
        }
        
        public static string EditIsolate {
            get {
                return ResourceManager.GetString("EditIsolate", resourceCulture);
            }
        }
        
        public static string EditIsolate1 {
            get {
                return ResourceManager.GetString("EditIsolate1", resourceCulture);
            }
        }
        
        public static string EditPassword {
            get {
                return ResourceManager.GetString("EditPassword", resourceCulture);
            }
        }
        
        public static string EditProfile_ {
            get {
                return ResourceManager.GetString("EditProfile:", resourceCulture);
            }
        }
        
        public static string EditProfiles {
            get {
                return ResourceManager.GetString("EditProfiles", resourceCulture);
            }
        }
        
        public static string EditTable {
            get {
                return ResourceManager.GetString("EditTable", resourceCulture);
            }
        }
        
        public static string EditTable1 {
            get {
                return ResourceManager.GetString("EditTable1", resourceCulture);
            }
        }
        
        public static string EGASP_Instructions {
            get {
                return ResourceManager.GetString("EGASP_Instructions", resourceCulture);
            }
        }
        
        public static string Email {
            get {
                return ResourceManager.GetString("Email", resourceCulture);
            }
        }
        
        public static string Email1 {
            get {
                return ResourceManager.GetString("Email1", resourceCulture);
            }
        }
        
        public static string EnableTheSpecialExclusionRulesForCertainOrganismsAndAntibiotics {
            get {
                return ResourceManager.GetString("EnableTheSpecialExclusionRulesForCertainOrganismsAndAntibiotics", resourceCulture);
            }
        }
        
        public static string Encrypt {
            get {
                return ResourceManager.GetString("Encrypt", resourceCulture);
            }
        }
        
        public static string EncryptIdentificationNumber {
            get {
                return ResourceManager.GetString("EncryptIdentificationNumber", resourceCulture);
            }
        }
        
        public static string EncryptPatientInfo {
            get {
                return ResourceManager.GetString("EncryptPatientInfo", resourceCulture);
            }
        }
        
        public static string EncryptPatientInformation1 {
            get {
                return ResourceManager.GetString("EncryptPatientInformation1", resourceCulture);
            }
        }
        
        public static string EncryptSpecimenNumber {
            get {
                return ResourceManager.GetString("EncryptSpecimenNumber", resourceCulture);
            }
        }
        
        public static string EndDate {
            get {
                return ResourceManager.GetString("EndDate", resourceCulture);
            }
        }
        
        public static string EnglishText {
            get {
                return ResourceManager.GetString("EnglishText", resourceCulture);
            }
        }
        
        public static string EnterANameAndFormatForTheNewDataFileClickOnBeginConversion {
            get {
                return ResourceManager.GetString("EnterANameAndFormatForTheNewDataFileClickOnBeginConversion", resourceCulture);
            }
        }
        
        public static string EnterInformationAboutTheAntibioticsInYourDataFile {
            get {
                return ResourceManager.GetString("EnterInformationAboutTheAntibioticsInYourDataFile", resourceCulture);
            }
        }
        
        public static string Enterobacterales {
            get {
                return ResourceManager.GetString("Enterobacterales", resourceCulture);
            }
        }
        
        public static string EnterTheCodesAndDateFormatsUsedInYourDataFiles {
            get {
                return ResourceManager.GetString("EnterTheCodesAndDateFormatsUsedInYourDataFiles", resourceCulture);
            }
        }
        
        public static string EnterTheNameCodeAndCountryOfTheNewLaboratory {
            get {
                return ResourceManager.GetString("EnterTheNameCodeAndCountryOfTheNewLaboratory", resourceCulture);
            }
        }
        
        public static string EnterTheNameOfTheCALNEVIO5DataFileAndANameForTheNewDataFile {
            get {
                return ResourceManager.GetString("EnterTheNameOfTheCALNEVIO5DataFileAndANameForTheNewDataFile", resourceCulture);
            }
        }
        
        public static string EnterTheNameOfTheCALNEVIODataFileAndANameForTheNewDataFile {
            get {
                return ResourceManager.GetString("EnterTheNameOfTheCALNEVIODataFileAndANameForTheNewDataFile", resourceCulture);
            }
        }
        
        public static string EnterTheNameOfTheCALNEVIOForDOSDataFileAndANameForTheNewCALNEVIODataFile {
            get {
                return ResourceManager.GetString("EnterTheNameOfTheCALNEVIOForDOSDataFileAndANameForTheNewCALNEVIODataFile", resourceCulture);
            }
        }
        
        public static string EnterTheSqliteFilename {
            get {
                return ResourceManager.GetString("EnterTheSqliteFilename", resourceCulture);
            }
        }
        
        public static string Environment {
            get {
                return ResourceManager.GetString("Environment", resourceCulture);
            }
        }
        
        public static string Environmental {
            get {
                return ResourceManager.GetString("Environmental", resourceCulture);
            }
        }
        
        public static string EpidemiologicalCutoffValues {
            get {
                return ResourceManager.GetString("EpidemiologicalCutoffValues", resourceCulture);
            }
        }
        
        public static string Epidemiology {
            get {
                return ResourceManager.GetString("Epidemiology", resourceCulture);
            }
        }
        
        public static string EpidemiologyReport {
            get {
                return ResourceManager.GetString("EpidemiologyReport", resourceCulture);
            }
        }
        
        public static string Episodes {
            get {
                return ResourceManager.GetString("Episodes", resourceCulture);
            }
        }
        
        public static string EpisodesOrPhenotypes {
            get {
                return ResourceManager.GetString("EpisodesOrPhenotypes", resourceCulture);
            }
        }
        
        public static string Equals_ {
            get {
                return ResourceManager.GetString("Equals_", resourceCulture);
            }
        }
        
        public static string Error {
            get {
                return ResourceManager.GetString("Error", resourceCulture);
            }
        }
        
        public static string ESBL {
            get {
                return ResourceManager.GetString("ESBL", resourceCulture);
            }
        }
        
        public static string ESBL_ProducingEnterobacteralesShouldBeReported {
            get {
                return ResourceManager.GetString("ESBL_ProducingEnterobacteralesShouldBeReported", resourceCulture);
            }
        }
        
        public static string Etest {
            get {
                return ResourceManager.GetString("Etest", resourceCulture);
            }
        }
        
        public static string Etest1 {
            get {
                return ResourceManager.GetString("Etest1", resourceCulture);
            }
        }
        
        public static string EtestConfirmatory {
            get {
                return ResourceManager.GetString("EtestConfirmatory", resourceCulture);
            }
        }
        
        public static string EucastDoesNotRecommendTheUseOfTheFollowingDiskPotencies {
            get {
                return ResourceManager.GetString("EucastDoesNotRecommendTheUseOfTheFollowingDiskPotencies", resourceCulture);
            }
        }
        
        public static string EucastRecommendsTheDiskPotenciesIndicatedBelow {
            get {
                return ResourceManager.GetString("EucastRecommendsTheDiskPotenciesIndicatedBelow", resourceCulture);
            }
        }
        
        public static string EuropeanUnion {
            get {
                return ResourceManager.GetString("EuropeanUnion", resourceCulture);
            }
        }
        
        public static string EvaluationVersion {
            get {
                return ResourceManager.GetString("EvaluationVersion", resourceCulture);
            }
        }
        
        public static string Example {
            get {
                return ResourceManager.GetString("Example", resourceCulture);
            }
        }
        
        public static string Exclude {
            get {
                return ResourceManager.GetString("Exclude", resourceCulture);
            }
        }
        
        public static string Exclude1 {
            get {
                return ResourceManager.GetString("Exclude1", resourceCulture);
            }
        }
        
        public static string ExcludedAntibiotics {
            get {
                return ResourceManager.GetString("ExcludedAntibiotics", resourceCulture);
            }
        }
        
        public static string ExcludeLaboratoryIsolates {
            get {
                return ResourceManager.GetString("ExcludeLaboratoryIsolates", resourceCulture);
            }
        }
        
        public static string ExcludeScreeningIsolates {
            get {
                return ResourceManager.GetString("ExcludeScreeningIsolates", resourceCulture);
            }
        }
        
        public static string ExcludeSpecimenType {
            get {
                return ResourceManager.GetString("ExcludeSpecimenType", resourceCulture);
            }
        }
        
        public static string ExecutiveSummary {
            get {
                return ResourceManager.GetString("ExecutiveSummary", resourceCulture);
            }
        }
        
        public static string Exit1 {
            get {
                return ResourceManager.GetString("Exit1", resourceCulture);
            }
        }
        
        public static string ExpectedContaminationRate {
            get {
                return ResourceManager.GetString("ExpectedContaminationRate", resourceCulture);
            }
        }
        
        public static string ExpectedSpecimenDates {
            get {
                return ResourceManager.GetString("ExpectedSpecimenDates", resourceCulture);
            }
        }
    }
}
