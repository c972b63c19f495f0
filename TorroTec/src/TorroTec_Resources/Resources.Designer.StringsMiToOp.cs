namespace TorroTec.TorroTec_Resources {
    public partial class Resources {
        
        public static string MicrobiologistMessage {
            get {
                return ResourceManager.GetString("MicrobiologistMessage", resourceCulture);
            }
        }
        
        public static string Microbiology {
            get {
                return ResourceManager.GetString("Microbiology", resourceCulture);
            }
        }
        
        public static string MicrobiologyLaboratory {
            get {
                return ResourceManager.GetString("MicrobiologyLaboratory", resourceCulture);
            }
        }
        
        public static string Microscopy {
            get {
                return ResourceManager.GetString("Microscopy", resourceCulture);
            }
        }
        
        public static string MicrosoftExcelMustBeInstalledOnThisComputerInOrderToUseExcelFeatures {
            get {
                return ResourceManager.GetString("MicrosoftExcelMustBeInstalledOnThisComputerInOrderToUseExcelFeatures", resourceCulture);
            }
        }
        
        public static string MicrosoftWord {
            get {
                return ResourceManager.GetString("MicrosoftWord", resourceCulture);
            }
        }
        
        public static string MicrosoftWordIsNotAValidOutputChoiceForTheSelectedReport {
            get {
                return ResourceManager.GetString("MicrosoftWordIsNotAValidOutputChoiceForTheSelectedReport", resourceCulture);
            }
        }
        
        public static string MicrosoftWordMustBeInstalledOnThisComputerInOrderToUseWordFeatures {
            get {
                return ResourceManager.GetString("MicrosoftWordMustBeInstalledOnThisComputerInOrderToUseWordFeatures", resourceCulture);
            }
        }
        
        public static string MICspeciesSpecificBreakpoints {
            get {
                return ResourceManager.GetString("MICspeciesSpecificBreakpoints", resourceCulture);
            }
        }
        
        public static string MinimalConfiguration {
            get {
                return ResourceManager.GetString("MinimalConfiguration", resourceCulture);
            }
        }
        
        public static string Minimize1 {
            get {
                return ResourceManager.GetString("Minimize1", resourceCulture);
            }
        }
        
        public static string Minimum {
            get {
                return ResourceManager.GetString("Minimum", resourceCulture);
            }
        }
        
        public static string MinimumNumberOfIsolates {
            get {
                return ResourceManager.GetString("MinimumNumberOfIsolates", resourceCulture);
            }
        }
        
        public static string MinimumPercentageOfIsolates {
            get {
                return ResourceManager.GetString("MinimumPercentageOfIsolates", resourceCulture);
            }
        }
        
        public static string MinimumPercentTested {
            get {
                return ResourceManager.GetString("MinimumPercentTested", resourceCulture);
            }
        }
        
        public static string Minute {
            get {
                return ResourceManager.GetString("Minute", resourceCulture);
            }
        }
        
        public static string Minutes {
            get {
                return ResourceManager.GetString("Minutes", resourceCulture);
            }
        }
        
        public static string MissingDataDetails {
            get {
                return ResourceManager.GetString("MissingDataDetails", resourceCulture);
            }
        }
        
        public static string MissingDataSummary {
            get {
                return ResourceManager.GetString("MissingDataSummary", resourceCulture);
            }
        }
        
        public static string Mixed {
            get {
                return ResourceManager.GetString("Mixed", resourceCulture);
            }
        }
        
        public static string Modified {
            get {
                return ResourceManager.GetString("Modified", resourceCulture);
            }
        }
        
        public static string Modify {
            get {
                return ResourceManager.GetString("Modify", resourceCulture);
            }
        }
        
        public static string ModifyClinicalReport {
            get {
                return ResourceManager.GetString("ModifyClinicalReport", resourceCulture);
            }
        }
        
        public static string ModifyDataFileStructure {
            get {
                return ResourceManager.GetString("ModifyDataFileStructure", resourceCulture);
            }
        }
        
        public static string ModifyLaboratory1 {
            get {
                return ResourceManager.GetString("ModifyLaboratory1", resourceCulture);
            }
        }
        
        public static string ModifyList {
            get {
                return ResourceManager.GetString("ModifyList", resourceCulture);
            }
        }
        
        public static string ModifyTheLengthsInTheDataFile1 {
            get {
                return ResourceManager.GetString("ModifyTheLengthsInTheDataFile1", resourceCulture);
            }
        }
        
        public static string ModifyTheListOfDataFields {
            get {
                return ResourceManager.GetString("ModifyTheListOfDataFields", resourceCulture);
            }
        }
        
        public static string Molecular {
            get {
                return ResourceManager.GetString("Molecular", resourceCulture);
            }
        }
        
        public static string Mongolian {
            get {
                return ResourceManager.GetString("Mongolian", resourceCulture);
            }
        }
        
        public static string MonteCarloSimulations {
            get {
                return ResourceManager.GetString("MonteCarloSimulations", resourceCulture);
            }
        }
        
        public static string Month {
            get {
                return ResourceManager.GetString("Month", resourceCulture);
            }
        }
        
        public static string Month_Year {
            get {
                return ResourceManager.GetString("Month/Year", resourceCulture);
            }
        }
        
        public static string Months {
            get {
                return ResourceManager.GetString("Months", resourceCulture);
            }
        }
        
        public static string MoreThanOneMethod {
            get {
                return ResourceManager.GetString("MoreThanOneMethod", resourceCulture);
            }
        }
        
        public static string MoreThanOneMethodFixedTestMethodSequence {
            get {
                return ResourceManager.GetString("MoreThanOneMethodFixedTestMethodSequence", resourceCulture);
            }
        }
        
        public static string MoreThanOneRow {
            get {
                return ResourceManager.GetString("MoreThanOneRow", resourceCulture);
            }
        }
        
        public static string MostBetaLactamAntibiotics {
            get {
                return ResourceManager.GetString("MostBetaLactamAntibiotics", resourceCulture);
            }
        }
        
        public static string MostCommonOrganism {
            get {
                return ResourceManager.GetString("MostCommonOrganism", resourceCulture);
            }
        }
        
        public static string MostCommonOrganisms {
            get {
                return ResourceManager.GetString("MostCommonOrganisms", resourceCulture);
            }
        }
        
        public static string MostResistantResultForEachAntibiotic {
            get {
                return ResourceManager.GetString("MostResistantResultForEachAntibiotic", resourceCulture);
            }
        }
        
        public static string MostSusceptibleResultForEachAntibiotic {
            get {
                return ResourceManager.GetString("MostSusceptibleResultForEachAntibiotic", resourceCulture);
            }
        }
        
        public static string Move1 {
            get {
                return ResourceManager.GetString("Move1", resourceCulture);
            }
        }
        
        public static string MoveDown {
            get {
                return ResourceManager.GetString("MoveDown", resourceCulture);
            }
        }
        
        public static string MoveDown1 {
            get {
                return ResourceManager.GetString("MoveDown1", resourceCulture);
            }
        }
        
        public static string MoveTheOriginalFilesToBackupFolders {
            get {
                return ResourceManager.GetString("MoveTheOriginalFilesToBackupFolders", resourceCulture);
            }
        }
        
        public static string MoveUp {
            get {
                return ResourceManager.GetString("MoveUp", resourceCulture);
            }
        }
        
        public static string MoveUp1 {
            get {
                return ResourceManager.GetString("MoveUp1", resourceCulture);
            }
        }
        
        public static string MovingAverage {
            get {
                return ResourceManager.GetString("MovingAverage", resourceCulture);
            }
        }
        
        public static string MRSA {
            get {
                return ResourceManager.GetString("MRSA", resourceCulture);
            }
        }
        
        public static string MRSAScreeningTest {
            get {
                return ResourceManager.GetString("MRSAScreeningTest", resourceCulture);
            }
        }
        
        public static string MultiFilePercentRisAndDistributions {
            get {
                return ResourceManager.GetString("MultiFilePercentRisAndDistributions", resourceCulture);
            }
        }
        
        public static string MultiFilePercentRisAndSusceptibilitySummary {
            get {
                return ResourceManager.GetString("MultiFilePercentRisAndSusceptibilitySummary", resourceCulture);
            }
        }
        
        public static string MultiFileRis {
            get {
                return ResourceManager.GetString("MultiFileRis", resourceCulture);
            }
        }
        
        public static string MultiFileRISAndDistributions {
            get {
                return ResourceManager.GetString("MultiFileRISAndDistributions", resourceCulture);
            }
        }
        
        public static string MultiFileSummary {
            get {
                return ResourceManager.GetString("MultiFileSummary", resourceCulture);
            }
        }
        
        public static string MultiFileSusceptibilitySummary {
            get {
                return ResourceManager.GetString("MultiFileSusceptibilitySummary", resourceCulture);
            }
        }
        
        public static string MultipleEventsReportedForTheSameDate {
            get {
                return ResourceManager.GetString("MultipleEventsReportedForTheSameDate", resourceCulture);
            }
        }
        
        public static string MultipleGuidelines {
            get {
                return ResourceManager.GetString("MultipleGuidelines", resourceCulture);
            }
        }
        
        public static string Mycobacteria {
            get {
                return ResourceManager.GetString("Mycobacteria", resourceCulture);
            }
        }
        
        public static string NAAT_ForNeisseriaGonorrhoeae {
            get {
                return ResourceManager.GetString("NAAT_ForNeisseriaGonorrhoeae", resourceCulture);
            }
        }
        
        public static string Name {
            get {
                return ResourceManager.GetString("Name", resourceCulture);
            }
        }
        
        public static string Name1 {
            get {
                return ResourceManager.GetString("Name1", resourceCulture);
            }
        }
        
        public static string NationalBenchmarkingStatistics {
            get {
                return ResourceManager.GetString("NationalBenchmarkingStatistics", resourceCulture);
            }
        }
        
        public static string NationalPilotSurveillance {
            get {
                return ResourceManager.GetString("NationalPilotSurveillance", resourceCulture);
            }
        }
        
        public static string Negative {
            get {
                return ResourceManager.GetString("Negative", resourceCulture);
            }
        }
        
        public static string NegativeResults {
            get {
                return ResourceManager.GetString("NegativeResults", resourceCulture);
            }
        }
        
        public static string NegativeResultsThisCategoryIncludesResultFindings {
            get {
                return ResourceManager.GetString("NegativeResultsThisCategoryIncludesResultFindings", resourceCulture);
            }
        }
        
        public static string Network1 {
            get {
                return ResourceManager.GetString("Network1", resourceCulture);
            }
        }
        
        public static string New1 {
            get {
                return ResourceManager.GetString("New1", resourceCulture);
            }
        }
        
        public static string Newborn {
            get {
                return ResourceManager.GetString("Newborn", resourceCulture);
            }
        }
        
        public static string NewCode {
            get {
                return ResourceManager.GetString("NewCode", resourceCulture);
            }
        }
        
        public static string NewDataFile {
            get {
                return ResourceManager.GetString("NewDataFile", resourceCulture);
            }
        }
        
        public static string NewDataFile1 {
            get {
                return ResourceManager.GetString("NewDataFile1", resourceCulture);
            }
        }
        
        public static string NewFormat1 {
            get {
                return ResourceManager.GetString("NewFormat1", resourceCulture);
            }
        }
        
        public static string NewLaboratory {
            get {
                return ResourceManager.GetString("NewLaboratory", resourceCulture);
            }
        }
        
        public static string NewLaboratory1 {
            get {
                return ResourceManager.GetString("NewLaboratory1", resourceCulture);
            }
        }
        
        public static string NewReport1 {
            get {
                return ResourceManager.GetString("NewReport1", resourceCulture);
            }
        }
        
        public static string NewStrategy {
            get {
                return ResourceManager.GetString("NewStrategy", resourceCulture);
            }
        }
        
        public static string NewCALNEVIOBreakpointStrategy {
            get {
                return ResourceManager.GetString("NewCALNEVIOBreakpointStrategy", resourceCulture);
            }
        }
        
        public static string Next1 {
            get {
                return ResourceManager.GetString("Next1", resourceCulture);
            }
        }
        
        public static string NextPage {
            get {
                return ResourceManager.GetString("NextPage", resourceCulture);
            }
        }
        
        public static string NinetyFivePercentConfidenceInterval {
            get {
                return ResourceManager.GetString("NinetyFivePercentConfidenceInterval", resourceCulture);
            }
        }
        
        public static string No {
            get {
                return ResourceManager.GetString("No", resourceCulture);
            }
        }
        
        public static string No1 {
            get {
                return ResourceManager.GetString("No1", resourceCulture);
            }
        }
        
        public static string NoAnswer {
            get {
                return ResourceManager.GetString("NoAnswer", resourceCulture);
            }
        }
        
        public static string NoAntibioticsHaveBeenDefinedForThisPanel {
            get {
                return ResourceManager.GetString("NoAntibioticsHaveBeenDefinedForThisPanel", resourceCulture);
            }
        }
        
        public static string NoAntimicrobialSusceptibilityTesting {
            get {
                return ResourceManager.GetString("NoAntimicrobialSusceptibilityTesting", resourceCulture);
            }
        }
        
        public static string NoBreakpoints {
            get {
                return ResourceManager.GetString("NoBreakpoints", resourceCulture);
            }
        }
        
        public static string NoCaliper1 {
            get {
                return ResourceManager.GetString("NoCaliper1", resourceCulture);
            }
        }
        
        public static string NoChange {
            get {
                return ResourceManager.GetString("NoChange", resourceCulture);
            }
        }
        
        public static string NoCodeSelected {
            get {
                return ResourceManager.GetString("NoCodeSelected", resourceCulture);
            }
        }
        
        public static string NoCodeValidation1 {
            get {
                return ResourceManager.GetString("NoCodeValidation1", resourceCulture);
            }
        }
        
        public static string NoConfirmationDateShouldBeProvidedUnlessTheIsolateWasRetested {
            get {
                return ResourceManager.GetString("NoConfirmationDateShouldBeProvidedUnlessTheIsolateWasRetested", resourceCulture);
            }
        }
        
        public static string NoConfirmatoryResultsShouldBeProvidedUnlessTheIsolateWasRetested {
            get {
                return ResourceManager.GetString("NoConfirmatoryResultsShouldBeProvidedUnlessTheIsolateWasRetested", resourceCulture);
            }
        }
        
        public static string NoDataHaveBeenEntered {
            get {
                return ResourceManager.GetString("NoDataHaveBeenEntered", resourceCulture);
            }
        }
        
        public static string NoDictionaryHasBeenDefinedYet {
            get {
                return ResourceManager.GetString("NoDictionaryHasBeenDefinedYet", resourceCulture);
            }
        }
        
        public static string NoGramNegativeDiplococcusIdentified {
            get {
                return ResourceManager.GetString("NoGramNegativeDiplococcusIdentified", resourceCulture);
            }
        }
        
        public static string NoGramStainPerformed {
            get {
                return ResourceManager.GetString("NoGramStainPerformed", resourceCulture);
            }
        }
        
        public static string NoGrowthAndNegativeResults {
            get {
                return ResourceManager.GetString("NoGrowthAndNegativeResults", resourceCulture);
            }
        }
        
        public static string NoInterpretation {
            get {
                return ResourceManager.GetString("NoInterpretation", resourceCulture);
            }
        }
        
        public static string NoInterpretationPossible {
            get {
                return ResourceManager.GetString("NoInterpretationPossible", resourceCulture);
            }
        }
        
        public static string NoIsolatesSelected {
            get {
                return ResourceManager.GetString("NoIsolatesSelected", resourceCulture);
            }
        }
        
        public static string NoIsolatesTestedWithTheseTwoAntibioticsWereFound {
            get {
                return ResourceManager.GetString("NoIsolatesTestedWithTheseTwoAntibioticsWereFound", resourceCulture);
            }
        }
        
        public static string NoMacrosWereSelected {
            get {
                return ResourceManager.GetString("NoMacrosWereSelected", resourceCulture);
            }
        }
        
        public static string NoMessage {
            get {
                return ResourceManager.GetString("NoMessage", resourceCulture);
            }
        }
        
        public static string NoModificationsAreRequired {
            get {
                return ResourceManager.GetString("NoModificationsAreRequired", resourceCulture);
            }
        }
        
        public static string NoMoreFieldsCanBeAdded {
            get {
                return ResourceManager.GetString("NoMoreFieldsCanBeAdded", resourceCulture);
            }
        }
        
        public static string NoMoreRecordsWereFound {
            get {
                return ResourceManager.GetString("NoMoreRecordsWereFound", resourceCulture);
            }
        }
        
        public static string None {
            get {
                return ResourceManager.GetString("None", resourceCulture);
            }
        }
        
        public static string NoneOfTheBelow {
            get {
                return ResourceManager.GetString("NoneOfTheBelow", resourceCulture);
            }
        }
        
        public static string Nonfermenters {
            get {
                return ResourceManager.GetString("Nonfermenters", resourceCulture);
            }
        }
        
        public static string NonfermentingGramNegativeRods {
            get {
                return ResourceManager.GetString("NonfermentingGramNegativeRods", resourceCulture);
            }
        }
        
        public static string NonmeningitisInfections {
            get {
                return ResourceManager.GetString("NonmeningitisInfections", resourceCulture);
            }
        }
        
        public static string NonResistant {
            get {
                return ResourceManager.GetString("NonResistant", resourceCulture);
            }
        }
        
        public static string NonSusceptible {
            get {
                return ResourceManager.GetString("NonSusceptible", resourceCulture);
            }
        }
        
        public static string NonSusceptibleInfrequent {
            get {
                return ResourceManager.GetString("NonSusceptibleInfrequent", resourceCulture);
            }
        }
        
        public static string NonViable {
            get {
                return ResourceManager.GetString("NonViable", resourceCulture);
            }
        }
        
        public static string NonWildType {
            get {
                return ResourceManager.GetString("NonWildType", resourceCulture);
            }
        }
        
        public static string NoOtherSTIsIndicatedButOneOrMoreProvided {
            get {
                return ResourceManager.GetString("NoOtherSTIsIndicatedButOneOrMoreProvided", resourceCulture);
            }
        }
        
        public static string NoPrinterSelected {
            get {
                return ResourceManager.GetString("NoPrinterSelected", resourceCulture);
            }
        }
        
        public static string NoQCRangeForThisAntibiotic {
            get {
                return ResourceManager.GetString("NoQCRangeForThisAntibiotic", resourceCulture);
            }
        }
        
        public static string NoRecordHasBeenSelected {
            get {
                return ResourceManager.GetString("NoRecordHasBeenSelected", resourceCulture);
            }
        }
        
        public static string NoRecordsRemainAfterEnforcingTheDataValidationRules {
            get {
                return ResourceManager.GetString("NoRecordsRemainAfterEnforcingTheDataValidationRules", resourceCulture);
            }
        }
        
        public static string NoRecordsWereFound {
            get {
                return ResourceManager.GetString("NoRecordsWereFound", resourceCulture);
            }
        }
        
        public static string NoResultsFound {
            get {
                return ResourceManager.GetString("NoResultsFound", resourceCulture);
            }
        }
        
        public static string NoResultsHaveBeenFoundMatchingYourSelectionCriteria {
            get {
                return ResourceManager.GetString("NoResultsHaveBeenFoundMatchingYourSelectionCriteria", resourceCulture);
            }
        }
        
        public static string NormalFlora {
            get {
                return ResourceManager.GetString("NormalFlora", resourceCulture);
            }
        }
        
        public static string NotApplicable {
            get {
                return ResourceManager.GetString("NotApplicable", resourceCulture);
            }
        }
        
        public static string Note {
            get {
                return ResourceManager.GetString("Note", resourceCulture);
            }
        }
        
        public static string NoTestMeasurementsForTheseTwoAntibioticsWereFound {
            get {
                return ResourceManager.GetString("NoTestMeasurementsForTheseTwoAntibioticsWereFound", resourceCulture);
            }
        }
        
        public static string NoTestResultsShouldBeProvidedWhenTheCultureIsNegative {
            get {
                return ResourceManager.GetString("NoTestResultsShouldBeProvidedWhenTheCultureIsNegative", resourceCulture);
            }
        }
        
        public static string NoTestResultsShouldBeProvidedWhenTheSpecimenWasDeemedUnacceptable {
            get {
                return ResourceManager.GetString("NoTestResultsShouldBeProvidedWhenTheSpecimenWasDeemedUnacceptable", resourceCulture);
            }
        }
        
        public static string NoteThisWasNotNecessaryInDOSVersionsOfCALNEVIO {
            get {
                return ResourceManager.GetString("NoteThisWasNotNecessaryInDOSVersionsOfCALNEVIO", resourceCulture);
            }
        }
        
        public static string NotifyRecipientsOfNewOutput {
            get {
                return ResourceManager.GetString("NotifyRecipientsOfNewOutput", resourceCulture);
            }
        }
        
        public static string NoToAll1 {
            get {
                return ResourceManager.GetString("NoToAll1", resourceCulture);
            }
        }
        
        public static string NotSorted {
            get {
                return ResourceManager.GetString("NotSorted", resourceCulture);
            }
        }
        
        public static string NotTested {
            get {
                return ResourceManager.GetString("NotTested", resourceCulture);
            }
        }
        
        public static string NoValue {
            get {
                return ResourceManager.GetString("NoValue", resourceCulture);
            }
        }
        
        public static string November {
            get {
                return ResourceManager.GetString("November", resourceCulture);
            }
        }
        
        public static string NS {
            get {
                return ResourceManager.GetString("NS", resourceCulture);
            }
        }
        
        public static string Number {
            get {
                return ResourceManager.GetString("Number", resourceCulture);
            }
        }
        
        public static string NumberExpected {
            get {
                return ResourceManager.GetString("NumberExpected", resourceCulture);
            }
        }
        
        public static string NumberMissing {
            get {
                return ResourceManager.GetString("NumberMissing", resourceCulture);
            }
        }
        
        public static string NumberObserved {
            get {
                return ResourceManager.GetString("NumberObserved", resourceCulture);
            }
        }
        
        public static string NumberOfAntibiotics {
            get {
                return ResourceManager.GetString("NumberOfAntibiotics", resourceCulture);
            }
        }
        
        public static string NumberOfAntibioticsWithTestResults {
            get {
                return ResourceManager.GetString("NumberOfAntibioticsWithTestResults", resourceCulture);
            }
        }
        
        public static string NumberOfClasses {
            get {
                return ResourceManager.GetString("NumberOfClasses", resourceCulture);
            }
        }
        
        public static string NumberOfClassesNonsusceptible {
            get {
                return ResourceManager.GetString("NumberOfClassesNonsusceptible", resourceCulture);
            }
        }
        
        public static string NumberOfClassesTested {
            get {
                return ResourceManager.GetString("NumberOfClassesTested", resourceCulture);
            }
        }
        
        public static string NumberOfConfigurationFilesUpdated {
            get {
                return ResourceManager.GetString("NumberOfConfigurationFilesUpdated", resourceCulture);
            }
        }
        
        public static string NumberOfCopies1 {
            get {
                return ResourceManager.GetString("NumberOfCopies1", resourceCulture);
            }
        }
        
        public static string NumberOfDays {
            get {
                return ResourceManager.GetString("NumberOfDays", resourceCulture);
            }
        }
        
        public static string NumberOfDaysBeforeToday {
            get {
                return ResourceManager.GetString("NumberOfDaysBeforeToday", resourceCulture);
            }
        }
        
        public static string NumberOfDaysSinceFirstIsolation {
            get {
                return ResourceManager.GetString("NumberOfDaysSinceFirstIsolation", resourceCulture);
            }
        }
        
        public static string NumberOfDaysSincePreviousIsolation {
            get {
                return ResourceManager.GetString("NumberOfDaysSincePreviousIsolation", resourceCulture);
            }
        }
        
        public static string NumberOfFields {
            get {
                return ResourceManager.GetString("NumberOfFields", resourceCulture);
            }
        }
        
        public static string NumberOfIndividualAntimicrobialSusceptibilityTests {
            get {
                return ResourceManager.GetString("NumberOfIndividualAntimicrobialSusceptibilityTests", resourceCulture);
            }
        }
        
        public static string NumberOfInfectedPatients {
            get {
                return ResourceManager.GetString("NumberOfInfectedPatients", resourceCulture);
            }
        }
        
        public static string NumberOfIsolates {
            get {
                return ResourceManager.GetString("NumberOfIsolates", resourceCulture);
            }
        }
        
        public static string NumberOfIsolatesByLaboratoryByMonthThisWillQuantify {
            get {
                return ResourceManager.GetString("NumberOfIsolatesByLaboratoryByMonthThisWillQuantify", resourceCulture);
            }
        }
        
        public static string NumberOfIsolatesTestedForImportantSpecies {
            get {
                return ResourceManager.GetString("NumberOfIsolatesTestedForImportantSpecies", resourceCulture);
            }
        }
        
        public static string NumberOfLaboratories {
            get {
                return ResourceManager.GetString("NumberOfLaboratories", resourceCulture);
            }
        }
        
        public static string NumberOfLocations {
            get {
                return ResourceManager.GetString("NumberOfLocations", resourceCulture);
            }
        }
        
        public static string NumberOfPatients {
            get {
                return ResourceManager.GetString("NumberOfPatients", resourceCulture);
            }
        }
        
        public static string NumberOfPatientsByMonth {
            get {
                return ResourceManager.GetString("NumberOfPatientsByMonth", resourceCulture);
            }
        }
        
        public static string NumberOfQuantitativeTestResults {
            get {
                return ResourceManager.GetString("NumberOfQuantitativeTestResults", resourceCulture);
            }
        }
        
        public static string NumberOfRecords {
            get {
                return ResourceManager.GetString("NumberOfRecords", resourceCulture);
            }
        }
        
        public static string NumberOfRecordsRemaining {
            get {
                return ResourceManager.GetString("NumberOfRecordsRemaining", resourceCulture);
            }
        }
        
        public static string NumberOfRecordsSuppressed {
            get {
                return ResourceManager.GetString("NumberOfRecordsSuppressed", resourceCulture);
            }
        }
        
        public static string NumberOfRecordsToBeUpdated {
            get {
                return ResourceManager.GetString("NumberOfRecordsToBeUpdated", resourceCulture);
            }
        }
        
        public static string NumberOfReportsPerPage {
            get {
                return ResourceManager.GetString("NumberOfReportsPerPage", resourceCulture);
            }
        }
        
        public static string NumberOfRowsOfDataForEachIsolate {
            get {
                return ResourceManager.GetString("NumberOfRowsOfDataForEachIsolate", resourceCulture);
            }
        }
        
        public static string NumberOfSexualPartners {
            get {
                return ResourceManager.GetString("NumberOfSexualPartners", resourceCulture);
            }
        }
        
        public static string NumberOfSignals {
            get {
                return ResourceManager.GetString("NumberOfSignals", resourceCulture);
            }
        }
        
        public static string NumberOfTestMeasurements {
            get {
                return ResourceManager.GetString("NumberOfTestMeasurements", resourceCulture);
            }
        }
        
        public static string NumberOfTestMethodsInOneRowOfData {
            get {
                return ResourceManager.GetString("NumberOfTestMethodsInOneRowOfData", resourceCulture);
            }
        }
        
        public static string NumberOfTestResults {
            get {
                return ResourceManager.GetString("NumberOfTestResults", resourceCulture);
            }
        }
        
        public static string NumberOfTests {
            get {
                return ResourceManager.GetString("NumberOfTests", resourceCulture);
            }
        }
        
        public static string NumberResistant {
            get {
                return ResourceManager.GetString("NumberResistant", resourceCulture);
            }
        }
        
        public static string NumberSelected {
            get {
                return ResourceManager.GetString("NumberSelected", resourceCulture);
            }
        }
        
        public static string NumbersRepresentTheNumberOfIsolates {
            get {
                return ResourceManager.GetString("NumbersRepresentTheNumberOfIsolates", resourceCulture);
            }
        }
        
        public static string NumbersRepresentTheNumberOfPatients {
            get {
                return ResourceManager.GetString("NumbersRepresentTheNumberOfPatients", resourceCulture);
            }
        }
        
        public static string NumbersRepresentThePercentOfTheTotalNumberOfIsolates {
            get {
                return ResourceManager.GetString("NumbersRepresentThePercentOfTheTotalNumberOfIsolates", resourceCulture);
            }
        }
        
        public static string NumberTested {
            get {
                return ResourceManager.GetString("NumberTested", resourceCulture);
            }
        }
        
        public static string NWT {
            get {
                return ResourceManager.GetString("NWT", resourceCulture);
            }
        }
        
        public static string Observed_Expected {
            get {
                return ResourceManager.GetString("Observed/Expected", resourceCulture);
            }
        }
        
        public static string October {
            get {
                return ResourceManager.GetString("October", resourceCulture);
            }
        }
        
        public static string OK {
            get {
                return ResourceManager.GetString("OK", resourceCulture);
            }
        }
        
        public static string OK1 {
            get {
                return ResourceManager.GetString("OK1", resourceCulture);
            }
        }
        
        public static string OldStrategy {
            get {
                return ResourceManager.GetString("OldStrategy", resourceCulture);
            }
        }
        
        public static string OmitIsolateIfProfileAntibioticsAreMissing {
            get {
                return ResourceManager.GetString("OmitIsolateIfProfileAntibioticsAreMissing", resourceCulture);
            }
        }
        
        public static string OnceYouHaveAddedAllNewIsolatesInTheDatabase_WeCanDownloadThemInASqliteDatabaseFormat_TheDownloadedSqliteFileIsReusableAndAlsoCompatibleWithOurCalnevioDesktopSoftware {
            get {
                return ResourceManager.GetString("OnceYouHaveAddedAllNewIsolatesInTheDatabase,WeCanDownloadThemInASqliteDatabaseFormat.TheDownloadedSqliteFileIsReusableAndAlsoCompatibleWithOurCalnevioDesktopSoftware", resourceCulture);
            }
        }
        
        public static string OneIsolateOfSpeciesByPatient {
            get {
                return ResourceManager.GetString("OneIsolateOfSpeciesByPatient", resourceCulture);
            }
        }
        
        public static string OneMethod {
            get {
                return ResourceManager.GetString("OneMethod", resourceCulture);
            }
        }
        
        public static string OneOrganism {
            get {
                return ResourceManager.GetString("OneOrganism", resourceCulture);
            }
        }
        
        public static string OneOrMoreDataRowsMayBeIncorrectlyFormatted {
            get {
                return ResourceManager.GetString("OneOrMoreDataRowsMayBeIncorrectlyFormatted", resourceCulture);
            }
        }
        
        public static string OneOrMoreGlassOptionsAreNotCorrectlyConfigured {
            get {
                return ResourceManager.GetString("OneOrMoreGlassOptionsAreNotCorrectlyConfigured", resourceCulture);
            }
        }
        
        public static string OnePerEpisode_strain {
            get {
                return ResourceManager.GetString("OnePerEpisode/strain", resourceCulture);
            }
        }
        
        public static string OnePerPatient {
            get {
                return ResourceManager.GetString("OnePerPatient", resourceCulture);
            }
        }
        
        public static string OnePerPatient_1 {
            get {
                return ResourceManager.GetString("OnePerPatient?1", resourceCulture);
            }
        }
        
        public static string OneResultForEachAntibioticInterpretation {
            get {
                return ResourceManager.GetString("OneResultForEachAntibioticInterpretation", resourceCulture);
            }
        }
        
        public static string OneRow {
            get {
                return ResourceManager.GetString("OneRow", resourceCulture);
            }
        }
        
        public static string OnlyUseValidCalnevioCodes {
            get {
                return ResourceManager.GetString("OnlyUseValidCalnevioCodes", resourceCulture);
            }
        }
        
        public static string Open {
            get {
                return ResourceManager.GetString("Open", resourceCulture);
            }
        }
        
        public static string Open1 {
            get {
                return ResourceManager.GetString("Open1", resourceCulture);
            }
        }
        
        public static string OpenAsreadonly1 {
            get {
                return ResourceManager.GetString("OpenAsreadonly1", resourceCulture);
            }
        }
        
        public static string OpenDataFile1 {
            get {
                return ResourceManager.GetString("OpenDataFile1", resourceCulture);
            }
        }
        
        public static string OpenLaboratory1 {
            get {
                return ResourceManager.GetString("OpenLaboratory1", resourceCulture);
            }
        }
        
        public static string OpenTheSystemFolder {
            get {
                return ResourceManager.GetString("OpenTheSystemFolder", resourceCulture);
            }
        }
        
        public static string OptionA {
            get {
                return ResourceManager.GetString("OptionA", resourceCulture);
            }
        }
        
        public static string Optional_ {
            get {
                return ResourceManager.GetString("Optional_", resourceCulture);
            }
        }
        
        public static string OptionalDefineAlertRules {
            get {
                return ResourceManager.GetString("OptionalDefineAlertRules", resourceCulture);
            }
        }
        
        public static string OptionalEnterYourPatientLocationsDepartmentsAndInstitutions {
            get {
                return ResourceManager.GetString("OptionalEnterYourPatientLocationsDepartmentsAndInstitutions", resourceCulture);
            }
        }
        
        public static string OptionalRestrictions {
            get {
                return ResourceManager.GetString("OptionalRestrictions", resourceCulture);
            }
        }
    }
}
