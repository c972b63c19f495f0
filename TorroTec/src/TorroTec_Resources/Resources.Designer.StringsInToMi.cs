namespace TorroTec.TorroTec_Resources {
    public partial class Resources {
        
        public static string IncludeInIsolateFilter {
            get {
                return ResourceManager.GetString("IncludeInIsolateFilter", resourceCulture);
            }
        }
        
        public static string IncludeIsolatesThatSatisfyAllOfTheSelectionCriteria {
            get {
                return ResourceManager.GetString("IncludeIsolatesThatSatisfyAllOfTheSelectionCriteria", resourceCulture);
            }
        }
        
        public static string IncludeIsolatesThatSatisfyAtLeastOneOfTheSelectionCriteria {
            get {
                return ResourceManager.GetString("IncludeIsolatesThatSatisfyAtLeastOneOfTheSelectionCriteria", resourceCulture);
            }
        }
        
        public static string IncludeMicrobiologicalAlerts {
            get {
                return ResourceManager.GetString("IncludeMicrobiologicalAlerts", resourceCulture);
            }
        }
        
        public static string IncludeOrExcludeAntibiotics {
            get {
                return ResourceManager.GetString("IncludeOrExcludeAntibiotics", resourceCulture);
            }
        }
        
        public static string IncludeUnderscoresInTheEncryptedValue {
            get {
                return ResourceManager.GetString("IncludeUnderscoresInTheEncryptedValue", resourceCulture);
            }
        }
        
        public static string IncludeWhichResultsInTheAnalysisOfEachSpecies {
            get {
                return ResourceManager.GetString("IncludeWhichResultsInTheAnalysisOfEachSpecies", resourceCulture);
            }
        }
        
        public static string Incomplete {
            get {
                return ResourceManager.GetString("Incomplete", resourceCulture);
            }
        }
        
        public static string IndicateTheCodesToUseInTheNewFile {
            get {
                return ResourceManager.GetString("IndicateTheCodesToUseInTheNewFile", resourceCulture);
            }
        }
        
        public static string IndicateTheFormatForTheNewDataFile {
            get {
                return ResourceManager.GetString("IndicateTheFormatForTheNewDataFile", resourceCulture);
            }
        }
        
        public static string IndicateTheGuidelinesTheTestMethodAndTheAntibioticName {
            get {
                return ResourceManager.GetString("IndicateTheGuidelinesTheTestMethodAndTheAntibioticName", resourceCulture);
            }
        }
        
        public static string IndicateTheIsolatesToBeIncludedInTheNewDataFile {
            get {
                return ResourceManager.GetString("IndicateTheIsolatesToBeIncludedInTheNewDataFile", resourceCulture);
            }
        }
        
        public static string IndicateTheNameAndFormatOfTheNewDataFile {
            get {
                return ResourceManager.GetString("IndicateTheNameAndFormatOfTheNewDataFile", resourceCulture);
            }
        }
        
        public static string IndicateTheNamesAndCodesOfTheDepartmentsInYourInstitution {
            get {
                return ResourceManager.GetString("IndicateTheNamesAndCodesOfTheDepartmentsInYourInstitution", resourceCulture);
            }
        }
        
        public static string IndicateTheNamesAndCodesOfTheInstitutionsWhichSendSpecimensToYourLaboratory {
            get {
                return ResourceManager.GetString("IndicateTheNamesAndCodesOfTheInstitutionsWhichSendSpecimensToYourLaboratory", resourceCulture);
            }
        }
        
        public static string IndicateTheRelationBetweenTheOriginalCodesAndTheCodesToUseInTheNewDataFile {
            get {
                return ResourceManager.GetString("IndicateTheRelationBetweenTheOriginalCodesAndTheCodesToUseInTheNewDataFile", resourceCulture);
            }
        }
        
        public static string IndicateWhichAntibioticsToUseInTheResistanceProfileProfileAntibiotics {
            get {
                return ResourceManager.GetString("IndicateWhichAntibioticsToUseInTheResistanceProfileProfileAntibiotics", resourceCulture);
            }
        }
        
        public static string IndicateWhichAntibioticsYouUsuallyTestForEachOrganismGroup {
            get {
                return ResourceManager.GetString("IndicateWhichAntibioticsYouUsuallyTestForEachOrganismGroup", resourceCulture);
            }
        }
        
        public static string IndicateWithAnXTheTestMethodsThatYouUseInYourLaboratory {
            get {
                return ResourceManager.GetString("IndicateWithAnXTheTestMethodsThatYouUseInYourLaboratory", resourceCulture);
            }
        }
        
        public static string Indicator {
            get {
                return ResourceManager.GetString("Indicator", resourceCulture);
            }
        }
        
        public static string Indicators {
            get {
                return ResourceManager.GetString("Indicators", resourceCulture);
            }
        }
        
        public static string Individual {
            get {
                return ResourceManager.GetString("Individual", resourceCulture);
            }
        }
        
        public static string InducibleClindamycinResistance {
            get {
                return ResourceManager.GetString("InducibleClindamycinResistance", resourceCulture);
            }
        }
        
        public static string InfectionControl {
            get {
                return ResourceManager.GetString("InfectionControl", resourceCulture);
            }
        }
        
        public static string InfectionControlAlert {
            get {
                return ResourceManager.GetString("InfectionControlAlert", resourceCulture);
            }
        }
        
        public static string InfectionOrigin {
            get {
                return ResourceManager.GetString("InfectionOrigin", resourceCulture);
            }
        }
        
        public static string Information {
            get {
                return ResourceManager.GetString("Information", resourceCulture);
            }
        }
        
        public static string InfrequentlyTestedAntibiotic {
            get {
                return ResourceManager.GetString("InfrequentlyTestedAntibiotic", resourceCulture);
            }
        }
        
        public static string Initializing {
            get {
                return ResourceManager.GetString("Initializing", resourceCulture);
            }
        }
        
        public static string InitializingClusterManager {
            get {
                return ResourceManager.GetString("InitializingClusterManager", resourceCulture);
            }
        }
        
        public static string Inpatient {
            get {
                return ResourceManager.GetString("Inpatient", resourceCulture);
            }
        }
        
        public static string InRange {
            get {
                return ResourceManager.GetString("InRange", resourceCulture);
            }
        }
        
        public static string Insect {
            get {
                return ResourceManager.GetString("Insect", resourceCulture);
            }
        }
        
        public static string Insert1 {
            get {
                return ResourceManager.GetString("Insert1", resourceCulture);
            }
        }
        
        public static string Install {
            get {
                return ResourceManager.GetString("Install", resourceCulture);
            }
        }
        
        public static string InstallingAMASS {
            get {
                return ResourceManager.GetString("InstallingAMASS", resourceCulture);
            }
        }
        
        public static string InstallTheUpdate {
            get {
                return ResourceManager.GetString("InstallTheUpdate", resourceCulture);
            }
        }
        
        public static string Institution {
            get {
                return ResourceManager.GetString("Institution", resourceCulture);
            }
        }
        
        public static string Institution1 {
            get {
                return ResourceManager.GetString("Institution1", resourceCulture);
            }
        }
        
        public static string Institutions {
            get {
                return ResourceManager.GetString("Institutions", resourceCulture);
            }
        }
        
        public static string Institutions1 {
            get {
                return ResourceManager.GetString("Institutions1", resourceCulture);
            }
        }
        
        public static string InsufficientData {
            get {
                return ResourceManager.GetString("InsufficientData", resourceCulture);
            }
        }
        
        public static string Interface_ {
            get {
                return ResourceManager.GetString("Interface_", resourceCulture);
            }
        }
        
        public static string Intermediate {
            get {
                return ResourceManager.GetString("Intermediate", resourceCulture);
            }
        }
        
        public static string IntermediateGrouping {
            get {
                return ResourceManager.GetString("IntermediateGrouping", resourceCulture);
            }
        }
        
        public static string InterpretAntimicrobialResults {
            get {
                return ResourceManager.GetString("InterpretAntimicrobialResults", resourceCulture);
            }
        }
        
        public static string InterpretationOfHalfDilutions {
            get {
                return ResourceManager.GetString("InterpretationOfHalfDilutions", resourceCulture);
            }
        }
        
        public static string Interpretations {
            get {
                return ResourceManager.GetString("Interpretations", resourceCulture);
            }
        }
        
        public static string InThisReportWeHaveFocusedPrimarilyOnAggregate {
            get {
                return ResourceManager.GetString("InThisReportWeHaveFocusedPrimarilyOnAggregate", resourceCulture);
            }
        }
        
        public static string InThisSection_YouCanAddNewIsolateEntriesUsingOurBuilt_InFormOrEditExistingEntries_ {
            get {
                return ResourceManager.GetString("InThisSection,YouCanAddNewIsolateEntriesUsingOurBuilt-InFormOrEditExistingEntries.", resourceCulture);
            }
        }
        
        public static string IntrinsicInterpretationRules {
            get {
                return ResourceManager.GetString("IntrinsicInterpretationRules", resourceCulture);
            }
        }
        
        public static string InvalidCast {
            get {
                return ResourceManager.GetString("InvalidCast", resourceCulture);
            }
        }
        
        public static string InvalidConfigurationFile {
            get {
                return ResourceManager.GetString("InvalidConfigurationFile", resourceCulture);
            }
        }
        
        public static string InvalidData {
            get {
                return ResourceManager.GetString("InvalidData", resourceCulture);
            }
        }
        
        public static string InvalidDataValues {
            get {
                return ResourceManager.GetString("InvalidDataValues", resourceCulture);
            }
        }
        
        public static string InvalidDate {
            get {
                return ResourceManager.GetString("InvalidDate", resourceCulture);
            }
        }
        
        public static string InvalidEntry {
            get {
                return ResourceManager.GetString("InvalidEntry", resourceCulture);
            }
        }
        
        public static string InvalidRecord {
            get {
                return ResourceManager.GetString("InvalidRecord", resourceCulture);
            }
        }
        
        public static string InvalidRecordsWillNotBeDeletedFromYourCALNEVIODataFileBut {
            get {
                return ResourceManager.GetString("InvalidRecordsWillNotBeDeletedFromYourCALNEVIODataFileBut", resourceCulture);
            }
        }
        
        public static string InvalidTestResult {
            get {
                return ResourceManager.GetString("InvalidTestResult", resourceCulture);
            }
        }
        
        public static string InvalidUID {
            get {
                return ResourceManager.GetString("InvalidUID", resourceCulture);
            }
        }
        
        public static string InvalidValues {
            get {
                return ResourceManager.GetString("InvalidValues", resourceCulture);
            }
        }
        
        public static string InWhatComputerPortIsTheCaliperConnected_ {
            get {
                return ResourceManager.GetString("InWhatComputerPortIsTheCaliperConnected?", resourceCulture);
            }
        }
        
        public static string InWhatSequenceDoTheAntibioticsAppear {
            get {
                return ResourceManager.GetString("InWhatSequenceDoTheAntibioticsAppear", resourceCulture);
            }
        }
        
        public static string InCALNEVIO50DataFilesWereSavedInTheMainCALNEVIO5Folder {
            get {
                return ResourceManager.GetString("InCALNEVIO50DataFilesWereSavedInTheMainCALNEVIO5Folder", resourceCulture);
            }
        }
        
        public static string InCALNEVIO5AllResultsAreSavedInOneFile {
            get {
                return ResourceManager.GetString("InCALNEVIO5AllResultsAreSavedInOneFile", resourceCulture);
            }
        }
        
        public static string InCALNEVIOAllResultsAreSavedInOneFile {
            get {
                return ResourceManager.GetString("InCALNEVIOAllResultsAreSavedInOneFile", resourceCulture);
            }
        }
        
        public static string InCALNEVIOForDosResultsFromDiskDiffusionMicAndEtestWereSavedInSeparateFiles {
            get {
                return ResourceManager.GetString("InCALNEVIOForDosResultsFromDiskDiffusionMicAndEtestWereSavedInSeparateFiles", resourceCulture);
            }
        }
        
        public static string InYourLaboratoryThisIsAnInfrequentResult {
            get {
                return ResourceManager.GetString("InYourLaboratoryThisIsAnInfrequentResult", resourceCulture);
            }
        }
        
        public static string Isolate {
            get {
                return ResourceManager.GetString("Isolate", resourceCulture);
            }
        }
        
        public static string IsolateCriteria {
            get {
                return ResourceManager.GetString("IsolateCriteria", resourceCulture);
            }
        }
        
        public static string IsolateCriteria1 {
            get {
                return ResourceManager.GetString("IsolateCriteria1", resourceCulture);
            }
        }
        
        public static string IsolateListing {
            get {
                return ResourceManager.GetString("IsolateListing", resourceCulture);
            }
        }
        
        public static string IsolateListing1 {
            get {
                return ResourceManager.GetString("IsolateListing1", resourceCulture);
            }
        }
        
        public static string IsolateListingAndSummary {
            get {
                return ResourceManager.GetString("IsolateListingAndSummary", resourceCulture);
            }
        }
        
        public static string IsolateListingAndSummary1 {
            get {
                return ResourceManager.GetString("IsolateListingAndSummary1", resourceCulture);
            }
        }
        
        public static string IsolateListingSummary {
            get {
                return ResourceManager.GetString("IsolateListingSummary", resourceCulture);
            }
        }
        
        public static string IsolateNumber {
            get {
                return ResourceManager.GetString("IsolateNumber", resourceCulture);
            }
        }
        
        public static string Isolates {
            get {
                return ResourceManager.GetString("Isolates", resourceCulture);
            }
        }
        
        public static string Isolates1 {
            get {
                return ResourceManager.GetString("Isolates1", resourceCulture);
            }
        }
        
        public static string IsolatesMeetAllOfTheSelectionCriteria {
            get {
                return ResourceManager.GetString("IsolatesMeetAllOfTheSelectionCriteria", resourceCulture);
            }
        }
        
        public static string IsolatesMeetAtLeastOneOfTheSelectionCriteria {
            get {
                return ResourceManager.GetString("IsolatesMeetAtLeastOneOfTheSelectionCriteria", resourceCulture);
            }
        }
        
        public static string IsolatesPerPatient {
            get {
                return ResourceManager.GetString("IsolatesPerPatient", resourceCulture);
            }
        }
        
        public static string IsolatesRequireMoreThanOneRowOfData {
            get {
                return ResourceManager.GetString("IsolatesRequireMoreThanOneRowOfData", resourceCulture);
            }
        }
        
        public static string IsolatesSatisfyAtLeastOneOfTheFollowingCriteria {
            get {
                return ResourceManager.GetString("IsolatesSatisfyAtLeastOneOfTheFollowingCriteria", resourceCulture);
            }
        }
        
        public static string IsolateSummary {
            get {
                return ResourceManager.GetString("IsolateSummary", resourceCulture);
            }
        }
        
        public static string IsTheCodeCorrect {
            get {
                return ResourceManager.GetString("IsTheCodeCorrect", resourceCulture);
            }
        }
        
        public static string ItIsImportantToNoteThatAQualityControlAlert {
            get {
                return ResourceManager.GetString("ItIsImportantToNoteThatAQualityControlAlert", resourceCulture);
            }
        }
        
        public static string ItWasNotPossibleToMakeTheChangesToTheDataFile {
            get {
                return ResourceManager.GetString("ItWasNotPossibleToMakeTheChangesToTheDataFile", resourceCulture);
            }
        }
        
        public static string ItWasNotPossibleToOpenTheFile {
            get {
                return ResourceManager.GetString("ItWasNotPossibleToOpenTheFile", resourceCulture);
            }
        }
        
        public static string January {
            get {
                return ResourceManager.GetString("January", resourceCulture);
            }
        }
        
        public static string Japan {
            get {
                return ResourceManager.GetString("Japan", resourceCulture);
            }
        }
        
        public static string July {
            get {
                return ResourceManager.GetString("July", resourceCulture);
            }
        }
        
        public static string June {
            get {
                return ResourceManager.GetString("June", resourceCulture);
            }
        }
        
        public static string KeepLogFileForDebugging {
            get {
                return ResourceManager.GetString("KeepLogFileForDebugging", resourceCulture);
            }
        }
        
        public static string KeepSaTScanTempFilesForDebugging {
            get {
                return ResourceManager.GetString("KeepSaTScanTempFilesForDebugging", resourceCulture);
            }
        }
        
        public static string Kid {
            get {
                return ResourceManager.GetString("Kid", resourceCulture);
            }
        }
        
        public static string Known {
            get {
                return ResourceManager.GetString("Known", resourceCulture);
            }
        }
        
        public static string Lab {
            get {
                return ResourceManager.GetString("Lab", resourceCulture);
            }
        }
        
        public static string Laboratory {
            get {
                return ResourceManager.GetString("Laboratory", resourceCulture);
            }
        }
        
        public static string LaboratoryCode {
            get {
                return ResourceManager.GetString("LaboratoryCode", resourceCulture);
            }
        }
        
        public static string LaboratoryConfiguration {
            get {
                return ResourceManager.GetString("LaboratoryConfiguration", resourceCulture);
            }
        }
        
        public static string LaboratoryFile {
            get {
                return ResourceManager.GetString("LaboratoryFile", resourceCulture);
            }
        }
        
        public static string LaboratoryFileInUse {
            get {
                return ResourceManager.GetString("LaboratoryFileInUse", resourceCulture);
            }
        }
        
        public static string LaboratoryFileName {
            get {
                return ResourceManager.GetString("LaboratoryFileName", resourceCulture);
            }
        }
        
        public static string LaboratoryList {
            get {
                return ResourceManager.GetString("LaboratoryList", resourceCulture);
            }
        }
        
        public static string LaboratoryName {
            get {
                return ResourceManager.GetString("LaboratoryName", resourceCulture);
            }
        }
        
        public static string LaboratoryOverview {
            get {
                return ResourceManager.GetString("LaboratoryOverview", resourceCulture);
            }
        }
        
        public static string LaboratoryType {
            get {
                return ResourceManager.GetString("LaboratoryType", resourceCulture);
            }
        }
        
        public static string Landscape1 {
            get {
                return ResourceManager.GetString("Landscape1", resourceCulture);
            }
        }
        
        public static string Language {
            get {
                return ResourceManager.GetString("Language", resourceCulture);
            }
        }
        
        public static string LanguageAndDates {
            get {
                return ResourceManager.GetString("LanguageAndDates", resourceCulture);
            }
        }
        
        public static string LanguageAndDates1 {
            get {
                return ResourceManager.GetString("LanguageAndDates1", resourceCulture);
            }
        }
        
        public static string Languages {
            get {
                return ResourceManager.GetString("Languages", resourceCulture);
            }
        }
        
        public static string LastDateEncountered {
            get {
                return ResourceManager.GetString("LastDateEncountered", resourceCulture);
            }
        }
        
        public static string LastIsolateFound {
            get {
                return ResourceManager.GetString("LastIsolateFound", resourceCulture);
            }
        }
        
        public static string LastModified {
            get {
                return ResourceManager.GetString("LastModified", resourceCulture);
            }
        }
        
        public static string LastName {
            get {
                return ResourceManager.GetString("LastName", resourceCulture);
            }
        }
        
        public static string LastPage {
            get {
                return ResourceManager.GetString("LastPage", resourceCulture);
            }
        }
        
        public static string LatestAvailable {
            get {
                return ResourceManager.GetString("LatestAvailable", resourceCulture);
            }
        }
        
        public static string Latitude {
            get {
                return ResourceManager.GetString("Latitude", resourceCulture);
            }
        }
        
        public static string LearnMoreAboutCALNEVIO {
            get {
                return ResourceManager.GetString("LearnMoreAboutCALNEVIO", resourceCulture);
            }
        }
        
        public static string Left {
            get {
                return ResourceManager.GetString("Left", resourceCulture);
            }
        }
        
        public static string Length {
            get {
                return ResourceManager.GetString("Length", resourceCulture);
            }
        }
        
        public static string LengthOfProtectedValue {
            get {
                return ResourceManager.GetString("LengthOfProtectedValue", resourceCulture);
            }
        }
        
        public static string LessThan {
            get {
                return ResourceManager.GetString("LessThan", resourceCulture);
            }
        }
        
        public static string LessThanOrEquals {
            get {
                return ResourceManager.GetString("LessThanOrEquals", resourceCulture);
            }
        }
        
        public static string LessThanOrEquals1 {
            get {
                return ResourceManager.GetString("LessThanOrEquals1", resourceCulture);
            }
        }
        
        public static string Letter {
            get {
                return ResourceManager.GetString("Letter", resourceCulture);
            }
        }
        
        public static string LimitedDataSet {
            get {
                return ResourceManager.GetString("LimitedDataSet", resourceCulture);
            }
        }
        
        public static string Line {
            get {
                return ResourceManager.GetString("Line", resourceCulture);
            }
        }
        
        public static string LinkingTables {
            get {
                return ResourceManager.GetString("LinkingTables", resourceCulture);
            }
        }
        
        public static string List {
            get {
                return ResourceManager.GetString("List", resourceCulture);
            }
        }
        
        public static string ListFilesOftype1 {
            get {
                return ResourceManager.GetString("ListFilesOftype1", resourceCulture);
            }
        }
        
        public static string Listing {
            get {
                return ResourceManager.GetString("Listing", resourceCulture);
            }
        }
        
        public static string Load1 {
            get {
                return ResourceManager.GetString("Load1", resourceCulture);
            }
        }
        
        public static string LoadingOutput {
            get {
                return ResourceManager.GetString("LoadingOutput", resourceCulture);
            }
        }
        
        public static string LoadingSecondPartOfOutput {
            get {
                return ResourceManager.GetString("LoadingSecondPartOfOutput", resourceCulture);
            }
        }
        
        public static string LocalAntibioticlist {
            get {
                return ResourceManager.GetString("LocalAntibioticlist", resourceCulture);
            }
        }
        
        public static string LocalAntibioticList1 {
            get {
                return ResourceManager.GetString("LocalAntibioticList1", resourceCulture);
            }
        }
        
        public static string LocalCode {
            get {
                return ResourceManager.GetString("LocalCode", resourceCulture);
            }
        }
        
        public static string LocalCode1 {
            get {
                return ResourceManager.GetString("LocalCode1", resourceCulture);
            }
        }
        
        public static string LocalOrganismCode {
            get {
                return ResourceManager.GetString("LocalOrganismCode", resourceCulture);
            }
        }
        
        public static string LocalPilotSurveillance {
            get {
                return ResourceManager.GetString("LocalPilotSurveillance", resourceCulture);
            }
        }
        
        public static string LocalSpecimenCode {
            get {
                return ResourceManager.GetString("LocalSpecimenCode", resourceCulture);
            }
        }
        
        public static string LocalValue {
            get {
                return ResourceManager.GetString("LocalValue", resourceCulture);
            }
        }
        
        public static string Location {
            get {
                return ResourceManager.GetString("Location", resourceCulture);
            }
        }
        
        public static string LocationGroups {
            get {
                return ResourceManager.GetString("LocationGroups", resourceCulture);
            }
        }
        
        public static string LocationName {
            get {
                return ResourceManager.GetString("LocationName", resourceCulture);
            }
        }
        
        public static string Locations {
            get {
                return ResourceManager.GetString("Locations", resourceCulture);
            }
        }
        
        public static string Locations1 {
            get {
                return ResourceManager.GetString("Locations1", resourceCulture);
            }
        }
        
        public static string LocationType {
            get {
                return ResourceManager.GetString("LocationType", resourceCulture);
            }
        }
        
        public static string LocationType1 {
            get {
                return ResourceManager.GetString("LocationType1", resourceCulture);
            }
        }
        
        public static string LogFile {
            get {
                return ResourceManager.GetString("LogFile", resourceCulture);
            }
        }
        
        public static string Logo {
            get {
                return ResourceManager.GetString("Logo", resourceCulture);
            }
        }
        
        public static string Logout {
            get {
                return ResourceManager.GetString("Logout", resourceCulture);
            }
        }
        
        public static string Longitude {
            get {
                return ResourceManager.GetString("Longitude", resourceCulture);
            }
        }
        
        public static string Lookin1 {
            get {
                return ResourceManager.GetString("Lookin1", resourceCulture);
            }
        }
        
        public static string Low {
            get {
                return ResourceManager.GetString("Low", resourceCulture);
            }
        }
        
        public static string LowerRespiratoryTract {
            get {
                return ResourceManager.GetString("LowerRespiratoryTract", resourceCulture);
            }
        }
        
        public static string Lowest {
            get {
                return ResourceManager.GetString("Lowest", resourceCulture);
            }
        }
        
        public static string LowFrequency {
            get {
                return ResourceManager.GetString("LowFrequency", resourceCulture);
            }
        }
        
        public static string LowFrequencyResults {
            get {
                return ResourceManager.GetString("LowFrequencyResults", resourceCulture);
            }
        }
        
        public static string LowPriority {
            get {
                return ResourceManager.GetString("LowPriority", resourceCulture);
            }
        }
        
        public static string Macro {
            get {
                return ResourceManager.GetString("Macro", resourceCulture);
            }
        }
        
        public static string MacroDefinitions {
            get {
                return ResourceManager.GetString("MacroDefinitions", resourceCulture);
            }
        }
        
        public static string MacroFiles {
            get {
                return ResourceManager.GetString("MacroFiles", resourceCulture);
            }
        }
        
        public static string Macrolides {
            get {
                return ResourceManager.GetString("Macrolides", resourceCulture);
            }
        }
        
        public static string MacroName {
            get {
                return ResourceManager.GetString("MacroName", resourceCulture);
            }
        }
        
        public static string MacroName1 {
            get {
                return ResourceManager.GetString("MacroName1", resourceCulture);
            }
        }
        
        public static string Macros {
            get {
                return ResourceManager.GetString("Macros", resourceCulture);
            }
        }
        
        public static string Macros1 {
            get {
                return ResourceManager.GetString("Macros1", resourceCulture);
            }
        }
        
        public static string MacroSection {
            get {
                return ResourceManager.GetString("MacroSection", resourceCulture);
            }
        }
        
        public static string MakeADatabaseOfIsolatesUsingAPreconfiguredLabConfigurationFile_EditIt_PrintIt_AndThenExportItAsSqliteFile {
            get {
                return ResourceManager.GetString("MakeADatabaseOfIsolatesUsingAPreconfiguredLabConfigurationFile,EditIt,PrintIt,AndThenExportIt" +
                        "AsSqliteFile", resourceCulture);
            }
        }
        
        public static string MakeAnyNecessaryChanges {
            get {
                return ResourceManager.GetString("MakeAnyNecessaryChanges", resourceCulture);
            }
        }
        
        public static string MakeYourSelectionsByDoubleClickingOrByTypingTheCodes {
            get {
                return ResourceManager.GetString("MakeYourSelectionsByDoubleClickingOrByTypingTheCodes", resourceCulture);
            }
        }
        
        public static string MakeYourSelectionsByDoubleClickingOrByTypingTheFileNames {
            get {
                return ResourceManager.GetString("MakeYourSelectionsByDoubleClickingOrByTypingTheFileNames", resourceCulture);
            }
        }
        
        public static string Male {
            get {
                return ResourceManager.GetString("Male", resourceCulture);
            }
        }
        
        public static string March {
            get {
                return ResourceManager.GetString("March", resourceCulture);
            }
        }
        
        public static string MarketCategory {
            get {
                return ResourceManager.GetString("MarketCategory", resourceCulture);
            }
        }
        
        public static string MatchCase {
            get {
                return ResourceManager.GetString("MatchCase", resourceCulture);
            }
        }
        
        public static string Matchcase1 {
            get {
                return ResourceManager.GetString("Matchcase1", resourceCulture);
            }
        }
        
        public static string MatchEntireCellContents {
            get {
                return ResourceManager.GetString("MatchEntireCellContents", resourceCulture);
            }
        }
        
        public static string MatchwholeWordOnly1 {
            get {
                return ResourceManager.GetString("MatchwholeWordOnly1", resourceCulture);
            }
        }
        
        public static string MatchWithPartOfTheField {
            get {
                return ResourceManager.GetString("MatchWithPartOfTheField", resourceCulture);
            }
        }
        
        public static string MatchWithTheCompleteField {
            get {
                return ResourceManager.GetString("MatchWithTheCompleteField", resourceCulture);
            }
        }
        
        public static string Max10Letters {
            get {
                return ResourceManager.GetString("Max10Letters", resourceCulture);
            }
        }
        
        public static string Maximize1 {
            get {
                return ResourceManager.GetString("Maximize1", resourceCulture);
            }
        }
        
        public static string Maximum {
            get {
                return ResourceManager.GetString("Maximum", resourceCulture);
            }
        }
        
        public static string MaximumClusterLength {
            get {
                return ResourceManager.GetString("MaximumClusterLength", resourceCulture);
            }
        }
        
        public static string MaximumPercentIntermediate {
            get {
                return ResourceManager.GetString("MaximumPercentIntermediate", resourceCulture);
            }
        }
        
        public static string MaximumPercentNonSusceptible {
            get {
                return ResourceManager.GetString("MaximumPercentNonSusceptible", resourceCulture);
            }
        }
        
        public static string MaximumPercentUnknown {
            get {
                return ResourceManager.GetString("MaximumPercentUnknown", resourceCulture);
            }
        }
        
        public static string May {
            get {
                return ResourceManager.GetString("May", resourceCulture);
            }
        }
        
        public static string Mean {
            get {
                return ResourceManager.GetString("Mean", resourceCulture);
            }
        }
        
        public static string MeasurementIsNotOneOfTheAllowedValues {
            get {
                return ResourceManager.GetString("MeasurementIsNotOneOfTheAllowedValues", resourceCulture);
            }
        }
        
        public static string MeasurementRanges {
            get {
                return ResourceManager.GetString("MeasurementRanges", resourceCulture);
            }
        }
        
        public static string MeasurementsAndInterpretations {
            get {
                return ResourceManager.GetString("MeasurementsAndInterpretations", resourceCulture);
            }
        }
        
        public static string Median {
            get {
                return ResourceManager.GetString("Median", resourceCulture);
            }
        }
        
        public static string MedianAgeGroup {
            get {
                return ResourceManager.GetString("MedianAgeGroup", resourceCulture);
            }
        }
        
        public static string Medium {
            get {
                return ResourceManager.GetString("Medium", resourceCulture);
            }
        }
        
        public static string MediumPriority {
            get {
                return ResourceManager.GetString("MediumPriority", resourceCulture);
            }
        }
        
        public static string Meningitis {
            get {
                return ResourceManager.GetString("Meningitis", resourceCulture);
            }
        }
        
        public static string MeropenemResistant {
            get {
                return ResourceManager.GetString("MeropenemResistant", resourceCulture);
            }
        }
        
        public static string Message {
            get {
                return ResourceManager.GetString("Message", resourceCulture);
            }
        }
        
        public static string MessageFile {
            get {
                return ResourceManager.GetString("MessageFile", resourceCulture);
            }
        }
        
        public static string Messages {
            get {
                return ResourceManager.GetString("Messages", resourceCulture);
            }
        }
        
        public static string Messages1 {
            get {
                return ResourceManager.GetString("Messages1", resourceCulture);
            }
        }
        
        public static string Metadata {
            get {
                return ResourceManager.GetString("Metadata", resourceCulture);
            }
        }
        
        public static string MethicillinResistantMRSA {
            get {
                return ResourceManager.GetString("MethicillinResistantMRSA", resourceCulture);
            }
        }
        
        public static string Methods {
            get {
                return ResourceManager.GetString("Methods", resourceCulture);
            }
        }
        
        public static string MIC {
            get {
                return ResourceManager.GetString("MIC", resourceCulture);
            }
        }
        
        public static string MIC_ByYear {
            get {
                return ResourceManager.GetString("MIC_ByYear", resourceCulture);
            }
        }
        
        public static string MIC_Distribution {
            get {
                return ResourceManager.GetString("MIC_Distribution", resourceCulture);
            }
        }
        
        public static string MIC1 {
            get {
                return ResourceManager.GetString("MIC1", resourceCulture);
            }
        }
        
        public static string MIC50 {
            get {
                return ResourceManager.GetString("MIC50", resourceCulture);
            }
        }
        
        public static string MIC90 {
            get {
                return ResourceManager.GetString("MIC90", resourceCulture);
            }
        }
        
        public static string MICandEtest {
            get {
                return ResourceManager.GetString("MICandEtest", resourceCulture);
            }
        }
        
        public static string MICandEtest1 {
            get {
                return ResourceManager.GetString("MICandEtest1", resourceCulture);
            }
        }
        
        public static string MICandEtestHalfDilutions {
            get {
                return ResourceManager.GetString("MICandEtestHalfDilutions", resourceCulture);
            }
        }
        
        public static string MICBreakpoints {
            get {
                return ResourceManager.GetString("MICBreakpoints", resourceCulture);
            }
        }
        
        public static string MICRange {
            get {
                return ResourceManager.GetString("MICRange", resourceCulture);
            }
        }
        
        public static string MicrobiologicalAlerts {
            get {
                return ResourceManager.GetString("MicrobiologicalAlerts", resourceCulture);
            }
        }
        
        public static string Microbiologist {
            get {
                return ResourceManager.GetString("Microbiologist", resourceCulture);
            }
        }
        
        public static string MicrobiologistAndClinicalReportMessage {
            get {
                return ResourceManager.GetString("MicrobiologistAndClinicalReportMessage", resourceCulture);
            }
        }
    }
}
