namespace TorroTec.TorroTec_Resources {
    public partial class Resources {
        
        public static string ExpectedValue {
            get {
                return ResourceManager.GetString("ExpectedValue", resourceCulture);
            }
        }
        
        public static string ExpertAntibioticInterpretationRules {
            get {
                return ResourceManager.GetString("ExpertAntibioticInterpretationRules", resourceCulture);
            }
        }
        
        public static string ExpertRules {
            get {
                return ResourceManager.GetString("ExpertRules", resourceCulture);
            }
        }
        
        public static string ExponentialWeightedMovingAverage {
            get {
                return ResourceManager.GetString("ExponentialWeightedMovingAverage", resourceCulture);
            }
        }
        
        public static string Export {
            get {
                return ResourceManager.GetString("Export", resourceCulture);
            }
        }
        
        public static string ExportedData {
            get {
                return ResourceManager.GetString("ExportedData", resourceCulture);
            }
        }
        
        public static string ExportingClusters {
            get {
                return ResourceManager.GetString("ExportingClusters", resourceCulture);
            }
        }
        
        public static string ExportSqlite {
            get {
                return ResourceManager.GetString("ExportSqlite", resourceCulture);
            }
        }
        
        public static string ExportToDHIS2 {
            get {
                return ResourceManager.GetString("ExportToDHIS2", resourceCulture);
            }
        }
        
        public static string ExportToNewFile {
            get {
                return ResourceManager.GetString("ExportToNewFile", resourceCulture);
            }
        }
        
        public static string ExposureFactors {
            get {
                return ResourceManager.GetString("ExposureFactors", resourceCulture);
            }
        }
        
        public static string ExtendedList {
            get {
                return ResourceManager.GetString("ExtendedList", resourceCulture);
            }
        }
        
        public static string ExtendedList1 {
            get {
                return ResourceManager.GetString("ExtendedList1", resourceCulture);
            }
        }
        
        public static string FacilityCodeOverride {
            get {
                return ResourceManager.GetString("FacilityCodeOverride", resourceCulture);
            }
        }
        
        public static string FailedToInitializeTheCaliperPleaseVerifyYourSettings {
            get {
                return ResourceManager.GetString("FailedToInitializeTheCaliperPleaseVerifyYourSettings", resourceCulture);
            }
        }
        
        public static string QUARIVAN_ThisReportWasDevelopedByTheWHO_CollaboratingCentre {
            get {
                return ResourceManager.GetString("QUARIVAN_ThisReportWasDevelopedByTheWHO_CollaboratingCentre", resourceCulture);
            }
        }
        
        public static string QUARIVANAnimalHealth {
            get {
                return ResourceManager.GetString("QUARIVANAnimalHealth", resourceCulture);
            }
        }
        
        public static string Farm {
            get {
                return ResourceManager.GetString("Farm", resourceCulture);
            }
        }
        
        public static string FastidiousOrganisms {
            get {
                return ResourceManager.GetString("FastidiousOrganisms", resourceCulture);
            }
        }
        
        public static string Fax {
            get {
                return ResourceManager.GetString("Fax", resourceCulture);
            }
        }
        
        public static string February {
            get {
                return ResourceManager.GetString("February", resourceCulture);
            }
        }
        
        public static string Female {
            get {
                return ResourceManager.GetString("Female", resourceCulture);
            }
        }
        
        public static string FieldAlreadySelected {
            get {
                return ResourceManager.GetString("FieldAlreadySelected", resourceCulture);
            }
        }
        
        public static string FieldDelimiter {
            get {
                return ResourceManager.GetString("FieldDelimiter", resourceCulture);
            }
        }
        
        public static string FieldDescription {
            get {
                return ResourceManager.GetString("FieldDescription", resourceCulture);
            }
        }
        
        public static string FieldDescriptions1 {
            get {
                return ResourceManager.GetString("FieldDescriptions1", resourceCulture);
            }
        }
        
        public static string FieldName {
            get {
                return ResourceManager.GetString("FieldName", resourceCulture);
            }
        }
        
        public static string FieldNumber {
            get {
                return ResourceManager.GetString("FieldNumber", resourceCulture);
            }
        }
        
        public static string FigureFiveDisplaysTheTenSpeciesWithTheGreatest {
            get {
                return ResourceManager.GetString("FigureFiveDisplaysTheTenSpeciesWithTheGreatest", resourceCulture);
            }
        }
        
        public static string FigureSixDisplaysTheNumberOfRecordsForOtherOrganisms {
            get {
                return ResourceManager.GetString("FigureSixDisplaysTheNumberOfRecordsForOtherOrganisms", resourceCulture);
            }
        }
        
        public static string FigureThreeShowsMetricsForDataEntryCompletenessAndValidity {
            get {
                return ResourceManager.GetString("FigureThreeShowsMetricsForDataEntryCompletenessAndValidity", resourceCulture);
            }
        }
        
        public static string File {
            get {
                return ResourceManager.GetString("File", resourceCulture);
            }
        }
        
        public static string File1 {
            get {
                return ResourceManager.GetString("File1", resourceCulture);
            }
        }
        
        public static string File2 {
            get {
                return ResourceManager.GetString("File2", resourceCulture);
            }
        }
        
        public static string File21 {
            get {
                return ResourceManager.GetString("File21", resourceCulture);
            }
        }
        
        public static string FileFormat {
            get {
                return ResourceManager.GetString("FileFormat", resourceCulture);
            }
        }
        
        public static string FileFormatConfiguration {
            get {
                return ResourceManager.GetString("FileFormatConfiguration", resourceCulture);
            }
        }
        
        public static string FileInUse {
            get {
                return ResourceManager.GetString("FileInUse", resourceCulture);
            }
        }
        
        public static string FileLocation {
            get {
                return ResourceManager.GetString("FileLocation", resourceCulture);
            }
        }
        
        public static string FileLocations {
            get {
                return ResourceManager.GetString("FileLocations", resourceCulture);
            }
        }
        
        public static string FileLocations1 {
            get {
                return ResourceManager.GetString("FileLocations1", resourceCulture);
            }
        }
        
        public static string FileName {
            get {
                return ResourceManager.GetString("FileName", resourceCulture);
            }
        }
        
        public static string FileName1 {
            get {
                return ResourceManager.GetString("FileName1", resourceCulture);
            }
        }
        
        public static string Filename2 {
            get {
                return ResourceManager.GetString("Filename2", resourceCulture);
            }
        }
        
        public static string FileName3 {
            get {
                return ResourceManager.GetString("FileName3", resourceCulture);
            }
        }
        
        public static string FileNameToBeSaved_ {
            get {
                return ResourceManager.GetString("FileNameToBeSaved:", resourceCulture);
            }
        }
        
        public static string FileOrigin {
            get {
                return ResourceManager.GetString("FileOrigin", resourceCulture);
            }
        }
        
        public static string files {
            get {
                return ResourceManager.GetString("files", resourceCulture);
            }
        }
        
        public static string FilesForDataAnalysis {
            get {
                return ResourceManager.GetString("FilesForDataAnalysis", resourceCulture);
            }
        }
        
        public static string FilesOfType1 {
            get {
                return ResourceManager.GetString("FilesOfType1", resourceCulture);
            }
        }
        
        public static string FilesOnServer {
            get {
                return ResourceManager.GetString("FilesOnServer", resourceCulture);
            }
        }
        
        public static string FileStructure {
            get {
                return ResourceManager.GetString("FileStructure", resourceCulture);
            }
        }
        
        public static string FileStructure1 {
            get {
                return ResourceManager.GetString("FileStructure1", resourceCulture);
            }
        }
        
        public static string Final {
            get {
                return ResourceManager.GetString("Final", resourceCulture);
            }
        }
        
        public static string FinalizingDocument {
            get {
                return ResourceManager.GetString("FinalizingDocument", resourceCulture);
            }
        }
        
        public static string Find {
            get {
                return ResourceManager.GetString("Find", resourceCulture);
            }
        }
        
        public static string Find1 {
            get {
                return ResourceManager.GetString("Find1", resourceCulture);
            }
        }
        
        public static string FindAndReplace {
            get {
                return ResourceManager.GetString("FindAndReplace", resourceCulture);
            }
        }
        
        public static string FindFirst1 {
            get {
                return ResourceManager.GetString("FindFirst1", resourceCulture);
            }
        }
        
        public static string FindNext1 {
            get {
                return ResourceManager.GetString("FindNext1", resourceCulture);
            }
        }
        
        public static string FindWhat {
            get {
                return ResourceManager.GetString("FindWhat", resourceCulture);
            }
        }
        
        public static string FindWhat1 {
            get {
                return ResourceManager.GetString("FindWhat1", resourceCulture);
            }
        }
        
        public static string Finfish {
            get {
                return ResourceManager.GetString("Finfish", resourceCulture);
            }
        }
        
        public static string First {
            get {
                return ResourceManager.GetString("First", resourceCulture);
            }
        }
        
        public static string FirstDateEncountered {
            get {
                return ResourceManager.GetString("FirstDateEncountered", resourceCulture);
            }
        }
        
        public static string FirstIsolateFound {
            get {
                return ResourceManager.GetString("FirstIsolateFound", resourceCulture);
            }
        }
        
        public static string FirstIsolateOnly {
            get {
                return ResourceManager.GetString("FirstIsolateOnly", resourceCulture);
            }
        }
        
        public static string FirstIsolateOnlyPhenotypesAdjustedForMissingAndIntermediateResults {
            get {
                return ResourceManager.GetString("FirstIsolateOnlyPhenotypesAdjustedForMissingAndIntermediateResults", resourceCulture);
            }
        }
        
        public static string FirstIsolateWithAntibioticResults {
            get {
                return ResourceManager.GetString("FirstIsolateWithAntibioticResults", resourceCulture);
            }
        }
        
        public static string FirstLineAntibiotics {
            get {
                return ResourceManager.GetString("FirstLineAntibiotics", resourceCulture);
            }
        }
        
        public static string FirstName {
            get {
                return ResourceManager.GetString("FirstName", resourceCulture);
            }
        }
        
        public static string FirstPage {
            get {
                return ResourceManager.GetString("FirstPage", resourceCulture);
            }
        }
        
        public static string FirstTimeNonSusceptible {
            get {
                return ResourceManager.GetString("FirstTimeNonSusceptible", resourceCulture);
            }
        }
        
        public static string FirstTimeSusceptible {
            get {
                return ResourceManager.GetString("FirstTimeSusceptible", resourceCulture);
            }
        }
        
        public static string FixedAntibioticSequence {
            get {
                return ResourceManager.GetString("FixedAntibioticSequence", resourceCulture);
            }
        }
        
        public static string FixedColumns {
            get {
                return ResourceManager.GetString("FixedColumns", resourceCulture);
            }
        }
        
        public static string FixedValue {
            get {
                return ResourceManager.GetString("FixedValue", resourceCulture);
            }
        }
        
        public static string Flatfish {
            get {
                return ResourceManager.GetString("Flatfish", resourceCulture);
            }
        }
        
        public static string FluoroquinoloneResistant {
            get {
                return ResourceManager.GetString("FluoroquinoloneResistant", resourceCulture);
            }
        }
        
        public static string Fluoroquinolones {
            get {
                return ResourceManager.GetString("Fluoroquinolones", resourceCulture);
            }
        }
        
        public static string Folder {
            get {
                return ResourceManager.GetString("Folder", resourceCulture);
            }
        }
        
        public static string Folders1 {
            get {
                return ResourceManager.GetString("Folders1", resourceCulture);
            }
        }
        
        public static string Font {
            get {
                return ResourceManager.GetString("Font", resourceCulture);
            }
        }
        
        public static string FontSelection {
            get {
                return ResourceManager.GetString("FontSelection", resourceCulture);
            }
        }
        
        public static string Food {
            get {
                return ResourceManager.GetString("Food", resourceCulture);
            }
        }
        
        public static string FoodAnimal {
            get {
                return ResourceManager.GetString("FoodAnimal", resourceCulture);
            }
        }
        
        public static string FoodType {
            get {
                return ResourceManager.GetString("FoodType", resourceCulture);
            }
        }
        
        public static string ForAccessFilesOnly {
            get {
                return ResourceManager.GetString("ForAccessFilesOnly", resourceCulture);
            }
        }
        
        public static string ForExample_ {
            get {
                return ResourceManager.GetString("ForExample:", resourceCulture);
            }
        }
        
        public static string ForExample_Labsuper101ForSupervisorRole {
            get {
                return ResourceManager.GetString("ForExample:Labsuper101ForSupervisorRole", resourceCulture);
            }
        }
        
        public static string ForExample_WHO_TST_2000_01 {
            get {
                return ResourceManager.GetString("ForExample:WHO-TST-2000-01", resourceCulture);
            }
        }
        
        public static string ForgetCodes1 {
            get {
                return ResourceManager.GetString("ForgetCodes1", resourceCulture);
            }
        }
        
        public static string ForManyYearsCalnevioHasUsedASimpleFileStructure {
            get {
                return ResourceManager.GetString("ForManyYearsCalnevioHasUsedASimpleFileStructure", resourceCulture);
            }
        }
        
        public static string Format1 {
            get {
                return ResourceManager.GetString("Format1", resourceCulture);
            }
        }
        
        public static string Format2 {
            get {
                return ResourceManager.GetString("Format2", resourceCulture);
            }
        }
        
        public static string Format3 {
            get {
                return ResourceManager.GetString("Format3", resourceCulture);
            }
        }
        
        public static string Format4 {
            get {
                return ResourceManager.GetString("Format4", resourceCulture);
            }
        }
        
        public static string ForTheSubmittedData {
            get {
                return ResourceManager.GetString("ForTheSubmittedData", resourceCulture);
            }
        }
        
        public static string ForThisAnalysisYouMayNotIncludeBothAntibioticAndNonAntibioticCriteria {
            get {
                return ResourceManager.GetString("ForThisAnalysisYouMayNotIncludeBothAntibioticAndNonAntibioticCriteria", resourceCulture);
            }
        }
        
        public static string FreeingSystemResources {
            get {
                return ResourceManager.GetString("FreeingSystemResources", resourceCulture);
            }
        }
        
        public static string FrenchMicrobiologySociety {
            get {
                return ResourceManager.GetString("FrenchMicrobiologySociety", resourceCulture);
            }
        }
        
        public static string FrequencyAlerts {
            get {
                return ResourceManager.GetString("FrequencyAlerts", resourceCulture);
            }
        }
        
        public static string FrequencyAlertsAreBasedOnHistoricDataFromYourLaboratory {
            get {
                return ResourceManager.GetString("FrequencyAlertsAreBasedOnHistoricDataFromYourLaboratory", resourceCulture);
            }
        }
        
        public static string from1 {
            get {
                return ResourceManager.GetString("from1", resourceCulture);
            }
        }
        
        public static string FullConfiguration {
            get {
                return ResourceManager.GetString("FullConfiguration", resourceCulture);
            }
        }
        
        public static string FullName {
            get {
                return ResourceManager.GetString("FullName", resourceCulture);
            }
        }
        
        public static string Fungi {
            get {
                return ResourceManager.GetString("Fungi", resourceCulture);
            }
        }
        
        public static string Gender {
            get {
                return ResourceManager.GetString("Gender", resourceCulture);
            }
        }
        
        public static string General {
            get {
                return ResourceManager.GetString("General", resourceCulture);
            }
        }
        
        public static string GeneralBreakpoints {
            get {
                return ResourceManager.GetString("GeneralBreakpoints", resourceCulture);
            }
        }
        
        public static string GeneralOverview {
            get {
                return ResourceManager.GetString("GeneralOverview", resourceCulture);
            }
        }
        
        public static string GenerateAntibioticInterpretations {
            get {
                return ResourceManager.GetString("GenerateAntibioticInterpretations", resourceCulture);
            }
        }
        
        public static string GenerateCodeListsForTheSelectedFieldsBelow {
            get {
                return ResourceManager.GetString("GenerateCodeListsForTheSelectedFieldsBelow", resourceCulture);
            }
        }
        
        public static string GeneratePassword {
            get {
                return ResourceManager.GetString("GeneratePassword", resourceCulture);
            }
        }
        
        public static string GenerateResistanceProfilesFromTheSelectedDataFiles {
            get {
                return ResourceManager.GetString("GenerateResistanceProfilesFromTheSelectedDataFiles", resourceCulture);
            }
        }
        
        public static string GenerateTheDataFeedbackReport {
            get {
                return ResourceManager.GetString("GenerateTheDataFeedbackReport", resourceCulture);
            }
        }
        
        public static string GeneratingTheMicrosoftWordDocument {
            get {
                return ResourceManager.GetString("GeneratingTheMicrosoftWordDocument", resourceCulture);
            }
        }
        
        public static string Genital {
            get {
                return ResourceManager.GetString("Genital", resourceCulture);
            }
        }
        
        public static string GentamicinWasNotRetested {
            get {
                return ResourceManager.GetString("GentamicinWasNotRetested", resourceCulture);
            }
        }
        
        public static string GeomMean {
            get {
                return ResourceManager.GetString("GeomMean", resourceCulture);
            }
        }
        
        public static string Geriatric {
            get {
                return ResourceManager.GetString("Geriatric", resourceCulture);
            }
        }
        
        public static string GiveANameToTheDictionaryFile {
            get {
                return ResourceManager.GetString("GiveANameToTheDictionaryFile", resourceCulture);
            }
        }
        
        public static string GiveANameToTheNewDataFile {
            get {
                return ResourceManager.GetString("GiveANameToTheNewDataFile", resourceCulture);
            }
        }
        
        public static string GlassIsolates {
            get {
                return ResourceManager.GetString("GlassIsolates", resourceCulture);
            }
        }
        
        public static string Global_ {
            get {
                return ResourceManager.GetString("Global_", resourceCulture);
            }
        }
        
        public static string GradientDiffusion {
            get {
                return ResourceManager.GetString("GradientDiffusion", resourceCulture);
            }
        }
        
        public static string GramNegative {
            get {
                return ResourceManager.GetString("GramNegative", resourceCulture);
            }
        }
        
        public static string GramNegativeAnaerobes {
            get {
                return ResourceManager.GetString("GramNegativeAnaerobes", resourceCulture);
            }
        }
        
        public static string GramNegativeAndCultureNegative {
            get {
                return ResourceManager.GetString("GramNegativeAndCultureNegative", resourceCulture);
            }
        }
        
        public static string GramNegativeAndCulturePositive {
            get {
                return ResourceManager.GetString("GramNegativeAndCulturePositive", resourceCulture);
            }
        }
        
        public static string GramNegativeAntibiogram {
            get {
                return ResourceManager.GetString("GramNegativeAntibiogram", resourceCulture);
            }
        }
        
        public static string GramNegativeDiplococcusIdentified {
            get {
                return ResourceManager.GetString("GramNegativeDiplococcusIdentified", resourceCulture);
            }
        }
        
        public static string GramNegativeOrganisms {
            get {
                return ResourceManager.GetString("GramNegativeOrganisms", resourceCulture);
            }
        }
        
        public static string GramNegativeUrine {
            get {
                return ResourceManager.GetString("GramNegativeUrine", resourceCulture);
            }
        }
        
        public static string GramPositive {
            get {
                return ResourceManager.GetString("GramPositive", resourceCulture);
            }
        }
        
        public static string GramPositiveAnaerobes {
            get {
                return ResourceManager.GetString("GramPositiveAnaerobes", resourceCulture);
            }
        }
        
        public static string GramPositiveAndCultureNegative {
            get {
                return ResourceManager.GetString("GramPositiveAndCultureNegative", resourceCulture);
            }
        }
        
        public static string GramPositiveAndCulturePositive {
            get {
                return ResourceManager.GetString("GramPositiveAndCulturePositive", resourceCulture);
            }
        }
        
        public static string GramPositiveAndGramNegativeAntibiograms {
            get {
                return ResourceManager.GetString("GramPositiveAndGramNegativeAntibiograms", resourceCulture);
            }
        }
        
        public static string GramPositiveAntibiogram {
            get {
                return ResourceManager.GetString("GramPositiveAntibiogram", resourceCulture);
            }
        }
        
        public static string GramPositiveOrganisms {
            get {
                return ResourceManager.GetString("GramPositiveOrganisms", resourceCulture);
            }
        }
        
        public static string GramPositiveUrine {
            get {
                return ResourceManager.GetString("GramPositiveUrine", resourceCulture);
            }
        }
        
        public static string GramStain {
            get {
                return ResourceManager.GetString("GramStain", resourceCulture);
            }
        }
        
        public static string GramStainDateCannotBeInTheFuture {
            get {
                return ResourceManager.GetString("GramStainDateCannotBeInTheFuture", resourceCulture);
            }
        }
        
        public static string GramStainDateCannotOccurPriorToCollectionDate {
            get {
                return ResourceManager.GetString("GramStainDateCannotOccurPriorToCollectionDate", resourceCulture);
            }
        }
        
        public static string GramStainDateWasProvidedUnexpectedly {
            get {
                return ResourceManager.GetString("GramStainDateWasProvidedUnexpectedly", resourceCulture);
            }
        }
        
        public static string GramStainVersusCulture {
            get {
                return ResourceManager.GetString("GramStainVersusCulture", resourceCulture);
            }
        }
        
        public static string GraphColor {
            get {
                return ResourceManager.GetString("GraphColor", resourceCulture);
            }
        }
        
        public static string GraphOptions {
            get {
                return ResourceManager.GetString("GraphOptions", resourceCulture);
            }
        }
        
        public static string GraphOptions1 {
            get {
                return ResourceManager.GetString("GraphOptions1", resourceCulture);
            }
        }
        
        public static string Graphs {
            get {
                return ResourceManager.GetString("Graphs", resourceCulture);
            }
        }
        
        public static string GraphTitle {
            get {
                return ResourceManager.GetString("GraphTitle", resourceCulture);
            }
        }
        
        public static string GreaterThan {
            get {
                return ResourceManager.GetString("GreaterThan", resourceCulture);
            }
        }
        
        public static string GreaterThanOrEqual1 {
            get {
                return ResourceManager.GetString("GreaterThanOrEqual1", resourceCulture);
            }
        }
        
        public static string GreaterThanOrEquals {
            get {
                return ResourceManager.GetString("GreaterThanOrEquals", resourceCulture);
            }
        }
        
        public static string GreaterThanOrEquals1 {
            get {
                return ResourceManager.GetString("GreaterThanOrEquals1", resourceCulture);
            }
        }
        
        public static string Group {
            get {
                return ResourceManager.GetString("Group", resourceCulture);
            }
        }
        
        public static string GroupIntermediateWithResistant {
            get {
                return ResourceManager.GetString("GroupIntermediateWithResistant", resourceCulture);
            }
        }
        
        public static string GroupIntermediateWithSusceptible {
            get {
                return ResourceManager.GetString("GroupIntermediateWithSusceptible", resourceCulture);
            }
        }
        
        public static string Guidelines {
            get {
                return ResourceManager.GetString("Guidelines", resourceCulture);
            }
        }
        
        public static string Guidelines1 {
            get {
                return ResourceManager.GetString("Guidelines1", resourceCulture);
            }
        }
        
        public static string HandlerForRowStateNotImplemented {
            get {
                return ResourceManager.GetString("HandlerForRowStateNotImplemented", resourceCulture);
            }
        }
        
        public static string HashSensitiveFields1 {
            get {
                return ResourceManager.GetString("HashSensitiveFields1", resourceCulture);
            }
        }
        
        public static string HaveYouEnteredThisCodeCorrectly {
            get {
                return ResourceManager.GetString("HaveYouEnteredThisCodeCorrectly", resourceCulture);
            }
        }
        
        public static string HealthyAnimals {
            get {
                return ResourceManager.GetString("HealthyAnimals", resourceCulture);
            }
        }
        
        public static string Hello {
            get {
                return ResourceManager.GetString("Hello", resourceCulture);
            }
        }
        
        public static string Helminths {
            get {
                return ResourceManager.GetString("Helminths", resourceCulture);
            }
        }
        
        public static string Help1 {
            get {
                return ResourceManager.GetString("Help1", resourceCulture);
            }
        }
        
        public static string HereYouCanUploadAPreconifguredLabConfigFileWithA_TstExtension_YouCanCreateANew_TstFileUsingOurCalnevioDesktopSoftwareOrUseAExistingFileSavedOnYourComputer_ {
            get {
                return ResourceManager.GetString("HereYouCanUploadAPreconifguredLabConfigFileWithA.TstExtension.YouCanCreateANew.TstFileU" +
                        "singOurCalnevioDesktopSoftwareOrUseAExistingFileSavedOnYourComputer.", resourceCulture);
            }
        }
        
        public static string Hidden {
            get {
                return ResourceManager.GetString("Hidden", resourceCulture);
            }
        }
        
        public static string High {
            get {
                return ResourceManager.GetString("High", resourceCulture);
            }
        }
        
        public static string Highest {
            get {
                return ResourceManager.GetString("Highest", resourceCulture);
            }
        }
        
        public static string HighPriority {
            get {
                return ResourceManager.GetString("HighPriority", resourceCulture);
            }
        }
        
        public static string HighPriorityAlert {
            get {
                return ResourceManager.GetString("HighPriorityAlert", resourceCulture);
            }
        }
        
        public static string HighPriorityImportantResistance {
            get {
                return ResourceManager.GetString("HighPriorityImportantResistance", resourceCulture);
            }
        }
        
        public static string HighPriorityImportantSpecies {
            get {
                return ResourceManager.GetString("HighPriorityImportantSpecies", resourceCulture);
            }
        }
        
        public static string Histograms {
            get {
                return ResourceManager.GetString("Histograms", resourceCulture);
            }
        }
        
        public static string HitF2ToEditAMessage {
            get {
                return ResourceManager.GetString("HitF2ToEditAMessage", resourceCulture);
            }
        }
        
        public static string HomePage {
            get {
                return ResourceManager.GetString("HomePage", resourceCulture);
            }
        }
        
        public static string Horizontal {
            get {
                return ResourceManager.GetString("Horizontal", resourceCulture);
            }
        }
        
        public static string Hospital {
            get {
                return ResourceManager.GetString("Hospital", resourceCulture);
            }
        }
        
        public static string HospitalDay {
            get {
                return ResourceManager.GetString("HospitalDay", resourceCulture);
            }
        }
        
        public static string HospitalInformation {
            get {
                return ResourceManager.GetString("HospitalInformation", resourceCulture);
            }
        }
        
        public static string HospitalOrigin {
            get {
                return ResourceManager.GetString("HospitalOrigin", resourceCulture);
            }
        }
        
        public static string Host {
            get {
                return ResourceManager.GetString("Host", resourceCulture);
            }
        }
        
        public static string Hour {
            get {
                return ResourceManager.GetString("Hour", resourceCulture);
            }
        }
        
        public static string Hours {
            get {
                return ResourceManager.GetString("Hours", resourceCulture);
            }
        }
        
        public static string HoverOnTheEyeToShow_HideThePassword {
            get {
                return ResourceManager.GetString("HoverOnTheEyeToShow/HideThePassword", resourceCulture);
            }
        }
        
        public static string HoweverThisConversionRoutineDoesNotPermitTheCombinationOfTheDosfilesIntoOneFile {
            get {
                return ResourceManager.GetString("HoweverThisConversionRoutineDoesNotPermitTheCombinationOfTheDosfilesIntoOneFile", resourceCulture);
            }
        }
        
        public static string HowManyAntibiotics {
            get {
                return ResourceManager.GetString("HowManyAntibiotics", resourceCulture);
            }
        }
        
        public static string HowManyDifferentTestMethodsAppearInOneRowOfData {
            get {
                return ResourceManager.GetString("HowManyDifferentTestMethodsAppearInOneRowOfData", resourceCulture);
            }
        }
        
        public static string HowOurWebsiteWorks {
            get {
                return ResourceManager.GetString("HowOurWebsiteWorks", resourceCulture);
            }
        }
        
        public static string Human {
            get {
                return ResourceManager.GetString("Human", resourceCulture);
            }
        }
        
        public static string HumanAnimalFoodEnvironment {
            get {
                return ResourceManager.GetString("HumanAnimalFoodEnvironment", resourceCulture);
            }
        }
        
        public static string I {
            get {
                return ResourceManager.GetString("I", resourceCulture);
            }
        }
        
        public static string IdentificationNumber {
            get {
                return ResourceManager.GetString("IdentificationNumber", resourceCulture);
            }
        }
        
        public static string IfItIsAnErrorReenterTheResult {
            get {
                return ResourceManager.GetString("IfItIsAnErrorReenterTheResult", resourceCulture);
            }
        }
        
        public static string IfTheFormatOfYourDataFileDoesNotAppearOnTheListChooseNewFormat {
            get {
                return ResourceManager.GetString("IfTheFormatOfYourDataFileDoesNotAppearOnTheListChooseNewFormat", resourceCulture);
            }
        }
        
        public static string IfYouContinueToEncounterThisErrorPleaseInformUsOfTheErrorDetails {
            get {
                return ResourceManager.GetString("IfYouContinueToEncounterThisErrorPleaseInformUsOfTheErrorDetails", resourceCulture);
            }
        }
        
        public static string IfYouHaveAlreadyInstalledAMASS {
            get {
                return ResourceManager.GetString("IfYouHaveAlreadyInstalledAMASS", resourceCulture);
            }
        }
        
        public static string IfYouShortenAFieldYouMayLoseInformationSavedInThoseFields {
            get {
                return ResourceManager.GetString("IfYouShortenAFieldYouMayLoseInformationSavedInThoseFields", resourceCulture);
            }
        }
        
        public static string IfYouWantToContinueEditingTheTableBeginTheDataEntryProgramAgain {
            get {
                return ResourceManager.GetString("IfYouWantToContinueEditingTheTableBeginTheDataEntryProgramAgain", resourceCulture);
            }
        }
        
        public static string IfYouWantToDefineTheCodesChooseADataFieldAndClickOnDefineCodes {
            get {
                return ResourceManager.GetString("IfYouWantToDefineTheCodesChooseADataFieldAndClickOnDefineCodes", resourceCulture);
            }
        }
        
        public static string IfYouWantToIncludeTheseCodesInTheNewDataFileYouShouldConvertTheFileAgain {
            get {
                return ResourceManager.GetString("IfYouWantToIncludeTheseCodesInTheNewDataFileYouShouldConvertTheFileAgain", resourceCulture);
            }
        }
        
        public static string IfYouWantToMoveTheseFilesUseWindows {
            get {
                return ResourceManager.GetString("IfYouWantToMoveTheseFilesUseWindows", resourceCulture);
            }
        }
        
        public static string Ignore1 {
            get {
                return ResourceManager.GetString("Ignore1", resourceCulture);
            }
        }
        
        public static string Ignored {
            get {
                return ResourceManager.GetString("Ignored", resourceCulture);
            }
        }
        
        public static string IgnoredCharacters {
            get {
                return ResourceManager.GetString("IgnoredCharacters", resourceCulture);
            }
        }
        
        public static string IgnoreTheMaximumPercentNonSusceptibleFor {
            get {
                return ResourceManager.GetString("IgnoreTheMaximumPercentNonSusceptibleFor", resourceCulture);
            }
        }
        
        public static string IgnoreThisCode {
            get {
                return ResourceManager.GetString("IgnoreThisCode", resourceCulture);
            }
        }
        
        public static string ImportantAntibioticResistance {
            get {
                return ResourceManager.GetString("ImportantAntibioticResistance", resourceCulture);
            }
        }
        
        public static string ImportantResistance {
            get {
                return ResourceManager.GetString("ImportantResistance", resourceCulture);
            }
        }
        
        public static string ImportantSpecies {
            get {
                return ResourceManager.GetString("ImportantSpecies", resourceCulture);
            }
        }
        
        public static string ImportingNewClusterInformation {
            get {
                return ResourceManager.GetString("ImportingNewClusterInformation", resourceCulture);
            }
        }
        
        public static string ImproperlyTransported {
            get {
                return ResourceManager.GetString("ImproperlyTransported", resourceCulture);
            }
        }
        
        public static string Include {
            get {
                return ResourceManager.GetString("Include", resourceCulture);
            }
        }
        
        public static string Include1 {
            get {
                return ResourceManager.GetString("Include1", resourceCulture);
            }
        }
        
        public static string IncludeAllBacteremiaSampleData {
            get {
                return ResourceManager.GetString("IncludeAllBacteremiaSampleData", resourceCulture);
            }
        }
        
        public static string IncludeAllCDifficileSampleData {
            get {
                return ResourceManager.GetString("IncludeAllCDifficileSampleData", resourceCulture);
            }
        }
        
        public static string IncludeAllIsolates {
            get {
                return ResourceManager.GetString("IncludeAllIsolates", resourceCulture);
            }
        }
        
        public static string IncludeAllTestedAntibiotics {
            get {
                return ResourceManager.GetString("IncludeAllTestedAntibiotics", resourceCulture);
            }
        }
        
        public static string IncludeClusterAlerts {
            get {
                return ResourceManager.GetString("IncludeClusterAlerts", resourceCulture);
            }
        }
        
        public static string IncludeFooter {
            get {
                return ResourceManager.GetString("IncludeFooter", resourceCulture);
            }
        }
    }
}
